Imports SytaZo.Mail.SytaZo.MAPI

Friend Module Constants
    ''' <summary>
    ''' Shared by every MailMessage; HandleMAPI replaces it and ShutDownMapi logs it out.
    ''' </summary>
    Public g_mapi As New NetMAPI       'global mapi object
End Module
