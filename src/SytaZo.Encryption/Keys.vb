''' <summary>
''' Key texts shared with the product's servers.
''' </summary>
Public NotInheritable Class Keys

    ''' <summary>
    ''' Identifiers, data and the user name that travel to and from the web services.
    ''' </summary>
    Public Const KeySytaZoWebServices As String = "SytaZo.WebServices"

End Class
