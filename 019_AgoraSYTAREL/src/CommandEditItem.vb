Imports Agora.Console

''' <summary>
''' Edits the item selected in the tree in its manager: a budget, group, workbook or stored file.
''' </summary>
Public Class CommandEditItem
	Inherits Command

	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)
		MyBase.New(oAgora.Translate("@EDIT"))
		_ConnectionIndex = ConnectionIndex
	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			' The connection is resolved by index on each access.
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Public Overrides Function Execute() As Boolean

		' The display is refreshed first, and a failure returns False before the selected node is
		' read.
		If Not Connection.EnsureDisplayIsUpToDate Then Return False

		' The selected console node is dereferenced directly and its tree item is wrapped, so
		' Style and Guid can pick and address the manager.
		Dim Item As New SytarelBudgetObject(oConsole.GetSelectedNode.ConsoleTreeItemGet)
		Select Case Item.Style
			Case VbmBudgetObjectStyle.Budget
				' The budget manager opens without a style or Guid. The three cases below pass the
				' item's Style and Guid, so their manager opens on that item.
				Connection.FormControllers.Show(FormControllerShowStyle.BudgetManager, Connection, True)
			Case VbmBudgetObjectStyle.Group
				Connection.FormControllers.Show(FormControllerShowStyle.BudgetGroupManager, Connection, True, , , Item.Style, Item.Guid)
			Case VbmBudgetObjectStyle.Workbook
				Connection.FormControllers.Show(FormControllerShowStyle.WorkbookManager, Connection, True, , , Item.Style, Item.Guid)
			Case VbmBudgetObjectStyle.StoredFile
				Connection.FormControllers.Show(FormControllerShowStyle.StoredFile, Connection, True, , , Item.Style, Item.Guid)
			' Any style not listed opens nothing and returns False.
			Case Else
				Return False
		End Select
		Return True

	End Function

End Class
