''' <summary>
''' AES encryption under a key derived from a key text. Each result begins with its random IV.
''' </summary>
Public NotInheritable Class Encrypt

    ''' <summary>
    ''' The text's UTF-8 bytes encrypted, as Base64 text.
    ''' </summary>
    Public Shared Function Encrypt64(ByVal text As String, ByVal key As String) As String
        Return Convert.ToBase64String(Encrypt(Encoding.UTF8.GetBytes(text), key))
    End Function

    Public Shared Function Encrypt(ByVal data As Byte(), ByVal key As String) As Byte()
        Using aes As Aes = Aes.Create()
            aes.Key = DeriveKey(key)
            aes.GenerateIV()
            Using output As New MemoryStream()
                output.Write(aes.IV, 0, aes.IV.Length)
                Using crypto As New CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write)
                    crypto.Write(data, 0, data.Length)
                End Using
                Return output.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' The 256-bit AES key of a key text: its SHA-256 hash.
    ''' </summary>
    Friend Shared Function DeriveKey(ByVal key As String) As Byte()
        Using sha As SHA256 = SHA256.Create()
            Return sha.ComputeHash(Encoding.UTF8.GetBytes(key))
        End Using
    End Function

End Class
