' Menu command that opens the profile manager form for one connection, second in the @BGT_BUDGET
' group after the contacts command. Execute first requires an up-to-date display, then requires
' the GeneralProfileManager bit in the current user's Permissions. A missing bit produces an error
' box and False. Only after both checks pass does it show the form and return True.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageProfiles
	Inherits Command

	Private _Text As String = oAgora.Translate("@PROFILE_MAN")
	Const _AccessKey As Char = "P"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Profiles"
		Me.CommandGroupName = oAgora.Translate("@BGT_BUDGET")
		Me.CommandGroupDisplayOrder = 100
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

		' Read after the display check, so the permission test uses the user held by the
		' connection's filter at that moment.
		CurrentUser = Connection.Filter.CurrentUser
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralProfileManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.ProfileManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
