' Menu command that opens the StatusCodeManager form for one connection, at position 900 in the
' @BGT_BUDGET group. Its caption text and form match the status codes command, but this one uses
' access key o, the icon Manage Status Codes and explicit display orders. Execute requires an
' up-to-date display and the GeneralStatusCodesManager bit before showing the form.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageWorkbookStatus
	Inherits Command

	Private _Text As String = oAgora.Translate("@STATUS_COD_MAN")
	Const _AccessKey As Char = "o"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Status Codes"
		Me.CommandGroupName = oAgora.Translate("@BGT_BUDGET")
		Me.CommandGroupDisplayOrder = 100
		Me.CommandDisplayOrder = 900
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
		' A missing bit gives an error box and False, and the form is not opened.
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralStatusCodesManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.StatusCodeManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
