' Menu command that opens the budget manager form for one connection, listed in the @BGT_BUDGET
' group at position 300. Execute needs the display to be current, then warns when the database has
' no users and lets the user choose whether to go on. Unlike the permission-gated commands, it
' checks no permission bit.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageBudgets
	Inherits Command

	Private _Text As String = oAgora.Translate("@BUDGET_MANAGE2")
	Const _AccessKey As Char = "B"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Budgets"
		Me.CommandGroupName = oAgora.Translate("@BGT_BUDGET")
		Me.CommandGroupDisplayOrder = 100
		Me.CommandDisplayOrder = 300
		_ConnectionIndex = ConnectionIndex

		Me.Synchronise()

	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			' Read through the index on every access rather than cached, so it reflects what
			' SytarelMain holds now.
			Connection = SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Private Sub Synchronise()
		Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)
	End Sub

	Public Overrides Function Execute() As Boolean

		Dim VbmUsers As List(Of VbmUser)
		Dim Response As DialogResult

		If Not Connection.EnsureDisplayIsUpToDate Then
			Return False
		End If

		VbmUsers = Connection.Database.TableHandlers.User.FindList
		' With zero users, the Yes/No prompt decides, with the project display name inserted into
		' its text. No returns False; Yes falls through and opens the manager anyway.
		If VbmUsers.Count = 0 Then
			Response = SytarelMain.SafeMessage(oAgora.Translate("@SEC_USERNO%?", SytarelMain.ProjectDisplayName), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing)
			If Response = DialogResult.No Then
				Execute = False
				Exit Function
			End If
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.BudgetManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
