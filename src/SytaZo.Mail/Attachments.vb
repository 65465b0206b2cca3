''' <summary>
''' Holds one attachment's file path and description, plus a CollectionBase list of such items whose
''' indexer casts each stored object back to T.
''' </summary>
Public Class Attachment
    Public FileName As String
    Public FileDesc As String
End Class

Public Class Attachments(Of T)
    Inherits CollectionBase

    Public Default Property Item(ByVal index As Integer) As T
        Get
            Return CType(List(index), T)
        End Get
        Set(ByVal Value As T)
            List(index) = Value
        End Set
    End Property
    Public Function Add(ByVal item As T) As Integer
        ' Returns the zero-based index of the newly appended item.
        Return (List.Add(item))
    End Function

End Class
