Public Class Attachment
    Public FileName As String
    Public FileDesc As String
End Class

''' <summary>
''' Inside this class Attachment names the type parameter, not the Attachment class, so Item and Add
''' work on the supplied type argument.
''' </summary>
Public Class Attachments(Of Attachment)
    Inherits CollectionBase

    Public Default Property Item(ByVal index As Integer) As Attachment
        Get
            Return CType(List(index), Attachment)
        End Get
        Set(ByVal Value As Attachment)
            List(index) = Value
        End Set
    End Property
    Public Function Add(ByVal item As Attachment) As Integer
        Return (List.Add(item))
    End Function

End Class
