' Stand-in for Microsoft Outlook's COM interop (Microsoft.Office.Interop.Outlook), which no registry
' serves and which needs Outlook running: a mail item that is saved, displayed or sent is written to
' the Drafts, Shown or Sent folder of the mail folder (MailFolder.vb). The global ReleaseComObject
' module lets code that releases these objects run under Mono, whose Marshal.ReleaseComObject throws
' for every object that is not COM.
Imports SytaZo.Stubs.Mail

Namespace Global.Microsoft.Office.Interop.Outlook

    Public Enum OlItemType
        olMailItem
    End Enum

    Public Enum OlBodyFormat
        olFormatHTML = 2
    End Enum

    Public Class Application
        Public Function CreateItem(ByVal ItemType As OlItemType) As Object
            Return New _MailItem
        End Function

        Public Sub Quit()
        End Sub
    End Class

    Public Class _MailItem
        Public [To], Cc, Bcc, Subject, HTMLBody As String
        Public BodyFormat As OlBodyFormat
        Public ReadOnly Attachments As New Attachments

        Public Sub Save()
            Write("Drafts")
        End Sub

        Public Sub Display(Optional ByVal Modal As Object = Nothing)
            Write("Shown")
        End Sub

        Public Sub Send()
            Write("Sent")
        End Sub

        Private Sub Write(ByVal folder As String)
            Dim headers As String = "To: " & [To] & vbCrLf & "Cc: " & Cc & vbCrLf & "Bcc: " & Bcc & vbCrLf & "Subject: " & Subject & vbCrLf & "X-Mailer: Outlook" & vbCrLf
            MailFolder.Store(folder, Guid.NewGuid().ToString("N"), MailFolder.Message(headers, If(BodyFormat = OlBodyFormat.olFormatHTML, "text/html", "text/plain"), HTMLBody, Attachments.Files))
        End Sub
    End Class

    Public Class Attachments
        Friend ReadOnly Files As New List(Of KeyValuePair(Of String, Byte()))

        ''' <summary>Reads the file Source at once, as Outlook does; it throws when the file cannot be read.</summary>
        Public Sub Add(ByVal Source As Object, Optional ByVal Type As Object = Nothing, Optional ByVal Position As Object = Nothing, Optional ByVal DisplayName As Object = Nothing)
            Files.Add(New KeyValuePair(Of String, Byte())(If(DisplayName, Path.GetFileName(Source)), IO.File.ReadAllBytes(Source)))
        End Sub
    End Class

End Namespace

Namespace Global

    Public Module ComObjects
        ''' <summary>Releases a stand-in object: none holds a COM reference, so the count left is 0.</summary>
        Public Function ReleaseComObject(ByVal o As Object) As Integer
            Return 0
        End Function
    End Module

End Namespace
