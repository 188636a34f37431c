''' <summary>
''' Carries a user name and password pair, both starting as empty strings.
''' </summary>
Public Class DtoWsSessionUser
    Public UserName As String = ""
    Public Password As String = ""
    Public Sub New()
    End Sub
End Class
