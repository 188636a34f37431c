' Each FormController class below keeps at most one form of one kind. On its first Show it creates
' the form through that form type's GetForm, using the connection's index. On later calls it
' restores the form if minimized and brings it forward, instead of opening a second copy.
' FormControllerHelper holds one lazily created controller per FormControllerShowStyle, sends each
' Show request by style, and passes on only the optional arguments that form accepts. Its CloseAll
' and RefreshData reach every existing controller. A controller keeps its form reference until
' FormClosed is called, so FormClosed must run when the form closes; otherwise the next Show
' reuses the old instance instead of creating a new one.
Imports Agora.Needle
Imports Agora.Needle.WindowManagement

''' <summary>
''' Single-instance controller for the Backup form; it takes no extra arguments, so Show only
''' creates or restores.
''' </summary>
Public Class FormControllerBackup

    ''' <summary>
    ''' Nothing means no form is open through this controller; any other value is the one form that
    ''' Show reuses and Abort targets.
    ''' </summary>
    Private _FormInstance As Backup

    ''' <summary>
    ''' The connection matters only when the form is created; on later calls the open form keeps the
    ''' connection index it was built with, and the argument is ignored.
    ''' </summary>
    Public Sub Show(ByVal Connection As TreeItemConnection)

        ' Creation and reuse are exclusive branches, so Show on an open form never builds a second
        ' one.
        If _FormInstance Is Nothing Then
            ' GetForm receives only the integer index from the connection, not the connection
            ' object itself.
            _FormInstance = Backup.GetForm(Connection.ConnectionIndex)
            _FormInstance.Show()
        Else
            ' Only a minimized form needs its bounds put back; a normal or maximized form is just
            ' activated as it is.
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                ' A fresh placement structure is filled by the Win32 GetWindowPlacement call on
                ' the next line through its ByRef argument.
                Dim Placement As New WINDOWPLACEMENT
                ' The placement is read while the form is still minimized, so rcNormalPosition
                ' holds the bounds the window had before it was minimized.
                GetWindowPlacement(_FormInstance.Handle, Placement)
                ' The state is switched to Normal first and the saved bounds applied afterwards,
                ' so the explicit Location and Size are the last word on where the form reappears.
                _FormInstance.WindowState = FormWindowState.Normal
                ' For example, a saved normal rectangle with Left 100 and Top 50 puts the restored
                ' form's top-left corner at (100, 50).
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            ' Activate runs on every reuse, minimized or not, so a form hidden behind other
            ' windows also comes to the front.
            _FormInstance.Activate()
        End If

    End Sub

    ''' <summary>
    ''' Exposes the live form, or Nothing once FormClosed has run or before the first Show; callers
    ''' must check for Nothing.
    ''' </summary>
    Public ReadOnly Property Form() As Backup
        Get
            Return _FormInstance
        End Get
    End Property

    ''' <summary>
    ''' Clearing the reference is what lets the next Show create a new form; nothing else in these
    ''' controllers resets it.
    ''' </summary>
    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    ''' <summary>
    ''' Forwards to the form's own Abort; when no form is open, the call does nothing.
    ''' </summary>
    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        ' Abort does not clear _FormInstance itself; the reference stays until FormClosed is
        ' called.
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the BudgetGroupManager form. It also pushes the new-object flag,
''' object style and object GUID into the form on every Show.
''' </summary>
Public Class FormControllerBudgetGroupManager

    Private _FormInstance As BudgetGroupManager

    ''' <summary>
    ''' IsEditCurrent is acted on after the form is shown or activated. IsNew, ObjectStyle and
    ''' ObjectGuid are written to the form on both paths.
    ''' </summary>
    Public Sub Show(ByVal Connection As TreeItemConnection, _
                    Optional ByVal IsEditCurrent As Boolean = False, Optional ByVal IsNew As Boolean = False, _
                    Optional ByVal ObjectStyle As VbmBudgetObjectStyle = VbmBudgetObjectStyle.Invalid, _
                    Optional ByVal ObjectGuid As String = "")

        If _FormInstance Is Nothing Then
            _FormInstance = BudgetGroupManager.GetForm(Connection.ConnectionIndex)
            ' The settings are assigned before Show, so the form already has them when it first
            ' loads and displays.
            _FormInstance.IsNew = IsNew
            _FormInstance.ObjectStyle = ObjectStyle
            _FormInstance.ObjectGuid = ObjectGuid
            _FormInstance.Show()
        Else
            ' Same restore-from-minimized sequence as the other controllers: read the normal
            ' bounds, switch to Normal, then reapply those bounds.
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            ' All three settings are rewritten on reuse, so a call that omits them resets them to
            ' their defaults. For example, Show(conn) after Show(conn, , True, style, guid) leaves
            ' IsNew False and ObjectStyle Invalid.
            _FormInstance.IsNew = IsNew
            _FormInstance.ObjectStyle = ObjectStyle
            _FormInstance.ObjectGuid = ObjectGuid
            _FormInstance.Activate()
        End If

        ' This runs after either branch, so EditCurrent always acts on a form that is already
        ' showing and has its settings applied.
        If IsEditCurrent Then
            _FormInstance.EditCurrent()
        End If

    End Sub

    ''' <summary>
    ''' The helper's RefreshData reads this and skips the refresh when it is Nothing.
    ''' </summary>
    Public ReadOnly Property Form() As BudgetGroupManager
        Get
            Return _FormInstance
        End Get
    End Property

    ''' <summary>
    ''' Must be called when the form closes; otherwise Show keeps activating the old instance.
    ''' </summary>
    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    ''' <summary>
    ''' No-op when no form is open; otherwise the form's Abort decides how it shuts down.
    ''' </summary>
    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the BudgetManager form; like the budget group controller but
''' carries only the IsNew flag.
''' </summary>
Public Class FormControllerBudgetManager

    Private _FormInstance As BudgetManager

    ''' <summary>
    ''' IsNew is written to the form on both creation and reuse; IsEditCurrent triggers EditCurrent
    ''' after the form is visible.
    ''' </summary>
    Public Sub Show(ByVal Connection As TreeItemConnection, _
                    Optional ByVal IsEditCurrent As Boolean = False, Optional ByVal IsNew As Boolean = False)

        ' The first call creates the form from the connection index; later calls ignore the
        ' connection passed in.
        If _FormInstance Is Nothing Then
            _FormInstance = BudgetManager.GetForm(Connection.ConnectionIndex)
            _FormInstance.IsNew = IsNew
            _FormInstance.Show()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            ' Re-applied on reuse, so omitting IsNew resets an open form's flag to False.
            _FormInstance.IsNew = IsNew
            _FormInstance.Activate()
        End If

        ' Runs after Show or Activate in either branch, so the form is on screen before editing
        ' starts.
        If IsEditCurrent Then
            _FormInstance.EditCurrent()
        End If

    End Sub

    Public ReadOnly Property Form() As BudgetManager
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the ContactManager form; Show only creates, restores or
''' activates.
''' </summary>
Public Class FormControllerContactManager

    Private _FormInstance As ContactManager

    ''' <summary>
    ''' The connection is used only when no form is open yet.
    ''' </summary>
    Public Sub Show(ByVal Connection As TreeItemConnection)

        If _FormInstance Is Nothing Then
            _FormInstance = ContactManager.GetForm(Connection.ConnectionIndex)
            _FormInstance.Show()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            _FormInstance.Activate()
        End If

    End Sub

    Public ReadOnly Property Form() As ContactManager
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the DispatchToFileSystem form. It hands the form a list of GUIDs
''' on every Show.
''' </summary>
Public Class FormControllerDispatchToFileSystem

    Private _FormInstance As DispatchToFileSystem

    ''' <summary>
    ''' Guids may be Nothing, which is the helper's default; it is passed to the form unchanged.
    ''' </summary>
    Public Sub Show(ByVal Connection As TreeItemConnection, ByVal Guids As List(Of String))

        If _FormInstance Is Nothing Then
            _FormInstance = DispatchToFileSystem.GetForm(Connection.ConnectionIndex)
            ' Set before Show so the form has its list when it first appears.
            _FormInstance.Guids = Guids
            _FormInstance.Show()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            ' Replaced on reuse as well, so each call's list supersedes the one given earlier.
            _FormInstance.Guids = Guids
            _FormInstance.Activate()
        End If

    End Sub

    Public ReadOnly Property Form() As DispatchToFileSystem
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the DispatchViaEmail form; it has the same shape as the
''' file-system dispatch controller, including the GUID list.
''' </summary>
Public Class FormControllerDispatchViaEmail

    Private _FormInstance As DispatchViaEmail

    ''' <summary>
    ''' The GUID list is passed on every call; the connection is used only on first creation.
    ''' </summary>
    Public Sub Show(ByVal Connection As TreeItemConnection, ByVal Guids As List(Of String))

        If _FormInstance Is Nothing Then
            _FormInstance = DispatchViaEmail.GetForm(Connection.ConnectionIndex)
            ' The list is assigned before Show so the form sees it from the start.
            _FormInstance.Guids = Guids
            _FormInstance.Show()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            ' A later call overwrites the list of the form that is already open.
            _FormInstance.Guids = Guids
            _FormInstance.Activate()
        End If

    End Sub

    Public ReadOnly Property Form() As DispatchViaEmail
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the FilterBasicManager form; Show only creates, restores or
''' activates.
''' </summary>
Public Class FormControllerFilterBasicManager

    Private _FormInstance As FilterBasicManager

    Public Sub Show(ByVal Connection As TreeItemConnection)

        If _FormInstance Is Nothing Then
            _FormInstance = FilterBasicManager.GetForm(Connection.ConnectionIndex)
            _FormInstance.Show()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            _FormInstance.Activate()
        End If

    End Sub

    Public ReadOnly Property Form() As FilterBasicManager
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the GridView form. Unlike the others, it opens its form modally.
''' </summary>
Public Class FormControllerGridView

    Private _FormInstance As GridView

    Public Sub Show(ByVal Connection As TreeItemConnection)

        ' The reuse branch below is reached only if this controller still holds a form when Show
        ' is called again.
        If _FormInstance Is Nothing Then
            _FormInstance = GridView.GetForm(Connection.ConnectionIndex)
            ' ShowDialog blocks the caller until the form closes, so Show does not return while
            ' the grid is open, unlike the modeless Show of the other controllers.
            _FormInstance.ShowDialog()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            _FormInstance.Activate()
        End If

    End Sub

    Public ReadOnly Property Form() As GridView
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Holds one controller per form kind for a single connection. It creates each controller on first
''' request and provides bulk abort and refresh over all of them.
''' </summary>
Public Class FormControllerHelper

    ''' <summary>
    ''' Stores the index; the private Connection property uses it to look up
    ''' SytarelMain.ConnectionData.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        _ConnectionIndex = ConnectionIndex
    End Sub

    ''' <summary>
    ''' Inside Show the parameter with the same name hides this property, so Show's branches pass
    ''' the caller's connection, not this lookup.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    ''' <summary>
    ''' Index into SytarelMain.ConnectionData, fixed when the helper is constructed.
    ''' </summary>
    Private _ConnectionIndex As Integer

    ''' <summary>
    ''' Each optional argument reaches only the styles that take it. DefaultWorkbookUtilityStyle
    ''' goes only to WorkbookUtilityManager, IsShowDialog only to StatusCodeManager, and Guids only
    ''' to the dispatch, workbook and reminder controllers.
    ''' </summary>
    Public Sub Show(ByVal Style As FormControllerShowStyle, _
                    ByVal Connection As TreeItemConnection, _
                    Optional ByVal IsEditCurrent As Boolean = False, _
                    Optional ByVal DefaultWorkbookUtilityStyle As WorkbookUtilityStyle = WorkbookUtilityStyle.RecalculateVisionFormulasNot, _
                    Optional ByVal IsNew As Boolean = False, _
                    Optional ByVal ObjectStyle As VbmBudgetObjectStyle = VbmBudgetObjectStyle.Invalid, _
                    Optional ByVal ObjectGuid As String = "", _
                    Optional ByVal Guids As List(Of String) = Nothing, _
                    Optional ByVal IsShowDialog As Boolean = False)

        ' There is no Case Else, so a style not listed here does nothing and creates nothing.
        Select Case Style
            Case FormControllerShowStyle.Backup
                ' Each branch creates its controller on first use and keeps it, so repeated
                ' requests for one style go through the same controller and reach the same open
                ' form.
                If _Backup Is Nothing Then
                    _Backup = New FormControllerBackup
                End If
                _Backup.Show(Connection)
            Case FormControllerShowStyle.BudgetGroupManager
                If _BudgetGroupManager Is Nothing Then
                    _BudgetGroupManager = New FormControllerBudgetGroupManager
                End If
                ' The budget group controller is the only one here that receives ObjectStyle.
                _BudgetGroupManager.Show(Connection, IsEditCurrent, IsNew, ObjectStyle, ObjectGuid)
            Case FormControllerShowStyle.BudgetManager
                If _BudgetManager Is Nothing Then
                    _BudgetManager = New FormControllerBudgetManager
                End If
                _BudgetManager.Show(Connection, IsEditCurrent, IsNew)
            Case FormControllerShowStyle.BudgetSecurityManager
                If _BudgetSecurityManager Is Nothing Then
                    _BudgetSecurityManager = New FormControllerManageBudgetSecurity
                End If
                _BudgetSecurityManager.Show(Connection)
            Case FormControllerShowStyle.ContactManager
                If _ContactManager Is Nothing Then
                    _ContactManager = New FormControllerContactManager
                End If
                _ContactManager.Show(Connection)
            Case FormControllerShowStyle.DispatchToFileSystem
                If _DispatchToFileSystem Is Nothing Then
                    _DispatchToFileSystem = New FormControllerDispatchToFileSystem
                End If
                _DispatchToFileSystem.Show(Connection, Guids)
            Case FormControllerShowStyle.DispatchViaEmail
                If _DispatchViaEmail Is Nothing Then
                    _DispatchViaEmail = New FormControllerDispatchViaEmail
                End If
                _DispatchViaEmail.Show(Connection, Guids)
            Case FormControllerShowStyle.FilterBasicManager
                If _FilterBasicManager Is Nothing Then
                    _FilterBasicManager = New FormControllerFilterBasicManager
                End If
                _FilterBasicManager.Show(Connection)
            Case FormControllerShowStyle.GridView
                If _GridView Is Nothing Then
                    _GridView = New FormControllerGridView
                End If
                _GridView.Show(Connection)
            Case FormControllerShowStyle.ProfileManager
                If _ProfileManager Is Nothing Then
                    _ProfileManager = New FormControllerProfileManager
                End If
                _ProfileManager.Show(Connection)
            Case FormControllerShowStyle.ReceiveFromFileSystem
                If _ReceiveFromFileSystem Is Nothing Then
                    _ReceiveFromFileSystem = New FormControllerReceiveFromFileSystem
                End If
                _ReceiveFromFileSystem.Show(Connection)
            Case FormControllerShowStyle.Restore
                If _Restore Is Nothing Then
                    _Restore = New FormControllerRestore
                End If
                _Restore.Show(Connection)
            Case FormControllerShowStyle.TransferManager
                If _TransferManager Is Nothing Then
                    _TransferManager = New FormControllerTransferManager
                End If
                _TransferManager.Show(Connection)
            Case FormControllerShowStyle.UserSecurityManager
                If _UserSecurityManager Is Nothing Then
                    _UserSecurityManager = New FormControllerManageUserSecurity
                End If
                _UserSecurityManager.Show(Connection)
            Case FormControllerShowStyle.ValidationManager
                If _ValidationManager Is Nothing Then
                    _ValidationManager = New FormControllerValidationManager
                End If
                _ValidationManager.Show(Connection)
            Case FormControllerShowStyle.WorkbookManager
                If _WorkbookManager Is Nothing Then
                    _WorkbookManager = New FormControllerWorkbookManager
                End If
                ' The workbook manager gets the edit, new, object GUID and GUID-list arguments but
                ' not ObjectStyle.
                _WorkbookManager.Show(Connection, IsEditCurrent, IsNew, ObjectGuid, Guids)
            Case FormControllerShowStyle.WorkbookUtilityManager
                If _WorkbookUtilityManager Is Nothing Then
                    _WorkbookUtilityManager = New FormControllerWorkbookUtilityManager
                End If
                ' The helper's DefaultWorkbookUtilityStyle, whose default is
                ' RecalculateVisionFormulasNot, reaches only this controller.
                _WorkbookUtilityManager.Show(Connection, DefaultWorkbookUtilityStyle)
            Case FormControllerShowStyle.Reminders
                If _Reminder Is Nothing Then
                    _Reminder = New FormControllerReminders
                End If
                _Reminder.Show(Connection, Guids)
            Case FormControllerShowStyle.WorkbookTemplates
                If _WorkBookTemplates Is Nothing Then
                    _WorkBookTemplates = New FormControllerWorkbookTemplate
                End If
                _WorkBookTemplates.Show(Connection)
            Case FormControllerShowStyle.UserDefinedFieldManager
                If _UserDefinedFieldManager Is Nothing Then
                    _UserDefinedFieldManager = New FormControllerUserDefinedFieldManager
                End If
                ' Edit-current and new are always passed as False here, whatever the caller
                ' supplied.
                _UserDefinedFieldManager.Show(Connection, False, False)
            Case FormControllerShowStyle.StoredFile 'IAB-1169
                If _StoredFileManager Is Nothing Then
                    _StoredFileManager = New FormControllerStoredFileManager
                End If
                _StoredFileManager.Show(Connection, IsEditCurrent, IsNew, ObjectGuid)
            Case FormControllerShowStyle.StatusCodeManager 'IAB-1162
                If _StatusCodeManager Is Nothing Then
                    _StatusCodeManager = New FormControllerStatusCodeManager
                End If
                ' IsShowDialog is forwarded only on this branch.
                _StatusCodeManager.Show(Connection, ObjectGuid, IsShowDialog)
        End Select

    End Sub

    ''' <summary>
    ''' Exception is compared by reference with each controller, not with its form. The one
    ''' controller passed in is left running; passing Nothing or any other object aborts every
    ''' existing controller.
    ''' </summary>
    Public Sub CloseAll(ByVal Exception As Object)

        ' Controllers never created are skipped. A created controller with no open form still gets
        ' Abort, which it ignores on its own.
        If (Not _Backup Is Nothing) AndAlso (Not Exception Is _Backup) Then
            _Backup.Abort()
        End If
        If (Not _BudgetGroupManager Is Nothing) AndAlso (Not Exception Is _BudgetGroupManager) Then
            _BudgetGroupManager.Abort()
        End If
        If (Not _BudgetManager Is Nothing) AndAlso (Not Exception Is _BudgetManager) Then
            _BudgetManager.Abort()
        End If
        If (Not _BudgetSecurityManager Is Nothing) AndAlso (Not Exception Is _BudgetSecurityManager) Then
            _BudgetSecurityManager.Abort()
        End If
        If (Not _ContactManager Is Nothing) AndAlso (Not Exception Is _ContactManager) Then
            _ContactManager.Abort()
        End If
        If (Not _DispatchToFileSystem Is Nothing) AndAlso (Not Exception Is _DispatchToFileSystem) Then
            _DispatchToFileSystem.Abort()
        End If
        If (Not _DispatchViaEmail Is Nothing) AndAlso (Not Exception Is _DispatchViaEmail) Then
            _DispatchViaEmail.Abort()
        End If
        If (Not _FilterBasicManager Is Nothing) AndAlso (Not Exception Is _FilterBasicManager) Then
            _FilterBasicManager.Abort()
        End If
        If (Not _GridView Is Nothing) AndAlso (Not Exception Is _GridView) Then
            _GridView.Abort()
        End If
        If (Not _ProfileManager Is Nothing) AndAlso (Not Exception Is _ProfileManager) Then
            _ProfileManager.Abort()
        End If
        If (Not _ReceiveFromFileSystem Is Nothing) AndAlso (Not Exception Is _ReceiveFromFileSystem) Then
            _ReceiveFromFileSystem.Abort()
        End If
        If (Not _Reminder Is Nothing) AndAlso (Not Exception Is _Reminder) Then
            _Reminder.Abort()
        End If
        If (Not _Restore Is Nothing) AndAlso (Not Exception Is _Restore) Then
            _Restore.Abort()
        End If
        If (Not _StatusCodeManager Is Nothing) AndAlso (Not Exception Is _StatusCodeManager) Then  'IAB-1162
            _StatusCodeManager.Abort()
        End If
        If (Not _StoredFileManager Is Nothing) AndAlso (Not Exception Is _StoredFileManager) Then  'IAB-1169
            _StoredFileManager.Abort()
        End If
        If (Not _TransferManager Is Nothing) AndAlso (Not Exception Is _TransferManager) Then
            _TransferManager.Abort()
        End If
        If (Not _UserDefinedFieldManager Is Nothing) AndAlso (Not Exception Is _UserDefinedFieldManager) Then
            _UserDefinedFieldManager.Abort()
        End If
        If (Not _UserSecurityManager Is Nothing) AndAlso (Not Exception Is _UserSecurityManager) Then
            _UserSecurityManager.Abort()
        End If
        If (Not _ValidationManager Is Nothing) AndAlso (Not Exception Is _ValidationManager) Then
            _ValidationManager.Abort()
        End If
        If (Not _WorkbookManager Is Nothing) AndAlso (Not Exception Is _WorkbookManager) Then
            _WorkbookManager.Abort()
        End If
        If (Not _WorkbookUtilityManager Is Nothing) AndAlso (Not Exception Is _WorkbookUtilityManager) Then
            _WorkbookUtilityManager.Abort()
        End If
        If (Not _WorkBookTemplates Is Nothing) AndAlso (Not Exception Is _WorkBookTemplates) Then
            _WorkBookTemplates.Abort()
        End If

    End Sub

    ''' <summary>
    ''' Only six of the controllers are refreshed here: budget group, budget, contact, profile,
    ''' workbook and grid view. The others are left alone.
    ''' </summary>
    Public Sub RefreshData()

        ' Both checks are needed: a controller outlives its form, and after FormClosed its Form
        ' property returns Nothing.
        If (Not _BudgetGroupManager Is Nothing) AndAlso (Not _BudgetGroupManager.Form Is Nothing) Then
            _BudgetGroupManager.Form.RefreshData()
        End If

        If (Not _BudgetManager Is Nothing) AndAlso (Not _BudgetManager.Form Is Nothing) Then
            _BudgetManager.Form.RefreshData()
        End If

        If (Not _ContactManager Is Nothing) AndAlso (Not _ContactManager.Form Is Nothing) Then
            _ContactManager.Form.RefreshData()
        End If

        If (Not _ProfileManager Is Nothing) AndAlso (Not _ProfileManager.Form Is Nothing) Then
            _ProfileManager.Form.RefreshData()
        End If

        If (Not _WorkbookManager Is Nothing) AndAlso (Not _WorkbookManager.Form Is Nothing) Then
            _WorkbookManager.Form.RefreshData()
        End If

        If (Not _GridView Is Nothing) AndAlso (Not _GridView.Form Is Nothing) Then
            _GridView.Form.RefreshData()
        End If

    End Sub

#Region "Properties"

    ''' <summary>
    ''' Backing field shared with Show, CloseAll and RefreshData. Assigning through the setter
    ''' replaces the controller those methods use.
    ''' </summary>
    Private _FilterBasicManager As FormControllerFilterBasicManager
    ''' <summary>
    ''' Setting any of these properties to Nothing makes the next Show create a new controller. The
    ''' form held by the discarded one is then out of reach of CloseAll and RefreshData.
    ''' </summary>
    Public Property FilterBasicManager() As FormControllerFilterBasicManager
        Get
            Return _FilterBasicManager
        End Get
        Set(ByVal Value As FormControllerFilterBasicManager)
            _FilterBasicManager = Value
        End Set
    End Property

    Private _Backup As FormControllerBackup
    Public Property Backup() As FormControllerBackup
        Get
            Return _Backup
        End Get
        Set(ByVal Value As FormControllerBackup)
            _Backup = Value
        End Set
    End Property

    Private _BudgetGroupManager As FormControllerBudgetGroupManager
    Public Property BudgetGroupManager() As FormControllerBudgetGroupManager
        Get
            Return _BudgetGroupManager
        End Get
        Set(ByVal Value As FormControllerBudgetGroupManager)
            _BudgetGroupManager = Value
        End Set
    End Property

    Private _BudgetManager As FormControllerBudgetManager
    Public Property BudgetManager() As FormControllerBudgetManager
        Get
            Return _BudgetManager
        End Get
        Set(ByVal Value As FormControllerBudgetManager)
            _BudgetManager = Value
        End Set
    End Property

    Private _ContactManager As FormControllerContactManager
    Public Property ContactManager() As FormControllerContactManager
        Get
            Return _ContactManager
        End Get
        Set(ByVal Value As FormControllerContactManager)
            _ContactManager = Value
        End Set
    End Property

    Private _DispatchToFileSystem As FormControllerDispatchToFileSystem
    Public Property DispatchToFileSystem() As FormControllerDispatchToFileSystem
        Get
            Return _DispatchToFileSystem
        End Get
        Set(ByVal Value As FormControllerDispatchToFileSystem)
            _DispatchToFileSystem = Value
        End Set
    End Property

    Private _DispatchViaEmail As FormControllerDispatchViaEmail
    Public Property DispatchViaEmail() As FormControllerDispatchViaEmail
        Get
            Return _DispatchViaEmail
        End Get
        Set(ByVal Value As FormControllerDispatchViaEmail)
            _DispatchViaEmail = Value
        End Set
    End Property

    Private _BudgetSecurityManager As FormControllerManageBudgetSecurity
    Public Property BudgetSecurityManager() As FormControllerManageBudgetSecurity
        Get
            Return _BudgetSecurityManager
        End Get
        Set(ByVal Value As FormControllerManageBudgetSecurity)
            _BudgetSecurityManager = Value
        End Set
    End Property

    Private _UserSecurityManager As FormControllerManageUserSecurity
    Public Property UserSecurityManager() As FormControllerManageUserSecurity
        Get
            Return _UserSecurityManager
        End Get
        Set(ByVal Value As FormControllerManageUserSecurity)
            _UserSecurityManager = Value
        End Set
    End Property

    Private _ProfileManager As FormControllerProfileManager
    Public Property ProfileManager() As FormControllerProfileManager
        Get
            Return _ProfileManager
        End Get
        Set(ByVal Value As FormControllerProfileManager)
            _ProfileManager = Value
        End Set
    End Property

    Private _ReceiveFromFileSystem As FormControllerReceiveFromFileSystem
    Public Property ReceiveFromFileSystem() As FormControllerReceiveFromFileSystem
        Get
            Return _ReceiveFromFileSystem
        End Get
        Set(ByVal Value As FormControllerReceiveFromFileSystem)
            _ReceiveFromFileSystem = Value
        End Set
    End Property

    Private _Restore As FormControllerRestore
    Public Property Restore() As FormControllerRestore
        Get
            Return _Restore
        End Get
        Set(ByVal Value As FormControllerRestore)
            _Restore = Value
        End Set
    End Property

    Private _TransferManager As FormControllerTransferManager
    Public Property TransferManager() As FormControllerTransferManager
        Get
            Return _TransferManager
        End Get
        Set(ByVal Value As FormControllerTransferManager)
            _TransferManager = Value
        End Set
    End Property

    Private _ValidationManager As FormControllerValidationManager
    Public Property ValidationManager() As FormControllerValidationManager
        Get
            Return _ValidationManager
        End Get
        Set(ByVal Value As FormControllerValidationManager)
            _ValidationManager = Value
        End Set
    End Property

    Private _WorkbookManager As FormControllerWorkbookManager
    Public Property WorkbookManager() As FormControllerWorkbookManager
        Get
            Return _WorkbookManager
        End Get
        Set(ByVal Value As FormControllerWorkbookManager)
            _WorkbookManager = Value
        End Set
    End Property

    Private _WorkbookUtilityManager As FormControllerWorkbookUtilityManager
    Public Property WorkbookUtilityManager() As FormControllerWorkbookUtilityManager
        Get
            Return _WorkbookUtilityManager
        End Get
        Set(ByVal Value As FormControllerWorkbookUtilityManager)
            _WorkbookUtilityManager = Value
        End Set
    End Property

    Private _Reminder As FormControllerReminders
    Public Property Reminders() As FormControllerReminders
        Get
            Return _Reminder
        End Get
        Set(ByVal Value As FormControllerReminders)
            _Reminder = Value
        End Set
    End Property

    Private _WorkBookTemplates As FormControllerWorkbookTemplate
    Public Property WorkbookTemplateManager() As FormControllerWorkbookTemplate
        Get
            Return _WorkBookTemplates
        End Get
        Set(ByVal Value As FormControllerWorkbookTemplate)
            _WorkBookTemplates = Value
        End Set
    End Property

    Private _UserDefinedFieldManager As FormControllerUserDefinedFieldManager
    Public Property UserDefinedFieldManager() As FormControllerUserDefinedFieldManager
        Get
            Return _UserDefinedFieldManager
        End Get
        Set(ByVal Value As FormControllerUserDefinedFieldManager)
            _UserDefinedFieldManager = Value
        End Set
    End Property

    Private _StoredFileManager As FormControllerStoredFileManager
    Public Property StoredFileManager() As FormControllerStoredFileManager
        Get
            Return _StoredFileManager
        End Get
        Set(ByVal Value As FormControllerStoredFileManager)
            _StoredFileManager = Value
        End Set
    End Property

    Private _StatusCodeManager As FormControllerStatusCodeManager 'IAB-1162
    Public Property StatusCodeManager() As FormControllerStatusCodeManager 'IAB-1162
        Get
            Return _StatusCodeManager
        End Get
        Set(ByVal Value As FormControllerStatusCodeManager)
            _StatusCodeManager = Value
        End Set
    End Property

    ''' <summary>
    ''' Grid view controller; RefreshData and CloseAll both reach it through this field.
    ''' </summary>
    Private _GridView As FormControllerGridView
    Public Property GridView() As FormControllerGridView
        Get
            Return _GridView
        End Get
        Set(ByVal Value As FormControllerGridView)
            _GridView = Value
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Single-instance controller for the ManageBudgetSecurity form; the helper files it under the
''' BudgetSecurityManager style.
''' </summary>
Public Class FormControllerManageBudgetSecurity

    Private _FormInstance As ManageBudgetSecurity

    Public Sub Show(ByVal Connection As TreeItemConnection)

        If _FormInstance Is Nothing Then
            _FormInstance = ManageBudgetSecurity.GetForm(Connection.ConnectionIndex)
            _FormInstance.Show()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            _FormInstance.Activate()
        End If

    End Sub

    Public ReadOnly Property Form() As ManageBudgetSecurity
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the ManageUserSecurity form; the helper files it under the
''' UserSecurityManager style.
''' </summary>
Public Class FormControllerManageUserSecurity

    Private _FormInstance As ManageUserSecurity

    Public Sub Show(ByVal Connection As TreeItemConnection)

        If _FormInstance Is Nothing Then
            _FormInstance = ManageUserSecurity.GetForm(Connection.ConnectionIndex)
            _FormInstance.Show()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            _FormInstance.Activate()
        End If

    End Sub

    Public ReadOnly Property Form() As ManageUserSecurity
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class

''' <summary>
''' Single-instance controller for the ProfileManager form. The helper's RefreshData reaches its
''' form through the Form property.
''' </summary>
Public Class FormControllerProfileManager

    Private _FormInstance As ProfileManager

    Public Sub Show(ByVal Connection As TreeItemConnection)

        If _FormInstance Is Nothing Then
            _FormInstance = ProfileManager.GetForm(Connection.ConnectionIndex)
            _FormInstance.Show()
        Else
            If _FormInstance.WindowState = FormWindowState.Minimized Then
                Dim Placement As New WINDOWPLACEMENT
                GetWindowPlacement(_FormInstance.Handle, Placement)
                _FormInstance.WindowState = FormWindowState.Normal
                _FormInstance.Location = New Point(Placement.rcNormalPosition.Left, Placement.rcNormalPosition.Top)
                _FormInstance.Size = New Size(Placement.rcNormalPosition.Width, Placement.rcNormalPosition.Height)
            End If
            _FormInstance.Activate()
        End If

    End Sub

    Public ReadOnly Property Form() As ProfileManager
        Get
            Return _FormInstance
        End Get
    End Property

    Public Sub FormClosed()
        _FormInstance = Nothing
    End Sub

    Public Sub Abort()
        If _FormInstance Is Nothing Then
            Exit Sub
        End If
        _FormInstance.Abort()
    End Sub

End Class
