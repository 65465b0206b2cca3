''' <summary>
''' A key or other data held as text.
''' </summary>
Public Class Data

    Private m_Text As String

    Public Sub New(ByVal text As String)
        m_Text = text
    End Sub

End Class
