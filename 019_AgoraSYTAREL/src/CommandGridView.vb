' Opens the grid view form for the connection found at a given index in
' SytarelMain.ConnectionData. Execute first requires the connection's display to be up to date. It
' then reads the selected console tree node and wraps it in a SytarelBudgetObject, and goes on
' only when its style is budget, group or workbook. Any other style shows a no-data message and
' returns False.
Option Strict On

Imports Agora.Console
Imports Agora.Engine

Public Class CommandGridView
    Inherits Command


    ''' <summary>
    ''' The caption is translated once, when the instance is created, and Synchronise adds the
    ''' access key to it afterwards.
    ''' </summary>
    Private _Text As String = oAgora.Translate("@BGT_GRIDVIEW")
    Private Const _AccessKey As Char = "G"c

    Private _ConnectionIndex As Integer


    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        IconHashTable = SytarelMain.IconHashTable : IconName = "Grid View"
        _ConnectionIndex = ConnectionIndex

        Synchronise()

    End Sub


    ''' <summary>
    ''' The connection is looked up by index on every access, so the command uses whatever
    ''' SytarelMain.ConnectionData holds at that index when it runs.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property


    Private Sub Synchronise()

        Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)

    End Sub


    Public Overrides Function Execute() As Boolean

        If Not Connection.EnsureDisplayIsUpToDate Then Return False

        Dim oItem As ConsoleTreeItem = Nothing
        Dim oBudgetObject As SytarelBudgetObject

        ' The empty Finally catches nothing, so an exception from reading the selected node leaves
        ' Execute uncaught.
        Try
            oItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
        Finally
        End Try

        If oItem Is Nothing Then Return False

        oBudgetObject = New SytarelBudgetObject(oItem)

        Select Case oBudgetObject.Style
            Case VbmBudgetObjectStyle.Budget, VbmBudgetObjectStyle.Group, VbmBudgetObjectStyle.Workbook
            Case Else
                SafeMessage(oAgora.Translate("@NO_DATA_FOUND"))
                Return False
        End Select

        Try
            Connection.FormControllers.Show(FormControllerShowStyle.GridView, Connection)

        Catch e As Exception
            oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_ERROR, e.Message)
        End Try

        ' Reached even when Show threw, because that exception is only logged.
        Return True

    End Function

End Class
