Imports Agora.Console

''' <summary>
''' A command of the extension module for adjustment workbooks, put in the workbook's popup menu:
''' it runs the module's command once the display is up to date.
''' </summary>
Public Class CommandAdjustmentWorkbookCommandHandler
	Inherits Command

	Private _GemCommand As Command
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer, ByVal Command As Command)
		MyBase.New(Command.Text)
		_GemCommand = Command
		IconManager = Command.IconManager
		Icon = Command.Icon
		IconHashTable = Command.IconHashTable
		IconName = Command.IconName
		_ConnectionIndex = ConnectionIndex
	End Sub

	Public Overrides Function Execute() As Boolean
		If Not SytarelMain.ConnectionData(_ConnectionIndex).EnsureDisplayIsUpToDate Then Return False
		Return _GemCommand.Execute()
	End Function

End Class
