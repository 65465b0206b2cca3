Imports System.IO
Imports SytaZo.File.Question
Imports SytaZo.Mail
Imports SytaZo.SystemFramework.Properties

''' <summary>
''' Mail through the three client stand-ins, which write each message into a folder for the action
''' under the mail folder that SYTAZO_MAIL names; each test has a folder of its own.
''' </summary>
Public Class MailTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new instance for each test, so the GUID gives every test a fresh mail folder.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "mail-" & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' General.Default is shared settings, so the client each test picks is put back in Dispose.
    ''' </summary>
    Private ReadOnly savedClient As String = General.Default.EmailClient
    ''' <summary>
    ''' This is the base64 of the text written into a.doc, which AssertLetter finds to show the
    ''' file's bytes went into the message.
    ''' </summary>
    Private ReadOnly attachment As String = Convert.ToBase64String(Text.Encoding.UTF8.GetBytes("clause text"))

    Public Sub New()
        Directory.CreateDirectory(folder)
        IO.File.WriteAllText(Path.Combine(folder, "a.doc"), "clause text")
        Environment.SetEnvironmentVariable("SYTAZO_MAIL", folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        General.Default.EmailClient = savedClient
        Environment.SetEnvironmentVariable("SYTAZO_MAIL", Nothing)
        ' The recursive delete also removes the action folders the clients wrote into.
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>A message to bob, cy (Cc) and di (Bcc) with a.doc given by a path with doubled backslashes.</summary>
    Private Function NewMessage(ByVal action As QuestionFileProperties.Action) As MailMessage
        Dim message As New MailMessage(action) With {.SenderName = "Ann", .SenderEmail = "ann@example.com", .Recipients = "bob@example.com",
            .CCList = "cy@example.com", .BCCList = "di@example.com", .SubJect = "Lease", .HTMLBody = "<p>Signed</p>"}
        ' VB does not escape "\\", so this path has two backslashes, and the check on
        ' Attachments(0) expects one.
        message.AddAttachment(folder & "\\a.doc", "a.doc")
        Return message
    End Function

    ''' <summary>Hands the message to the client, answering any box; returns the boxes' captions.</summary>
    Private Function Show(ByVal message As MailMessage) As List(Of String)
        ' ShowMessage must return a true value. Any box shown meanwhile is answered OK, and its
        ' caption is returned.
        Return Dialogs.Answer(Sub() Assert.True(CBool(message.ShowMessage())), DialogResult.OK)
    End Function

    ''' <summary>The text of the one message in the action's folder.</summary>
    Private Function Written(ByVal action As String) As String
        ' Assert.Single fails if the action folder holds no file or more than one.
        Return IO.File.ReadAllText(Assert.Single(Directory.GetFiles(Path.Combine(folder, action))))
    End Function

    Private Sub AssertLetter(ByVal text As String, ParamArray fields As String())
        ' Every client's letter must also carry the subject, the HTML body and the a.doc
        ' attachment.
        For Each field As String In fields.Concat({"Subject: Lease", "<p>Signed</p>", "filename=""a.doc""", attachment})
            Assert.Contains(field, text)
        Next
    End Sub

    <Fact>
    Public Sub MapiShowsSavesToTheOutboxOrSendsByAction()
        General.Default.EmailClient = "Mapi"
        ' Each pair gives an Action name and the folder its message is written to.
        For Each job As String() In {({"None", "Shown"}), ({"SaveEmail", "Outbox"}), ({"SendEmail", "Sent"})}
            Dim message As MailMessage = NewMessage(CType([Enum].Parse(GetType(QuestionFileProperties.Action), job(0)), QuestionFileProperties.Action))
            Assert.Equal(folder & "\a.doc", message.Attachments(0).FileName)
            Assert.Empty(Show(message))
            message.ShutDownMapi()
            AssertLetter(Written(job(1)), "From: Ann <ann@example.com>", "To: bob@example.com", "Cc: cy@example.com", "Bcc: di@example.com", "X-Mailer: MAPI")
        Next
    End Sub

    <Fact>
    Public Sub OutlookSavesShowsOrSendsTheItem()
        General.Default.EmailClient = "OutLook"
        For Each job As String() In {({"Save", "Drafts"}), ({"Show", "Shown"}), ({"Send", "Sent"})}
            Assert.Empty(Show(NewMessage(CType([Enum].Parse(GetType(QuestionFileProperties.Action), job(0)), QuestionFileProperties.Action))))
            AssertLetter(Written(job(1)), "To: bob@example.com", "Cc: cy@example.com", "Bcc: di@example.com", "Content-Type: text/html", "X-Mailer: Outlook")
        Next
    End Sub

    <Fact>
    Public Sub TheClientIsTheOneSetWhenTheMessageIsShownAndNotesGetsAMemoInDrafts()
        General.Default.EmailClient = "Mapi"
        Dim message As MailMessage = NewMessage(QuestionFileProperties.Action.None)
        ' The message type is fixed from the client set at construction: Mapi here, before the
        ' client changes to Lotus Notes.
        Assert.Equal(MailMessage.MessageTypes.Mapi, message.Messagetype)
        General.Default.EmailClient = "Lotus Notes"
        ' A .txt file is used so its content type, text/plain, can be told apart from a.doc's
        ' application/msword.
        IO.File.WriteAllText(Path.Combine(folder, "b.txt"), "note")
        message.AddAttachment(Path.Combine(folder, "b.txt"), "b.txt")

        Assert.Empty(Show(message))

        Dim memo As String = Written("Drafts")
        For Each field As String In {"Form: Memo", "Subject: Lease", "SendTo: bob@example.com", "CopyTo: cy@example.com", "BlindCopyTo: di@example.com", "ann@example.com",
                                     "text/HTML;charset=UTF-8", "<p>Signed</p>", "attachment; filename=""a.doc"";", "Content-Type: application/msword",
                                     attachment, "attachment; filename=""b.txt"";", "Content-Type: text/plain"}
            Assert.Contains(field, memo)
        Next
        ' No Shown folder means the Mapi route that the message was built with did not handle it.
        Assert.False(Directory.Exists(Path.Combine(folder, "Shown")))
    End Sub

    <Fact>
    Public Sub AnAttachmentNotesCannotOpenIsReportedAndTheMemoIsStillSaved()
        General.Default.EmailClient = "Lotus Notes"
        Dim message As MailMessage = NewMessage(QuestionFileProperties.Action.None)
        message.AddAttachment(Path.Combine(folder, "missing.doc"), "missing.doc")

        ' Two boxes are answered, and the memo still names the missing file.
        Assert.Equal(2, Show(message).Count)
        Assert.Contains("filename=""missing.doc""", Written("Drafts"))
    End Sub

    <Fact>
    Public Sub AnAttachmentOutlookCannotReadIsReportedInABoxAndNothingIsSent()
        General.Default.EmailClient = "OutLook"
        Dim message As MailMessage = NewMessage(QuestionFileProperties.Action.Send)
        message.AddAttachment(Path.Combine(folder, "missing.doc"), "missing.doc")

        ' One box reports the unreadable file, and no Sent folder shows nothing was sent.
        Assert.Single(Show(message))
        Assert.False(Directory.Exists(Path.Combine(folder, "Sent")))
    End Sub

    <Fact>
    Public Sub AnUnknownClientHandsTheMessageToNone()
        General.Default.EmailClient = "Thunderbird"
        Assert.Empty(Show(NewMessage(QuestionFileProperties.Action.Send)))
        ' No action folder at all means no client wrote the message.
        Assert.Empty(Directory.GetDirectories(folder))
    End Sub

End Class
