' Stand-in helper shared by the three mail-client stand-ins (MAPI, Outlook, Lotus Notes): it writes
' down what a client would have done with a message, as a MIME (.eml) text file in a folder for the
' action (Shown, Outbox, Drafts, Sent) under one mail folder, named by the SYTAZO_MAIL environment
' variable, else "SytaZoMail" in the temporary folder.
Namespace Global.SytaZo.Stubs.Mail

    Friend Module MailFolder

        Function Root() As String
            Dim folder As String = Environment.GetEnvironmentVariable("SYTAZO_MAIL")
            Return If(String.IsNullOrEmpty(folder), Path.Combine(Path.GetTempPath(), "SytaZoMail"), folder)
        End Function

        ''' <summary>Writes the message text as name.eml in the action's folder and returns its path.</summary>
        Function Store(ByVal action As String, ByVal name As String, ByVal text As String) As String
            Dim folder As String = Path.Combine(Root(), action)
            Directory.CreateDirectory(folder)
            Dim file As String = Path.Combine(folder, name & ".eml")
            IO.File.WriteAllText(file, text)
            Return file
        End Function

        ''' <summary>
        ''' A whole message: its header lines, then the body and each attachment (file name, content)
        ''' as the parts of a multipart/mixed body.
        ''' </summary>
        Function Message(ByVal headers As String, ByVal bodyType As String, ByVal body As String, ByVal attachments As IEnumerable(Of KeyValuePair(Of String, Byte()))) As String
            Dim parts As New List(Of String) From {Part("Content-Type: " & bodyType & vbCrLf, Encoding.UTF8.GetBytes(body), True)}
            For Each attachment As KeyValuePair(Of String, Byte()) In attachments
                parts.Add(Part("Content-Type: application/octet-stream" & vbCrLf & "Content-Disposition: attachment; filename=""" & attachment.Key & """" & vbCrLf, attachment.Value, False))
            Next
            Return headers & Multipart(parts)
        End Function

        ''' <summary>One MIME part: header lines, a blank line, then the content, as text or in base64.</summary>
        Function Part(ByVal headers As String, ByVal content As Byte(), ByVal text As Boolean) As String
            If text Then Return headers & vbCrLf & Encoding.UTF8.GetString(content)
            Return headers & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & Convert.ToBase64String(content, Base64FormattingOptions.InsertLineBreaks)
        End Function

        Function Multipart(ByVal parts As IEnumerable(Of String)) As String
            Dim boundary As String = "=_" & Guid.NewGuid().ToString("N")
            Dim text As New StringBuilder("Content-Type: multipart/mixed; boundary=""" & boundary & """" & vbCrLf & vbCrLf)
            For Each part As String In parts
                text.Append("--" & boundary & vbCrLf & part & vbCrLf)
            Next
            Return text.Append("--" & boundary & "--" & vbCrLf).ToString()
        End Function

    End Module

End Namespace
