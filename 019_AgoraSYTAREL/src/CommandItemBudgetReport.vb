Option Strict On


Imports Agora.Console


Public Class CommandItemBudgetReport
    Inherits Command


    ''' <summary>
    ''' Translated once, when the instance is built. Synchronise then applies the access key R to
    ''' this text to form the menu caption.
    ''' </summary>
    Private _Text As String = oAgora.Translate("@BUDGET_REPT")
    Private Const _AccessKey As Char = "R"c

    Private _ConnectionIndex As Integer

    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Budget Report"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' Read again on every access from the index given to the constructor, so the command
            ' uses whatever connection SytarelMain holds at that index at the moment.
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub


    Public Overrides Function Execute() As Boolean

        ' If the connection's display cannot be brought up to date, the command stops before it
        ' reads the selection.
        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        Dim oItem As ConsoleTreeItem = Nothing

        ' The Finally block is empty and catches nothing, so an exception from the selection
        ' lookup still reaches the caller.
        Try
            oItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        Finally
        End Try

        ' A selected tree item is required, but the report is opened from the connection index
        ' alone. The selected item is not passed to it.
        If oItem Is Nothing Then Return False

        ' Using disposes the report after the modal ShowDialog returns.
        Using Report As New BudgetReport(Connection.ConnectionIndex, Nothing, "@BUDGET_REPT")
            Report.ShowDialog()
        End Using

        Return True

    End Function

End Class
