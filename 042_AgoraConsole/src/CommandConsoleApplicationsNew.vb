''' <summary>
''' Menu command that calls SetupFileOpen with an empty application list and returns its result; any
''' exception is swallowed and gives False.
''' </summary>
Public Class CommandConsoleApplicationsNew : Inherits Command

#Region "Variables"

    Private _Text As String = LsSystem.oNeedle.Agora.Direct.Culture.TransMes("New")
    Private Const _AccessKey As Char = "N"c

#End Region

#Region "Constructors"

    Sub New()
        Text = LsSystem.oNeedle.String.AccessKeyApply(_Text, _AccessKey)
    End Sub

#End Region

#Region "Methods"

    Public Overloads Overrides Function Execute() As Boolean
        Dim OKPressed As Boolean
        Try
            OKPressed = LsSystem.SetupFileOpen(New List(Of Console.ConsoleApplicationDetail))
        Catch
        End Try
        Return (OKPressed)
    End Function

#End Region

End Class
