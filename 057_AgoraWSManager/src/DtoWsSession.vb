''' <summary>
''' Carries a read-only session identifier and a private counter that starts at zero.
''' </summary>
Public Class DtoWsSession
    Public ReadOnly SessionID As String
    Private cCount As Integer = 0
    Public Sub New()
    End Sub
End Class
