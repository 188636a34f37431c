''' <summary>
''' Command carrying only a caption; Execute takes no action and reports True.
''' </summary>
Public Class CommandNothing
    Inherits Command

    Public Sub New(ByVal Text As String)
        MyBase.New(Text)
    End Sub

    Public Overrides Function Execute() As Boolean

        Try

            Return True

        Catch ex As Exception
            LsMain.oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try

    End Function

End Class
