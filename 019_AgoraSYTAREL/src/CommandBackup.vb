Imports System.Windows.Forms
Imports Agora.Console

''' <summary>
''' Opens the dialog that backs up every table of the connection into a .gbf archive. The user needs the
''' GeneralBackupAndRestoreManager permission.
''' </summary>
Public Class CommandBackup
	Inherits Command

	''' <summary>
	''' The translated caption is read once when the field is initialised, before the constructor
	''' body runs; the constructor then copies it into Text as its last step.
	''' </summary>
	Private _Text As String = oAgora.Translate("@BGT_BACKUP")
	Private _ConnectionIndex As Integer
	Private _Scope As CommandScope

	Public Sub New(ByVal Scope As CommandScope, ByVal ConnectionIndex As Integer)

		MyBase.New()
		Me.IconHashTable = SytarelMain.IconHashTable
		Me.IconName = "Backup"
		Me.CommandGroupName = oAgora.Translate("@BGT_UTILITIES")
		' Group order 500 and command order 100 set where this command sorts among others; the
		' dispatch commands use group 300.
		Me.CommandGroupDisplayOrder = 500
		Me.CommandDisplayOrder = 100
		_ConnectionIndex = ConnectionIndex
		_Scope = Scope
		Me.Text = _Text

	End Sub

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			' The connection is looked up by index on every access, so Execute always works on
			' whatever SytarelMain.ConnectionData holds at that index when it runs.
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	Public Overrides Function Execute() As Boolean

		If Not Connection.EnsureDisplayIsUpToDate Then Return False

		' Permissions is a bit mask, and the And keeps only the backup-and-restore bit. Zero means
		' the user lacks it, so an error message is shown and nothing opens.
		If (Connection.Filter.CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralBackupAndRestoreManager) = 0 Then
			SytarelMain.SafeMessage(oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			Return False
		End If

		' The result of Show is not checked. True is returned once the request is made.
		Connection.FormControllers.Show(FormControllerShowStyle.Backup, Connection)
		Return True

	End Function

End Class
