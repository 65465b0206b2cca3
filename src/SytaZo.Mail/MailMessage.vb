' Collects the parts of an email (sender, subject, recipient lists, HTML body and attachments) in
' string fields and hands them to one of three mail clients, chosen by the EmailClient setting.
' ShowMessage rereads that setting on each call and dispatches to HandleMAPI, HandleOutLook or
' HandleLotusNotes. Each of these copies the fields into a client-specific object and then builds,
' shows, saves or sends the message. The Action given at construction goes to the Outlook object
' and selects the MAPI outcome, but the Lotus Notes path ignores it. The MAPI path replaces the
' shared g_mapi object from the Constants module, and ShutDownMapi logs that object out and
' terminates MAPI. Errors are caught and shown in message boxes instead of being thrown to the
' caller.
Imports SytaZo.Mail.SytaZo.MAPI
Imports SytaZo.File.Question.QuestionFileProperties
Imports SytaZo.Mail.SytaZo.Mail


Public Class MailMessage
    ''' <summary>
    ''' Stays Mapi only for the parameterless constructor; the other constructor presets OutLook
    ''' before mapping the setting.
    ''' </summary>
    Dim _MessageType As MessageTypes = MessageTypes.Mapi
    Dim _Action As Action = Nothing
    Dim _HTMLBody As String = ""
    Dim _Subject As String = ""
    Dim _Recipients As String = ""
    Dim _CCList As String = ""
    Dim _BCCList As String = ""
    Dim _SenderEmail As String = ""
    Dim _SenderName As String = ""
    ''' <summary>
    ''' Starts empty; AddAttachment appends to whichever collection the Attachments property
    ''' currently holds.
    ''' </summary>
    Dim _Attachments As New Attachments(Of Attachment)

    Enum MessageTypes
        LotusNotes
        Mapi
        OutLook
    End Enum

    ''' <summary>
    ''' Any EmailClient value other than the three exact strings, including an empty one, leaves the
    ''' preset OutLook type.
    ''' </summary>
    Public Sub New(ByVal Action As Action)
        _Action = Action
        Dim EmailClient As String = Global.SytaZo.SystemFramework.Properties.General.Default.EmailClient
        _MessageType = MessageTypes.OutLook
        Select Case EmailClient
            Case "Mapi"
                _MessageType = MessageTypes.Mapi
            Case "OutLook"
                _MessageType = MessageTypes.OutLook
            Case "Lotus Notes"
                _MessageType = MessageTypes.LotusNotes
        End Select

    End Sub

    ''' <summary>
    ''' Does not read the EmailClient setting, so Messagetype reports Mapi until ShowMessage runs.
    ''' </summary>
    Public Sub New()
        _Action = Action.None
    End Sub
    ''' <summary>
    ''' Reflects the constructor's choice until ShowMessage overwrites it from the current setting.
    ''' </summary>
    Public ReadOnly Property Messagetype() As MessageTypes
        Get
            Return _MessageType
        End Get
    End Property

    Public Property HTMLBody() As String
        Get
            Return _HTMLBody
        End Get
        Set(ByVal Value As String)
            _HTMLBody = Value
        End Set
    End Property

    Public Property SubJect() As String
        Get
            Return _Subject
        End Get
        Set(ByVal Value As String)
            _Subject = Value
        End Set
    End Property


    Public Property Recipients() As String
        Get
            Return _Recipients
        End Get
        Set(ByVal Value As String)
            _Recipients = Value
        End Set
    End Property
    Public Property CCList() As String
        Get
            Return _CCList
        End Get
        Set(ByVal Value As String)
            _CCList = Value
        End Set
    End Property
    Public Property BCCList() As String
        Get
            Return _BCCList
        End Get
        Set(ByVal Value As String)
            _BCCList = Value
        End Set
    End Property

    Public Property SenderEmail() As String
        Get
            Return _SenderEmail
        End Get
        Set(ByVal Value As String)
            _SenderEmail = Value
        End Set
    End Property
    Public Property SenderName() As String
        Get
            Return _SenderName
        End Get
        Set(ByVal Value As String)
            _SenderName = Value
        End Set
    End Property
    ''' <summary>
    ''' Assigning a new collection drops any attachments added earlier through AddAttachment.
    ''' </summary>
    Public Property Attachments() As Attachments(Of Attachment)
        Get
            Return _Attachments
        End Get
        Set(ByVal Value As Attachments(Of Attachment))
            _Attachments = Value
        End Set
    End Property

    ''' <summary>
    ''' VB string literals have no escapes, so "\\" is two backslashes: "C:\\temp\\a.pdf" is stored
    ''' as "C:\temp\a.pdf". A Nothing fName throws here.
    ''' </summary>
    Public Sub AddAttachment(ByVal fName As String, ByVal fDesc As String)
        Dim Attachment As New Attachment
        Attachment.FileName = fName.Replace("\\", "\")
        Attachment.FileDesc = fDesc
        Me.Attachments.Add(Attachment)
    End Sub

    ''' <summary>
    ''' Returns True even when sending fails, because every exception is caught and shown here. An
    ''' unrecognised setting runs no handler but still sets the type to OutLook.
    ''' </summary>
    Public Function ShowMessage() As Object
        Try
            Dim EmailClient As String = Global.SytaZo.SystemFramework.Properties.General.Default.EmailClient
            _MessageType = MessageTypes.OutLook
            Select Case EmailClient
                Case "Mapi"
                    _MessageType = MessageTypes.Mapi
                    Call HandleMAPI()
                Case "OutLook"
                    ' No assignment is needed because the type was just preset to OutLook.
                    HandleOutLook()
                Case "Lotus Notes"
                    _MessageType = MessageTypes.LotusNotes
                    Call HandleLotusNotes()
            End Select
        Catch e As Exception
            System.Windows.Forms.MessageBox.Show(e.Message)
        End Try
        Return (True)

    End Function

    ''' <summary>
    ''' Has no Try of its own, so failures reach the message box in ShowMessage.
    ''' </summary>
    Private Sub HandleLotusNotes()
        Dim Server As String = Global.SytaZo.SystemFramework.Properties.General.Default.LotusNotesServer
        Dim Password As String = Global.SytaZo.SystemFramework.Properties.General.Default.LotusNotesPassword

        Dim LotusNoteEmail As New Global.SytaZo.Mail.SytaZo.Mail.LotusNotesMail(Password, Server, True)
        LotusNoteEmail.From = Me.SenderEmail
        LotusNoteEmail.SubJect = Me.SubJect
        LotusNoteEmail.SendTo = Me.Recipients
        LotusNoteEmail.CopyTo = Me.CCList
        LotusNoteEmail.BlindCopyTo = Me.BCCList
        LotusNoteEmail.HTMLBody = Me.HTMLBody


        ' Attachments are added only after all header fields are set, in collection order.
        For Each Attach As Attachment In Me.Attachments
            LotusNoteEmail.AddAttachment(Attach.FileName, Attach.FileDesc)
        Next

        Dim FileName As String = ""
        LotusNoteEmail.SaveEmail(FileName)
        ' Runs after SaveEmail; _Action plays no part in this path.
        LotusNoteEmail.ShowMessage()
    End Sub

    ''' <summary>
    ''' Catches its own errors, so ShowMessage's handler never sees a failed Outlook message.
    ''' </summary>
    Private Sub HandleOutLook()
        Try
            Dim OutlookMail As New Global.SytaZo.Mail.SytaZo.Mail.OutLook
            OutlookMail.Action = _Action
            OutlookMail.From = Me.SenderEmail
            OutlookMail.SubJect = Me.SubJect
            OutlookMail.SendTo = Me.Recipients
            OutlookMail.CopyTo = Me.CCList
            OutlookMail.BlindCopyTo = Me.BCCList
            OutlookMail.HTMLBody = Me.HTMLBody
            For Each Attach As Attachment In Me.Attachments
                OutlookMail.AddAttachment(Attach.FileName, Attach.FileDesc)
            Next
            ' Called last, after every field and attachment has been copied across.
            OutlookMail.Create()
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Each step (Init, Login, OpenMessageStore, OpenOutbox) runs only if the one before it
    ''' returned True. Any failure shows the same error box. A fresh global NetMAPI replaces the
    ''' previous one on every call, without logging the old one out.
    ''' </summary>
    Private Sub HandleMAPI()
        Try
            g_mapi = New NetMAPI
            'If startup succeeded then initialize a message
            If (NetMAPI.Init()) Then
                ' Created before login, but only used once the outbox is open.
                Dim mapiMsg As New MAPIMessage
                'Log in
                If (g_mapi.Login()) Then
                    '// open the default message store
                    If (g_mapi.OpenMessageStore()) Then
                        '// open the default outbox
                        If (g_mapi.OpenOutbox()) Then
                            'create a new message
                            mapiMsg.Create(g_mapi, MAPIMessage.Priority.IMPORTANCE_NORMAL)


                            'set minimal header properties
                            mapiMsg.SetSubject(Me.SubJect)
                            mapiMsg.SetSenderName(Me.SenderName)
                            mapiMsg.SetSenderEmail(Me.SenderEmail)

                            ' Each list goes in as one string for its recipient type, even when it
                            ' is empty.
                            mapiMsg.AddRecipient(Me.Recipients, MAPIMessage.RecipientType.TO)
                            mapiMsg.AddRecipient(Me.CCList, MAPIMessage.RecipientType.CC)
                            mapiMsg.AddRecipient(Me.BCCList, MAPIMessage.RecipientType.BCC)

                            ' The HTML body is handed to SetRTF unchanged.
                            mapiMsg.SetRTF(Me.HTMLBody)

                            For Each Attach As Attachment In Me.Attachments
                                mapiMsg.AddAttachment(Attach.FileName, Attach.FileDesc)
                            Next


                            ' Any other Action value leaves the created message neither shown,
                            ' saved nor sent.
                            Select Case _Action
                                Case Action.None
                                    '//display the mapi form and let the user send the message
                                    If (mapiMsg.ShowForm(g_mapi) = 0) Then
                                        Call ShowMapiError()
                                    End If
                                Case Action.SaveEmail
                                    '//save the message in the outbox
                                    mapiMsg.Save(True)
                                Case Action.SendEmail
                                    'Send the message
                                    mapiMsg.Send()
                            End Select

                        Else
                            Call ShowMapiError()
                            Exit Sub
                        End If
                    Else
                        Call ShowMapiError()
                        Exit Sub
                    End If
                Else
                    Call ShowMapiError()
                End If
            Else
                ShowMapiError()
            End If
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Shows the same text whichever MAPI step failed.
    ''' </summary>
    Private Sub ShowMapiError()

        System.Windows.Forms.MessageBox.Show("Unable to open your Inbox. Please login to your network and start your mail client before sending email using SytaZo", "Email error", Windows.Forms.MessageBoxButtons.OK, Windows.Forms.MessageBoxIcon.Error)
    End Sub


    ''' <summary>
    ''' Errors are swallowed, so calling this without an open session raises nothing. If Logout
    ''' throws, Term is skipped.
    ''' </summary>
    Public Sub ShutDownMapi()
        Try
            g_mapi.Logout()
            NetMAPI.Term()
        Catch ex As Exception
        End Try


    End Sub


End Class
