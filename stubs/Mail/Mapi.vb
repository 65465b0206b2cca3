' Stand-in for the MAPI wrapper (NetMAPI, MAPIMessage) over Windows' Simple/Extended MAPI that
' SytaZo.Mail imports from its own namespace SytaZo.Mail.SytaZo.MAPI. Windows MAPI cannot be had
' here: the session always opens, and a message that is shown, saved to the outbox or sent is
' written to the Shown, Outbox or Sent folder of the mail folder (MailFolder.vb).
Imports SytaZo.Stubs.Mail

Namespace Global.SytaZo.Mail.SytaZo.MAPI

    Public Class NetMAPI
        Private _LoggedIn As Boolean

        Public Shared Function Init() As Boolean
            Return True
        End Function

        Public Shared Sub Term()
        End Sub

        Public Function Login() As Boolean
            _LoggedIn = True
            Return True
        End Function

        Public Sub Logout()
            _LoggedIn = False
        End Sub

        ''' <summary>The message store is the mail folder.</summary>
        Public Function OpenMessageStore() As Boolean
            Return _LoggedIn AndAlso Directory.CreateDirectory(MailFolder.Root()).Exists
        End Function

        Public Function OpenOutbox() As Boolean
            Return _LoggedIn AndAlso Directory.CreateDirectory(Path.Combine(MailFolder.Root(), "Outbox")).Exists
        End Function
    End Class

    Public Class MAPIMessage
        Enum Priority
            IMPORTANCE_NORMAL
        End Enum

        Enum RecipientType
            [TO]
            CC
            BCC
        End Enum

        Private _Priority As Priority
        Private _Subject, _SenderName, _SenderEmail, _Body As String
        Private ReadOnly _Recipients As New Dictionary(Of RecipientType, String)
        Private ReadOnly _Attachments As New List(Of KeyValuePair(Of String, Byte()))

        Public Function Create(ByVal mapi As NetMAPI, ByVal priority As Priority) As Boolean
            _Priority = priority
            Return True
        End Function

        Public Sub SetSubject(ByVal subject As String)
            _Subject = subject
        End Sub

        Public Sub SetSenderName(ByVal name As String)
            _SenderName = name
        End Sub

        Public Sub SetSenderEmail(ByVal email As String)
            _SenderEmail = email
        End Sub

        ''' <summary>Adds the addresses of list ("a@x; b@y") to the recipients of the type.</summary>
        Public Function AddRecipient(ByVal list As String, ByVal type As RecipientType) As Boolean
            If String.IsNullOrEmpty(list) Then Return False
            _Recipients(type) = If(_Recipients.ContainsKey(type), _Recipients(type) & "; ", "") & list
            Return True
        End Function

        Public Sub SetRTF(ByVal text As String)
            _Body = text
        End Sub

        ''' <summary>Reads the file at path now; it is attached under name. False when it cannot be read.</summary>
        Public Function AddAttachment(ByVal path As String, ByVal name As String) As Boolean
            If Not IO.File.Exists(path) Then Return False
            _Attachments.Add(New KeyValuePair(Of String, Byte())(name, IO.File.ReadAllBytes(path)))
            Return True
        End Function

        ''' <summary>Shows the message in the client's compose form; non-zero when it is shown.</summary>
        Public Function ShowForm(ByVal mapi As NetMAPI) As Integer
            Write("Shown")
            Return 1
        End Function

        Public Function Save(ByVal close As Boolean) As Boolean
            Write("Outbox")
            Return True
        End Function

        Public Function Send() As Boolean
            Write("Sent")
            Return True
        End Function

        Private Sub Write(ByVal folder As String)
            Dim headers As New StringBuilder("From: " & _SenderName & " <" & _SenderEmail & ">" & vbCrLf)
            For Each recipients As KeyValuePair(Of RecipientType, String) In _Recipients
                headers.Append(StrConv(recipients.Key.ToString(), VbStrConv.ProperCase) & ": " & recipients.Value & vbCrLf)
            Next
            headers.Append("Subject: " & _Subject & vbCrLf & "Importance: " & _Priority.ToString().Substring(11).ToLower() & vbCrLf & "X-Mailer: MAPI" & vbCrLf)
            MailFolder.Store(folder, Guid.NewGuid().ToString("N"), MailFolder.Message(headers.ToString(), "text/rtf", _Body, _Attachments))
        End Sub
    End Class

End Namespace
