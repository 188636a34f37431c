Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' Opens the dialog that dispatches the selected workbooks to their contacts by e-mail. The user needs the
''' GeneralDispatchManager permission.
''' </summary>
Public Class CommandDispatchViaEmail
	Inherits Command

	''' <summary>
	''' The caption is translated once, when the field is initialised, and assigned to Text as the
	''' constructor's last step.
	''' </summary>
	Private _Text As String = oAgora.Translate("@BGT_DISPEMAIL")
	Private _ConnectionIndex As Integer
	Private _Scope As CommandScope

	Public Sub New(ByVal Scope As CommandScope, ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Dispatch via Email"
		Me.CommandGroupName = oAgora.Translate("@BGT_DISPATCH")
		Me.CommandGroupDisplayOrder = 300
		' Command order 200 sorts this after the file-system dispatch (100) inside the same
		' dispatch group, order 300.
		Me.CommandDisplayOrder = 200
		_ConnectionIndex = ConnectionIndex
		_Scope = Scope
		Me.Text = _Text

	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			' The connection is looked up by index each time it is used.
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Public Overrides Function Execute() As Boolean

		' Execute returns False here if the display cannot be made current, before permissions are
		' checked.
		If Not Connection.EnsureDisplayIsUpToDate Then Return False

		' Only the dispatch bit of the permission mask is tested. When it is zero the user sees
		' the error message and no dialog opens.
		If (Connection.Filter.CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralDispatchManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Return False
		End If

		' Show's outcome is not examined, so True means only that the dialog was requested.
		Connection.FormControllers.Show(FormControllerShowStyle.DispatchViaEmail, Connection)
		Return True

	End Function

End Class
