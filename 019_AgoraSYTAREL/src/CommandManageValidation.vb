' Menu command that opens the validation manager form for one connection, first in the
' @BGT_TRANSFER group ahead of the transfer command. Execute checks three things in order: an
' up-to-date display, the GeneralTransferManager bit, and Excel readiness through
' oExcel.IsExcelReady. It shows the form only when all three pass.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageValidation
	Inherits Command

	Private _Text As String = oAgora.Translate("@VALIDATE_MAN")
	Const _AccessKey As Char = "V"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Validation"
		Me.CommandGroupName = oAgora.Translate("@BGT_TRANSFER")
		Me.CommandGroupDisplayOrder = 200
		Me.CommandDisplayOrder = 100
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
		' Gated by the transfer permission bit, the same one the transfer command tests.
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralTransferManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		' Leaving without assigning Execute makes the function return False.
		If oExcel.IsExcelReady() = False Then Exit Function

		Connection.FormControllers.Show(FormControllerShowStyle.ValidationManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
