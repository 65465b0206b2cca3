''' <summary>
''' A hash algorithm chosen by Provider.
''' </summary>
Public Class Hash

    Public Enum Provider
        SHA1_Managed
        SHA256
    End Enum

    Private m_Algorithm As HashAlgorithm

    Public Sub New(ByVal p As Provider)
        If p = Provider.SHA256 Then
            m_Algorithm = New SHA256Managed()
        Else
            m_Algorithm = New SHA1Managed()
        End If
    End Sub

End Class
