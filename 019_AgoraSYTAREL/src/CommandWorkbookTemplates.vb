' Opens the workbook template manager for one connection, for users whose permissions include the
' template-manager bit. The command shows one of two translated labels, both with access key T:
' the menu-system label when built with CommandScope.MenuSystem, otherwise the panel label.
' Execute brings the connection display up to date, checks the permission, then asks the
' connection's FormControllers to show the templates form.
Option Explicit On 
Option Strict On
Imports Agora.Console
Imports Agora.Needle.Extensions
Imports Agora.Common

Public Class CommandWorkbookTemplates
    Inherits Command

    ''' <summary>
    ''' Field initializers run at construction, so these translations reflect the language active
    ''' when the command is created.
    ''' </summary>
    Private _TextPanel As String = SytarelMain.oAgora.Translate("@WB_TMPLTS")
    Private _TextMenuSystem As String = SytarelMain.oAgora.Translate("@WB_TMPLT_MAN")
    Private Const _AccessKey As Char = "T"c

    Private _ConnectionIndex As Integer
    Private _Scope As CommandScope

    Public Sub New(ByVal Scope As CommandScope, ByVal ConnectionIndex As Integer)
        MyBase.New()
        MyBase.IconHashTable = SytarelMain.IconHashTable
        MyBase.IconName = "Manage Workbook Templates"
        MyBase.CommandGroupName = SytarelMain.oAgora.Translate("@BGT_BUDGET")
        MyBase.CommandGroupDisplayOrder = 100
        MyBase.CommandDisplayOrder = 600
        _ConnectionIndex = ConnectionIndex
        _Scope = Scope
        ' Runs last so that _Scope already holds the caller's value when the label is chosen.
        Synchronise()
    End Sub

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' Looked up afresh on each use rather than cached, so Execute never holds a stale
            ' connection object.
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
        ' Stops with False if the display cannot be refreshed, so no check runs against outdated
        ' user data.
        If Connection.EnsureDisplayIsUpToDate = False Then Return False
        Dim User As VbmUser = Connection.Filter.CurrentUser
        ' A zero result means the user lacks the template-manager bit; a message is shown and
        ' nothing opens.
        If (User.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralTemplateManager) = 0 Then
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SEC_PERM_NOFNC"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            Return False
        End If
        Connection.FormControllers.Show(FormControllerShowStyle.WorkbookTemplates, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", Nothing, False)
        Return True
    End Function

End Class
