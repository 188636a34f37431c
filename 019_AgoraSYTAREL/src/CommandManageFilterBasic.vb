' Menu command that opens the basic filter manager form for one connection, the first entry of the
' @OTHER group at group order 600. Execute returns False if the display cannot be brought up to
' date. It also returns False, after an error message, if the current user lacks the
' GeneralFilterManager bit. Otherwise it shows the form and returns True.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandManageFilterBasic
	Inherits Command

	Private _Text As String = oAgora.Translate("@FILTERS_MAN")
	Const _AccessKey As Char = "F"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Manage Filters"
		Me.CommandGroupName = oAgora.Translate("@OTHER")
		Me.CommandGroupDisplayOrder = 600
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
		' Zero means the GeneralFilterManager flag is not set; other flags in Permissions do not
		' grant access here.
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralFilterManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.FilterBasicManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
