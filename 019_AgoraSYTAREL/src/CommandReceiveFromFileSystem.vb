' Menu command that opens the receive-from-file-system form for one connection, third in the
' @BGT_DISPATCH group at group order 300. Execute requires an up-to-date display and then the
' current user's GeneralDispatchManager bit. A missing bit gives an error box and False; otherwise
' the form is requested and True is returned.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Agora.Needle
Imports Agora.Needle.XmlDataDocument
Imports Agora.Console

Public Class CommandReceiveFromFileSystem
	Inherits Command

	Private _Text As String = oAgora.Translate("@RECEIVE_FROMFS")
	Const _AccessKey As Char = "R"c
	Private _ConnectionIndex As Integer

	Public Sub New(ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Receive from File System"
		Me.CommandGroupName = oAgora.Translate("@BGT_DISPATCH")
		Me.CommandGroupDisplayOrder = 300
		Me.CommandDisplayOrder = 300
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
		' Zero after the AND means the dispatch flag is absent, regardless of any other flags the
		' user holds.
		If (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralDispatchManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Execute = False
			Exit Function
		End If

		Connection.FormControllers.Show(FormControllerShowStyle.ReceiveFromFileSystem, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
		Execute = True

	End Function

End Class
