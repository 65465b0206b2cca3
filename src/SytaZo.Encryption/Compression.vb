''' <summary>
''' The web services send documents GZip-compressed.
''' </summary>
Public NotInheritable Class Compression

    ''' <summary>
    ''' Reads the whole GZip stream into memory. Input without a valid GZip header makes CopyTo
    ''' throw InvalidDataException.
    ''' </summary>
    Public Shared Function Decompress(ByVal data As Byte()) As Byte()
        Using input As New GZipStream(New MemoryStream(data), CompressionMode.Decompress)
            Using output As New MemoryStream()
                input.CopyTo(output)
                Return output.ToArray()
            End Using
        End Using
    End Function

End Class
