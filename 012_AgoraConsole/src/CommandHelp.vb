''' <summary>
''' Command that opens help for a key given at construction, with a translated caption and the
''' "help2" icon from the shared icon table.
''' </summary>
Public Class CommandHelp
    Inherits Command

    Private Const _Text As String = "@HELP&"
    Private _HelpKey As String

    Public Sub New(ByVal HelpKey As String)
        MyBase.New(LsMain.oAgora.Translate(_Text))
        Me.IconHashTable = LsMain.IconHashTable
        Me.IconName = "help2"
        ' Replaces the ID the base constructor took from the translated caption, so the ID stays
        ' "Help" whatever the language.
        Me.ID = "Help"
        Me._HelpKey = HelpKey
    End Sub

    Public Overrides Function Execute() As Boolean

        ' Exceptions from the help display are logged as warnings instead of reaching the caller.
        Try

            LsMain.oAgora.HelpDisplay(Me._HelpKey)

        Catch ex As Exception
            LsMain.oAgora.Debug.Warning("Unhandled Exception", ex.Message)
        End Try

    End Function

End Class
