' Menu command that opens the user security manager form for one connection, first in the
' @SECURITY group at group order 500. Execute returns False if the display cannot be made current.
' It also returns False, after an error box, if the current user lacks GeneralSecurityManager.
' Otherwise it shows the form and returns True.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageUsers
	Inherits Command

	Private _Text As String = oAgora.Translate("@BGT_USERS")
	Const _AccessKey As Char = "U"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Users"
		Me.CommandGroupName = oAgora.Translate("@SECURITY")
		Me.CommandGroupDisplayOrder = 500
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
		' GeneralSecurityManager also gates the budget security and security report commands, so
		' this one bit controls all three.
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralSecurityManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.UserSecurityManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
