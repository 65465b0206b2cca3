Imports System.IO
Imports System.IO.Compression
Imports SytaZo.Encryption

Public Class EncryptionTests

    <Fact>
    Public Sub TextAndBytesComeBackWithTheirKey()
        ' The ä checks that a non-ASCII character survives Encrypt64 and DecryptBase64 with the
        ' same key.
        Dim text As String = Encrypt.Encrypt64("form-42 ä", Keys.KeySytaZoWebServices)
        Assert.NotEqual("form-42 ä", text)
        Assert.Equal("form-42 ä", Decrypt.DecryptBase64(text, Keys.KeySytaZoWebServices))

        Dim data As Byte() = {1, 2, 3, 250}
        ' The byte 250 is above 127, so the byte round trip must keep values outside the ASCII
        ' range.
        Assert.Equal(data, Decrypt.Decrypt(Encrypt.Encrypt(data, "k"), "k"))
    End Sub

    <Fact>
    Public Sub AWrongKeyDoesNotGiveTheTextBack()
        Dim text As String = Encrypt.Encrypt64("secret text", "right")
        Dim result As String = Nothing
        Try
            ' A wrong key may throw or return other text. Both pass, because result stays Nothing
            ' when it throws.
            result = Decrypt.DecryptBase64(text, "wrong")
        Catch ex As Exception
        End Try
        Assert.NotEqual("secret text", result)
    End Sub

    <Fact>
    Public Sub DecompressUndoesGZip()
        Dim buffer As New MemoryStream()
        Using zip As New GZipStream(buffer, CompressionMode.Compress)
            zip.Write({7, 8, 9}, 0, 3)
        End Using
        ' ToArray runs after Using has closed the GZipStream, which is when the last compressed
        ' data is written to buffer.
        Assert.Equal(New Byte() {7, 8, 9}, Compression.Decompress(buffer.ToArray()))
    End Sub

End Class
