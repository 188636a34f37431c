' Menu command that opens the budget security manager form for one connection. The constructor
' places it in the @SECURITY group and builds its caption. Execute first checks that the display
' is current, then tests the current user's GeneralSecurityManager permission bit, and only then
' asks the connection's form controllers to show the form.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageBudgetSecurity
	Inherits Command

	''' <summary>
	''' Translated once per instance. VB runs field initialisers right after MyBase.New, so
	''' Synchronise in the constructor already sees this value.
	''' </summary>
	Private _Text As String = oAgora.Translate("@SEC_MANAGE")
	Const _AccessKey As Char = "S"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Budget Security"
		Me.CommandGroupName = oAgora.Translate("@SECURITY")
		Me.CommandGroupDisplayOrder = 500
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
		' Bitwise test: the AND is 0 exactly when the flag bit is absent from Permissions,
		' whatever other bits are set.
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralSecurityManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.BudgetSecurityManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
