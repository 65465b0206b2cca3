''' <summary>
''' Undoes Encrypt. A wrong key throws a CryptographicException or gives other bytes.
''' </summary>
Public NotInheritable Class Decrypt

    Public Shared Function DecryptBase64(ByVal text As String, ByVal key As String) As String
        Return Encoding.UTF8.GetString(Decrypt(Convert.FromBase64String(text), key))
    End Function

    Public Shared Function Decrypt(ByVal data As Byte(), ByVal key As String) As Byte()
        Using aes As Aes = Aes.Create()
            aes.Key = Encrypt.DeriveKey(key)
            ' The IV is one AES block: 128 \ 8 - 1 = 15 is the upper bound, so 16 bytes. Encrypt
            ' writes the IV ahead of the ciphertext.
            Dim iv(aes.BlockSize \ 8 - 1) As Byte
            ' Data shorter than 16 bytes makes Array.Copy throw ArgumentException.
            Array.Copy(data, iv, iv.Length)
            aes.IV = iv
            Using output As New MemoryStream()
                ' Disposing the CryptoStream at End Using decrypts the final block and strips its
                ' padding. Output is therefore read only after it closes.
                Using crypto As New CryptoStream(output, aes.CreateDecryptor(), CryptoStreamMode.Write)
                    crypto.Write(data, iv.Length, data.Length - iv.Length)
                End Using
                Return output.ToArray()
            End Using
        End Using
    End Function

End Class
