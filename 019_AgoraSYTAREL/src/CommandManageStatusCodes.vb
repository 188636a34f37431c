' Menu command that opens the status code manager form for one connection in the @BGT_BUDGET
' group. The constructor assigns no display orders of its own. Execute gates first on an
' up-to-date display and then on the current user's GeneralStatusCodesManager bit. It returns
' False on either failure and True once the form has been requested.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageStatusCodes
	Inherits Command

	Private _Text As String = oAgora.Translate("@STATUS_COD_MAN")
	Const _AccessKey As Char = "S"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Budgets"
		Me.CommandGroupName = oAgora.Translate("@BGT_BUDGET")
		_ConnectionIndex = ConnectionIndex

		Me.Synchronise()

	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Connection = SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Private Sub Synchronise()
		Me.Text = oNeedle.String.AccessKeyApply(_Text, _AccessKey)
	End Sub

	Public Overrides Function Execute() As Boolean

		Dim CurrentUser As VbmUser

		If Not Connection.EnsureDisplayIsUpToDate Then
			Return False
		End If

		CurrentUser = Connection.Filter.CurrentUser
		' Same permission bit as the workbook status command, which opens this same
		' StatusCodeManager form.
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralStatusCodesManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.StatusCodeManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
