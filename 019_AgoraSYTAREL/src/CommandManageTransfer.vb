' Menu command that opens the transfer manager form for one connection, second in the
' @BGT_TRANSFER group. Execute runs three gates in order: an up-to-date display, the
' GeneralTransferManager permission bit, and oExcel.IsExcelReady. The permission message is shown
' before Excel readiness is checked.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageTransfer
	Inherits Command

	Private _Text As String = oAgora.Translate("@TRANSFER_MAN")
	Const _AccessKey As Char = "T"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Transfer.ico"
		Me.CommandGroupName = oAgora.Translate("@BGT_TRANSFER")
		Me.CommandGroupDisplayOrder = 200
		Me.CommandDisplayOrder = 200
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
		' The validation command checks this same bit.
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralTransferManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		' Exit Function without assigning Execute returns the Boolean default, False, and this
		' code shows no message for the case.
		If oExcel.IsExcelReady() = False Then Exit Function

		Connection.FormControllers.Show(FormControllerShowStyle.TransferManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
