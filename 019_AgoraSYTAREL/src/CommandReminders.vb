' Menu command that opens the reminders form for one connection, fourth in the @BGT_DISPATCH
' group. It is the only command here whose constructor also takes a CommandScope, which
' Synchronise uses to pick the caption for menu-system or panel use. Execute gates on an
' up-to-date display and the GeneralRemindersManager bit before showing the form.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandReminders
	Inherits Command

	Private _TextPanel As String = oAgora.Translate("@BGT_REMCAPTION")
	Private _TextMenuSystem As String = oAgora.Translate("@BGT_REMCAPTION")
	Const _AccessKey As Char = "R"c
	Private _ConnectionIndex As Integer
	''' <summary>
	''' Fixed at construction; decides which caption field Synchronise applies.
	''' </summary>
	Private _Scope As CommandScope

	Public Sub New(ByVal Scope As CommandScope, ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Reminders"
		Me.CommandGroupName = oAgora.Translate("@BGT_DISPATCH")
		Me.CommandGroupDisplayOrder = 300
		Me.CommandDisplayOrder = 400
		_ConnectionIndex = ConnectionIndex
		_Scope = Scope

		Me.Synchronise()

	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Connection = SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Private Sub Synchronise()
		' MenuSystem gets _TextMenuSystem, and every other scope value falls to the panel caption.
		If _Scope = CommandScope.MenuSystem Then
			Me.Text = oNeedle.String.AccessKeyApply(_TextMenuSystem, _AccessKey)
		Else
			Me.Text = oNeedle.String.AccessKeyApply(_TextPanel, _AccessKey)
		End If
	End Sub

	Public Overrides Function Execute() As Boolean

		Dim CurrentUser As VbmUser

		If Not Connection.EnsureDisplayIsUpToDate Then
			Return False
		End If

		CurrentUser = Connection.Filter.CurrentUser
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralRemindersManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.Reminders, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
