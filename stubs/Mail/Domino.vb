' Stand-in for Lotus Notes' COM interop (Domino), which no registry serves and which needs a Notes
' client and its ID file. The session opens with any password, and its environment (notes.ini) is
' the process environment. A document keeps its items and its MIME entities; Save takes a copy of
' the memo as MIME text, and PutInFolder writes that copy to the folder of that name in the mail
' folder (MailFolder.vb).
Imports SytaZo.Stubs.Mail

Namespace Global.Domino

    Public Enum MIME_ENCODING
        ENC_NONE
        ENC_IDENTITY_BINARY
    End Enum

    Public Enum EOL_TYPE
        EOL_NONE
    End Enum

    Public Class NotesSession
        Public ConvertMime As Boolean

        ''' <summary>
        ''' The password is ignored and the session always opens, whereas Notes fails to initialize
        ''' on a wrong password.
        ''' </summary>
        Public Sub Initialize(Optional ByVal Password As String = "")
        End Sub

        Public Function GetEnvironmentString(ByVal Name As String, Optional ByVal IsSystem As Boolean = False) As String
            Return If(Environment.GetEnvironmentVariable(If(IsSystem, "", "$") & Name), "")
        End Function

        ''' <summary>
        ''' Nothing is opened or checked and CreateOnFail is ignored, unlike Notes, which opens the
        ''' database file on the server.
        ''' </summary>
        Public Function GetDatabase(ByVal Server As String, ByVal DbFile As String, Optional ByVal CreateOnFail As Boolean = True) As NotesDatabase
            Return New NotesDatabase With {.Server = Server, .FilePath = DbFile}
        End Function

        Public Function CreateStream() As NotesStream
            Return New NotesStream
        End Function
    End Class

    Public Class NotesDatabase
        Public Server, FilePath As String

        Public Function CreateDocument() As NotesDocument
            Return New NotesDocument With {.ParentDatabase = Me}
        End Function
    End Class

    Public Class NotesDocument
        Public ParentDatabase As NotesDatabase
        Private ReadOnly _Items As New List(Of NotesItem)
        Private ReadOnly _Mime As New List(Of NotesMIMEEntity)
        Private _UniversalID As String = "", _Saved As String

        Public Function ReplaceItemValue(ByVal Name As String, ByVal Value As Object) As NotesItem
            _Items.RemoveAll(Function(i) String.Equals(i.Name, Name, StringComparison.OrdinalIgnoreCase))
            Dim item As New NotesItem With {.Name = Name, .Text = Convert.ToString(Value)}
            _Items.Add(item)
            Return item
        End Function

        ''' <summary>
        ''' ItemName is ignored, and the entity is not tied to a document item as in Notes.
        ''' </summary>
        Public Function CreateMIMEEntity(Optional ByVal ItemName As String = "Body") As NotesMIMEEntity
            Dim entity As New NotesMIMEEntity
            _Mime.Add(entity)
            Return entity
        End Function

        Public Function Save(ByVal Force As Boolean, ByVal CreateResponse As Boolean) As Boolean
            If _UniversalID = "" Then _UniversalID = Guid.NewGuid().ToString("N").ToUpper()
            Dim memo As New StringBuilder
            For Each item As NotesItem In _Items
                memo.Append(item.Name & ": " & item.Text & vbCrLf)
            Next
            For Each entity As NotesMIMEEntity In _Mime
                memo.Append(entity.ToText())
            Next
            _Saved = memo.ToString()
            Return True
        End Function

        Public Sub PutInFolder(ByVal FolderName As String, Optional ByVal CreateOnFail As Boolean = True)
            ' Writes the text taken at the last Save, so later changes to the document are not in
            ' the file. Before any Save, the text is Nothing.
            MailFolder.Store(FolderName, _UniversalID, _Saved)
        End Sub

        Public ReadOnly Property NotesURL() As String
            Get
                Return "notes://" & ParentDatabase.Server & "/" & ParentDatabase.FilePath.Replace("\", "/") & "/0/" & _UniversalID & "?OpenDocument"
            End Get
        End Property
    End Class

    Public Class NotesItem
        Public Name, Text As String
    End Class

    Public Class NotesRichTextItem
        Inherits NotesItem
    End Class

    Public Class NotesMIMEEntity
        Private ReadOnly _Headers As New List(Of NotesMIMEHeader)
        Private ReadOnly _Children As New List(Of NotesMIMEEntity)
        Private _Content As Byte() = {}
        Private _Text As Boolean = True

        Public Function CreateChildEntity() As NotesMIMEEntity
            Dim child As New NotesMIMEEntity
            _Children.Add(child)
            Return child
        End Function

        Public Function CreateHeader(ByVal HeaderName As String) As NotesMIMEHeader
            Dim header As New NotesMIMEHeader With {.Name = HeaderName, .Value = ""}
            _Headers.Add(header)
            Return header
        End Function

        ''' <summary>Takes the whole text of the stream as content; ContentType replaces the Content-Type header.</summary>
        Public Sub SetContentFromText(ByVal Stream As NotesStream, ByVal ContentType As String, ByVal Encoding As MIME_ENCODING)
            SetContent(Stream, ContentType, True)
        End Sub

        Public Sub SetContentFromBytes(ByVal Stream As NotesStream, ByVal ContentType As String, ByVal Encoding As MIME_ENCODING)
            SetContent(Stream, ContentType, False)
        End Sub

        ''' <summary>
        ''' Does nothing here, unlike Notes, which re-encodes the content.
        ''' </summary>
        Public Sub EncodeContent(ByVal Encoding As MIME_ENCODING)
        End Sub

        Private Sub SetContent(ByVal stream As NotesStream, ByVal contentType As String, ByVal text As Boolean)
            _Headers.RemoveAll(Function(h) String.Equals(h.Name, "Content-Type", StringComparison.OrdinalIgnoreCase))
            _Headers.Insert(0, New NotesMIMEHeader With {.Name = "Content-Type", .Value = contentType})
            _Content = stream.Content.ToArray()
            _Text = text
        End Sub

        Friend Function ToText() As String
            Dim headers As String = String.Concat(_Headers.Select(Function(h) h.Name & ": " & h.Value & vbCrLf))
            If _Children.Count > 0 Then Return headers & MailFolder.Multipart(_Children.Select(Function(c) c.ToText()))
            Return MailFolder.Part(headers, _Content, _Text)
        End Function
    End Class

    Public Class NotesMIMEHeader
        Public Name, Value As String

        Public Function SetHeaderVal(ByVal HeaderValue As String) As Boolean
            Value = HeaderValue
            Return True
        End Function

        Public Function SetHeaderValAndParams(ByVal HeaderParamValue As String) As Boolean
            Value = HeaderParamValue
            Return True
        End Function
    End Class

    ''' <summary>An in-memory stream of text or of a file's bytes.</summary>
    Public Class NotesStream
        Friend Content As New MemoryStream

        Public Sub WriteText(ByVal Text As String, Optional ByVal EOL As EOL_TYPE = EOL_TYPE.EOL_NONE)
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(Text)
            Content.Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>Reads the file in; False when it cannot be opened.</summary>
        Public Function Open(ByVal PathName As String, Optional ByVal Charset As String = "") As Boolean
            If Not IO.File.Exists(PathName) Then Return False
            Dim bytes As Byte() = IO.File.ReadAllBytes(PathName)
            Content.Write(bytes, 0, bytes.Length)
            Return True
        End Function

        Public ReadOnly Property Bytes() As Integer
            Get
                Return CInt(Content.Length)
            End Get
        End Property

        ''' <summary>
        ''' Does nothing here.
        ''' </summary>
        Public Sub Close()
        End Sub

        Public Sub Truncate()
            Content = New MemoryStream
        End Sub
    End Class

End Namespace
