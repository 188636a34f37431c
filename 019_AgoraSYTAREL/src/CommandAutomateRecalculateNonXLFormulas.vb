Imports Agora.Console

''' <summary>
''' Runs the automation task RecalculateNonXL: recalculates the Vision formulas of the task's workbooks
''' (SytarelMain.AutomationTask names the object), unattended; the result is the dialog's
''' Automate result, and its messages go to SytarelMain.AutomationLog.
''' </summary>
Public Class CommandAutomateRecalculateNonXLFormulas
	Inherits Command

	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)
		MyBase.New()
		_ConnectionIndex = ConnectionIndex
	End Sub

	Public Overrides Function Execute() As Boolean

		SytarelMain.IsAutomating = True
		Try
			Dim Form As WorkbookUtilityManager = WorkbookUtilityManager.GetForm(_ConnectionIndex)
			Form.UtilityStyle = WorkbookUtilityStyle.RecalculateVisionFormulas
			Return Form.Automate()
		Finally
			SytarelMain.IsAutomating = False
		End Try

	End Function

End Class
