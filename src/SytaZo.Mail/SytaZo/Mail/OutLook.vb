' Builds an Outlook mail item through Outlook interop and saves, displays or sends it according to
' Action. The constructor creates an Outlook Application object and one mail item. The property
' setters only buffer strings, while AddAttachment goes straight onto the item. Create copies the
' buffered recipients, subject and HTML body onto the item, performs the chosen action and then
' releases the item, so each instance supports one Create call. Any later Create or AddAttachment
' call finds no item.
Imports Microsoft.Office
Imports Microsoft.Office.Interop.Vbe
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Tools
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop.Outlook
Imports System.Runtime.InteropServices.Marshal
Imports SytaZo.File.Question.QuestionFileProperties
Imports SytaZo.Mail.SytaZo.MAPI
Namespace SytaZo.Mail
Friend Class OutLook
    Private _App As Global.Microsoft.Office.Interop.Outlook.Application
    Private _Item As Global.Microsoft.Office.Interop.Outlook._MailItem

    ''' <summary>
    ''' The constructor sets this to Show, and Create reads it to decide what to do with the item.
    ''' </summary>
    Public Action As Global.SytaZo.File.Question.QuestionFileProperties.Action

    Private _HTMLBody As String = ""
    Private _Subject As String = ""
    Private _SendTo As String = ""
    Private _CopyTo As String = ""
    Private _BlindCopyTo As String = ""
    Private _From As String = ""


    Sub New()
        Me._App = New Global.Microsoft.Office.Interop.Outlook.Application
        Me._Item = Me._App.CreateItem(OlItemType.olMailItem)
        Me.Action = Global.SytaZo.File.Question.QuestionFileProperties.Action.Show
    End Sub

    Public Sub Main()
    End Sub


    Public Property HTMLBody() As String
        Get
            Return Me._HTMLBody
        End Get
        Set(ByVal value As String)
            Me._HTMLBody = value
        End Set
    End Property

    Public Property SubJect() As String
        Get
            Return Me._Subject
        End Get
        Set(ByVal value As String)
            Me._Subject = value
        End Set
    End Property

    Public Property SendTo() As String
        Get
            Return Me._SendTo
        End Get
        Set(ByVal value As String)
            Me._SendTo = value
        End Set
    End Property


    Public Property CopyTo() As String
        Get
            Return Me._CopyTo
        End Get
        Set(ByVal value As String)
            Me._CopyTo = value
        End Set
    End Property


    Public Property BlindCopyTo() As String
        Get
            Return Me._BlindCopyTo
        End Get
        Set(ByVal value As String)
            Me._BlindCopyTo = value
        End Set
    End Property


    Public Property From() As String
        Get
            Return Me._From
        End Get
        Set(ByVal value As String)
            Me._From = value
        End Set
    End Property

    Public Function AddAttachment(ByVal strPath As String, ByVal strName As String) As Boolean
        ' strName becomes the attachment's display name, with position and type left at their
        ' defaults; the method returns True whenever Add does not throw.
        Me._Item.Attachments.Add(strPath, , , strName)
        Return True
    End Function

    Public Sub Create()
        Me._Item.[To] = Me.SendTo
        Me._Item.Bcc = Me.BlindCopyTo
        Me._Item.Cc = Me._CopyTo
        Me._Item.Subject = Me.SubJect
        ' The format is switched to HTML before the body is assigned, so the body is stored as
        ' HTML.
        Me._Item.BodyFormat = OlBodyFormat.olFormatHTML


        Me._Item.HTMLBody = Me._HTMLBody

        ' Any other Action value leaves the item neither saved, shown nor sent, but it is still
        ' released below.
        Select Case Me.Action
            Case Global.SytaZo.File.Question.QuestionFileProperties.Action.Save
                Me._Item.Save()
            Case Global.SytaZo.File.Question.QuestionFileProperties.Action.Show
                Me._Item.Display()
            Case Global.SytaZo.File.Question.QuestionFileProperties.Action.Send
                Me._Item.Send()
        End Select

        ' releasing the mail item
        Do While ReleaseComObject(Me._Item) > 0
        Loop
        ' Clearing the field and then forcing a collection with pending finalizers lets the
        ' interop wrappers let go of Outlook promptly.
        Me._Item = Nothing
        GC.Collect()
        GC.WaitForPendingFinalizers()
    End Sub

    Private Sub wApp_Close(ByRef e As Boolean)
        ' This quits the whole Outlook application, not just this item.
        Me._App.Quit()
    End Sub

    ''' <summary>
    ''' It returns the whole file as text, and an empty name falls back to "HTMLPage1.htm" resolved
    ''' against the current directory.
    ''' </summary>
    Private Function GetString(ByVal filename As String) As String


        Dim strbuilder As String = ""
        If "" = filename Then
            filename = "HTMLPage1.htm"

        End If
        Dim fileStream As IO.Stream = System.IO.File.OpenRead(filename)
        Dim streamReader As New IO.StreamReader(fileStream)
        strbuilder &= streamReader.ReadToEnd()
        streamReader.Close()
        Return strbuilder

    End Function

End Class
End Namespace
