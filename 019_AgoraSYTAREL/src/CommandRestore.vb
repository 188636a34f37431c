' Opens the restore form for one connection from either the menu system or a panel, and only after
' the display is brought up to date and the current user holds the backup-and-restore permission.
' The constructor fixes the scope and connection index, then Synchronise picks the label to show.
' Execute re-resolves the connection through SytarelMain.ConnectionData on every access, so it
' acts on whatever entry sits at that index when it runs.
Option Explicit On 
Option Strict On
Imports Agora.Console
Imports Agora.Needle.Extensions
Imports Agora.Common

Public Class CommandRestore
    Inherits Command

    ''' <summary>
    ''' Both labels are translated once, when the object is built, so a later language change does
    ''' not reach this command's text.
    ''' </summary>
    Private _TextPanel As String = SytarelMain.oAgora.Translate("@BGT_TTRESTORE")
    Private _TextMenuSystem As String = SytarelMain.oAgora.Translate("@RESTORE")
    Private Const _AccessKey As Char = "R"c

    Private _Scope As CommandScope
    Private _ConnectionIndex As Integer

    Public Sub New(ByVal Scope As CommandScope, ByVal ConnectionIndex As Integer)
        MyBase.New()
        MyBase.IconHashTable = SytarelMain.IconHashTable
        MyBase.IconName = "Restore"
        MyBase.CommandGroupName = SytarelMain.oAgora.Translate("@BACKUP_RESTORE")
        MyBase.CommandGroupDisplayOrder = 400
        MyBase.CommandDisplayOrder = 200
        _ConnectionIndex = ConnectionIndex
        _Scope = Scope
        ' Must follow the assignment of _Scope, because Synchronise picks its label from _Scope.
        Synchronise()
    End Sub

    ''' <summary>
    ''' Resolved by index on every access, so it follows whatever SytarelMain.ConnectionData holds at
    ''' that index.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private Sub Synchronise()
        If _Scope = CommandScope.MenuSystem Then
            MyBase.Text = SytarelMain.oNeedle.String.AccessKeyApply(_TextMenuSystem, _AccessKey)
        Else
            MyBase.Text = SytarelMain.oNeedle.String.AccessKeyApply(_TextPanel, _AccessKey)
        End If
    End Sub

    Public Overrides Function Execute() As Boolean
        ' A failed refresh ends the command with False before any permission check or form is
        ' shown.
        If Connection.EnsureDisplayIsUpToDate = False Then Return False
        Dim User As VbmUser = Connection.Filter.CurrentUser
        ' Permissions is a bit set, so the And leaves zero exactly when the backup-and-restore bit
        ' is clear.
        If (User.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralBackupAndRestoreManager) = 0 Then
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            Return False
        End If
        ' True means only that the form was asked to show, not that anything was restored.
        Connection.FormControllers.Show(FormControllerShowStyle.Restore, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
        Return True
    End Function

End Class
