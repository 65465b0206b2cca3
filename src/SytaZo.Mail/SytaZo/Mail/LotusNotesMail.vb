' Builds a draft mail document in the user's Lotus Notes mail database through the Domino COM
' classes, and can open it in the Notes client. The constructor opens a session with the password,
' looks up the mail file from the client environment, and creates a Memo document with a MIME Body
' entity. The HTMLBody setter and AddAttachment each add child entities under that Body. The
' address and subject setters write items straight onto the document. SaveEmail has to come after
' all of these: it saves the document, files it in Drafts, records its Notes URL and then drops
' the Domino references, so later setter or attachment calls hit null references. ShowMessage uses
' the URL recorded by SaveEmail to launch the Notes client found through the registry.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System
Imports Microsoft.Win32
Imports System.IO
Namespace SytaZo.Mail
Public Class CObjectDispose
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' This only tells the runtime to skip finalization; no Domino or COM object is released
        ' here.
        GC.SuppressFinalize(Me)
    End Sub
End Class

Friend Class LotusNotesMail
    Inherits CObjectDispose

    ''' <summary>
    ''' SaveEmail clears the session, database, document and item references, but leaves _body in
    ''' place.
    ''' </summary>
    Private _NotesSession As Domino.NotesSession
    Private _NotesDatabase As Domino.NotesDatabase
    Private _NotesDocument As Domino.NotesDocument
    Private _body As Domino.NotesMIMEEntity
    Private _NotesRichTextItem As Domino.NotesRichTextItem
    Private _NotesItem As Domino.NotesItem

    Private _lotusClientPassword As String = Nothing
    Private _lotusnotesserverName As String = Nothing
    Private _MailDBName As String = Nothing
    ''' <summary>
    ''' This value is only stored and reported through FetchServerData.
    ''' </summary>
    Private _IsfetchServerData As Boolean = False
    ''' <summary>
    ''' It stays empty until SaveEmail succeeds, and ShowMessage passes it to the Notes client.
    ''' </summary>
    Private _DocumentURL As String = ""
    Private _HTMLBody As String = ""
    Private _Subject As String = ""
    Private _SendTo As String = ""
    Private _CopyTo As String = ""
    Private _BlindCopyTo As String = ""
    Private _From As String = ""

    Public Sub New(ByVal Password As String, ByVal ServerName As String, ByVal isFetchServerData As Boolean)
        _lotusClientPassword = Password
        _lotusnotesserverName = ServerName
        _IsfetchServerData = isFetchServerData

        Me._NotesSession = New Domino.NotesSession
        ' The session must be initialized with the password before any other session call in this
        ' constructor will work.
        Me._NotesSession.Initialize(Password)

        ' Passing True reads MailFile as a system variable from the client's environment, which
        ' gives the path of the user's mail database.
        Me._MailDBName = Me._NotesSession.GetEnvironmentString("MailFile", True)

        ' The False argument means a missing database is not created.
        Me._NotesDatabase = Me._NotesSession.GetDatabase(Me._lotusnotesserverName, Me._MailDBName, False)
        Me._NotesDocument = Me._NotesDatabase.CreateDocument()

        ' Setting Form to Memo makes Notes treat the document as a mail message.
        Me._NotesItem = Me._NotesDocument.ReplaceItemValue("Form", "Memo")

        ' Body is the parent MIME entity, and each HTMLBody set or AddAttachment call adds
        ' children beneath it.
        _body = _NotesDocument.CreateMIMEEntity("Body")
    End Sub

    Public ReadOnly Property ClientPassword() As String
        Get
            Return Me._lotusClientPassword
        End Get
    End Property

    Public ReadOnly Property LotusNotesServer() As String
        Get
            Return Me._lotusnotesserverName
        End Get
    End Property

    Public ReadOnly Property FetchServerData() As Boolean
        Get
            Return Me._IsfetchServerData
        End Get
    End Property

    Public ReadOnly Property MailDBName() As String
        Get
            Return Me._MailDBName.Replace(".nsf", "")
        End Get
    End Property

    Public ReadOnly Property DocumentURL() As String
        Get
            Return Me._DocumentURL
        End Get
    End Property

    Public Property HTMLBody() As String
        Get
            Return Me._HTMLBody
        End Get
        Set(ByVal value As String)


            ' Each set appends two more children to Body rather than replacing earlier ones, so
            ' setting the body twice leaves both copies in the document.
            Dim results As Domino.NotesStream
            Dim body As Domino.NotesMIMEEntity
            Dim entity As Domino.NotesMIMEEntity
            Dim mimeType As Domino.NotesMIMEHeader

            results = _NotesSession.CreateStream()
            body = _body.CreateChildEntity()
            ' The stream is still empty here, so this first child gets empty text content.
            body.SetContentFromText(results, "text/html;charset=iso-8859-1", Domino.MIME_ENCODING.ENC_NONE)
            entity = _body.CreateChildEntity()
            mimeType = entity.CreateHeader("Content-Type")
            mimeType.SetHeaderVal("multipart/mixed")
            ' This Content-Disposition header is created but never given a value.
            mimeType = entity.CreateHeader("Content-Disposition")
            ' The HTML is written with no line terminator added, and the stream then becomes the
            ' content of the second child.
            results.WriteText(value, Domino.EOL_TYPE.EOL_NONE)
            entity.SetContentFromText(results, "text/HTML;charset=UTF-8", Domino.MIME_ENCODING.ENC_NONE)
            entity.EncodeContent(Domino.MIME_ENCODING.ENC_NONE)


            results.Close()
            results.Truncate()
            ' This lets the session convert MIME items to rich text when they are read back.
            _NotesSession.ConvertMime = True
            ' The getter returns this cached string, not anything read back from the document.
            Me._HTMLBody = value

        End Set
    End Property

    Public Property SubJect() As String
        Get
            Return Me._Subject
        End Get
        Set(ByVal value As String)
            ' The cached value is the text of the item Notes stored, not the raw argument, and the
            ' same holds for the recipient and From setters below.
            Me._Subject = Me._NotesDocument.ReplaceItemValue("Subject", value).Text
        End Set
    End Property

    Public Property SendTo() As String
        Get
            Return Me._SendTo
        End Get
        Set(ByVal value As String)
            Me._SendTo = Me._NotesDocument.ReplaceItemValue("SendTo", value).Text
        End Set
    End Property

    Public Property CopyTo() As String
        Get
            Return Me._CopyTo
        End Get
        Set(ByVal value As String)
            Me._CopyTo = Me._NotesDocument.ReplaceItemValue("CopyTo", value).Text
        End Set
    End Property

    Public Property BlindCopyTo() As String
        Get
            Return Me._BlindCopyTo
        End Get
        Set(ByVal value As String)
            Me._BlindCopyTo = Me._NotesDocument.ReplaceItemValue("BlindCopyTo", value).Text
        End Set
    End Property

    Public Property From() As String
        Get
            Return Me._From
        End Get
        Set(ByVal value As String)
            Me._From = Me._NotesDocument.ReplaceItemValue("From", value).Text
        End Set
    End Property

    Public Overridable Sub SaveEmail(ByRef pErrorMessageString As String)
        Try
            ' Passing True as the first argument forces the save.
            _NotesDocument.Save(True, True)
            _NotesDocument.PutInFolder("Drafts")
            ' ShowMessage needs this URL to open the saved draft.
            Me._DocumentURL = _NotesDocument.NotesURL()
        Catch ex As Exception
            ' Errors do not propagate; the caller receives the message through the ByRef string,
            ' which stays unchanged on success.
            pErrorMessageString = ex.Message
        Finally
            ' This cleanup runs even when the save fails, so the instance can be saved only once
            ' and is unusable afterwards.
            If (Not (Me._NotesItem Is Nothing)) Then
                Me._NotesItem = Nothing
            End If
            If (Not (Me._NotesRichTextItem Is Nothing)) Then
                Me._NotesRichTextItem = Nothing
            End If
            If (Not (Me._NotesDocument Is Nothing)) Then
                Me._NotesDocument = Nothing
            End If
            If (Not (Me._NotesDatabase Is Nothing)) Then
                Me._NotesDatabase = Nothing
            End If
            If (Not (Me._NotesSession Is Nothing)) Then
                Me._NotesSession = Nothing
            End If
        End Try
    End Sub

    ''' <summary>
    ''' fName is the file that is read, and its name alone is written into the header. A relative
    ''' path resolves against the current directory.
    ''' </summary>
    Public Sub AddAttachment(ByVal fName As String, ByVal fDesc As String)
        ' It builds the same pair of children as the HTMLBody setter, but the second child carries
        ' the file's bytes instead of text.
        Dim results As Domino.NotesStream
        Dim body As Domino.NotesMIMEEntity
        Dim entity As Domino.NotesMIMEEntity
        Dim mimeType As Domino.NotesMIMEHeader


        results = _NotesSession.CreateStream()
        body = _body.CreateChildEntity()
        ' The stream is empty, so this child carries no content.
        body.SetContentFromText(results, "text/html;charset=iso-8859-1", Domino.MIME_ENCODING.ENC_NONE)

        entity = _body.CreateChildEntity()
        mimeType = entity.CreateHeader("Content-Type")
        mimeType.SetHeaderVal("multipart/mixed")
        ' For example, "C:\docs\report.pdf" produces filename="report.pdf" in this header.
        mimeType = entity.CreateHeader("Content-Disposition")
        ' The filename parameter is the file's name alone, quoted.
        mimeType.SetHeaderValAndParams("attachment; filename=""" & Path.GetFileName(fName) & """;")
        ' A fresh stream is created so the file can be opened for reading into it.
        results = _NotesSession.CreateStream()
        ' Open returns 0 on failure; the user is warned, but the method carries on.
        If results.Open(fName, "binary") = 0 Then
            MessageBox.Show("Open failed")
        End If

        ' An empty or unopened file is only warned about, and an attachment entity is still
        ' written.
        If (results.Bytes = 0) Then
            MessageBox.Show("File has no content")
        End If

        ' The content type follows the file's extension, e.g. application/msword for a .doc.
        entity.SetContentFromBytes(results, System.Web.MimeMapping.GetMimeMapping(fName), Domino.MIME_ENCODING.ENC_IDENTITY_BINARY)


        results.Close()
        results.Truncate()
        _NotesSession.ConvertMime = True
    End Sub

    ''' <summary>
    ''' It always returns True, even when the client is missing or fails to start, because every
    ''' exception is swallowed.
    ''' </summary>
    Public Function ShowMessage() As Object

        Try
            Dim lotusPath As String = ReadRegistry()
            If lotusPath <> "" Then
                ' "notes" is appended directly, so the registry path must end with a separator;
                ' "C:\Notes\" becomes "C:\Notes\notes".
                lotusPath = lotusPath & "notes"
                ' The document URL is passed as the argument, and it is empty unless SaveEmail
                ' succeeded first.
                Process.Start(lotusPath, Me.DocumentURL)
                Threading.Thread.Sleep(500)
            Else
                ' This is caught by the handler below, so the caller never sees it.
                Throw New Exception("Lotus Notes client not installed in the system")
            End If
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' It reads the path value under HKLM\SOFTWARE\Lotus\Notes and returns "" when the key is
    ''' missing or reading fails, such as an absent value making ToString throw.
    ''' </summary>
    Private Function ReadRegistry() As String

        Dim key As RegistryKey = Nothing
        Dim rtnValue As String = ""

        Try
            key = Registry.LocalMachine.OpenSubKey("SOFTWARE\Lotus\Notes")
            If Not key Is Nothing Then
                rtnValue = key.GetValue("path").ToString
            End If
        Catch ex As Exception
        Finally
            ' The key is closed whether or not the read succeeded.
            If Not key Is Nothing Then key.Close()
        End Try

        Return rtnValue
    End Function

End Class
End Namespace
