''' <summary>
''' Lets a user view and change per-user security on the budget objects of one connection: a tree of
''' the connection's budget items, a list of the users attached to the selected item, and a panel of
''' permission check boxes. SynchroniseUserList fills the list from the budget-user table and marks
''' each row's permission conflicts with state images. Selecting users folds their permission bits
''' into the panel, and Apply writes the panel's masks for each selected user to the selected object
''' and, if chosen, to its children and siblings, after dependency prompts. Users are added through
''' a lookup as unsaved rows and removed inside a database transaction. Splitter positions and
''' column widths are saved per connection, and _IsIgnoreEvents stops the list and check box
''' handlers from reacting while the code itself is setting controls.
''' </summary>
Public Class ManageBudgetSecurity
    ''' <summary>
    ''' Budget item that Synchronise uses as the tree's root node and whose Text goes into the
    ''' window caption.
    ''' </summary>
    Private _ConnectionClone As TreeItemConnection
    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' Only the index is kept; the Connection property looks the connection up in
        ' SytarelMain.ConnectionData again on every access.
        _ConnectionIndex = ConnectionIndex
    End Sub

    Private _ConnectionIndex As Integer
    Private _WindowMetrics As Agora.Needle.WindowMetricDetail
    Private myRootNode As Console.TreeNodeExtender
    Private _RightClickedNode As Needle.NeedleTreeNode
    ''' <summary>
    ''' Replaced by each GetForm call and cleared when the form closes.
    ''' </summary>
    Private Shared _Instance As ManageBudgetSecurity
    Private _IsAborting As Boolean
    ''' <summary>
    ''' While True, the list selection and check box handlers return at once; it is set during Load
    ''' and while one check box handler sets the others.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean
    Private ToolTip As System.Windows.Forms.ToolTip

    'VBC-51
    Private _SelectedBudgetObject As SytarelBudgetObject
    ''' <summary>
    ''' Guids passed to IsUserPermissionsConflict for the hierarchy conflict flag, and the set of
    ''' objects a deleted user is removed from.
    ''' </summary>
    Private _SelectedGuidHeirarchy As List(Of String)
    ''' <summary>
    ''' Guids passed to IsUserPermissionsConflict for the sibling conflict flag.
    ''' </summary>
    Private _SelectedGuidSiblings As List(Of String)

    Private _ParentUserList As ArrayList
    ''' <summary>
    ''' Users loaded once by InitialiseUserList; used to look up descriptions and profiles for
    ''' listed users and as the pool offered by the add lookup.
    ''' </summary>
    Private _UserList As List(Of Engine.csDtoUserItem)
    ''' <summary>
    ''' Set by SynchroniseUserList: False when the selected tree node is drawn gray, and it controls
    ''' whether the add button is enabled.
    ''' </summary>
    Private _SelectedItemValidForUsers As Boolean

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return (SytarelMain.ConnectionData(_ConnectionIndex))
        End Get
    End Property
    ''' <summary>
    ''' Builds a new form on every call and overwrites the shared instance, so the field always
    ''' refers to the most recently created dialog.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As ManageBudgetSecurity
        _Instance = New ManageBudgetSecurity(ConnectionIndex)
        Return (_Instance)
    End Function
    ''' <summary>
    ''' The flag is set before closing, so the close sequence runs with it already True.
    ''' </summary>
    Public Sub Abort()
        _IsAborting = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Sizes are saved before the budget security controller is told of the close, then the shared
    ''' reference is cleared so a later GetForm starts a fresh dialog.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Finish()
        Me.Connection.FormControllers.BudgetSecurityManager.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub

#Region " Startup, Shutdown "
    ''' <summary>
    ''' Saves splitter and column sizes plus the window metrics, mirroring what InitialiseForm
    ''' restores.
    ''' </summary>
    Private Sub Finish()
        Me.PersistDefaultValues()
        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub HelpClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        SytarelMain.oAgora.HelpDisplay("SYTAREL:SecurityManager")
    End Sub

    Private Sub ManageBudgetSecurity_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Events are muted while controls are filled so selection and check box handlers do
            ' not run against a half-built form; the Finally restores them even if initialisation
            ' throws.
            _IsIgnoreEvents = True

            Me.InitialiseForm()

            Me.Synchronise()
            ' The settings panel stays disabled until SynchroniseUserPermissions sees at least one
            ' selected user.
            Me.pnlSettings.Enabled = False

        Finally
            _IsIgnoreEvents = False
        End Try
    End Sub
    Private Sub InitialiseForm()
        SytarelMain.oAgora.FormTranslate(Me)

        ' The user list is read before RestoreDefaultValues sets column widths and before any
        ' lookup needs _UserList.
        Me.InitialiseUserList()
        Me.InitialiseAssistButtons()
        Me.RestoreDefaultValues()
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
    End Sub
    ''' <summary>
    ''' Both buttons share one ImageList: the plus icon is added first and takes index 0, the delete
    ''' icon is added second and takes index 1, each picked by Count - 1 just after it is added.
    ''' </summary>
    Private Sub InitialiseAssistButtons()
        Dim lstImages As New ImageList

        Me.cmdAssistUsersPlus.Text = ""
        lstImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Plus"))
        Me.cmdAssistUsersPlus.ImageList = lstImages
        Me.cmdAssistUsersPlus.ImageIndex = lstImages.Images.Count - 1
        ToolTip.SetToolTip(Me.cmdAssistUsersPlus, SytarelMain.oAgora.Translate("@USER_ADDWORK"))

        Me.cmdAssistUsersDelete.Text = ""
        lstImages.Images.Add(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Delete"))
        Me.cmdAssistUsersDelete.ImageList = lstImages
        Me.cmdAssistUsersDelete.ImageIndex = lstImages.Images.Count - 1
        ToolTip.SetToolTip(Me.cmdAssistUsersDelete, SytarelMain.oAgora.Translate("@USER_DELSEL"))

    End Sub
#End Region

    ''' <summary>
    ''' Rebuilds the tree from _ConnectionClone, grays the items that cannot hold users, then tries
    ''' to select the same item the console has selected, falling back to the root.
    ''' </summary>
    Private Sub Synchronise()
        Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage Budget Security", Agora.Needle.IconManager.IconStyle.Small)
        Me.Text = SytarelMain.oAgora.Translate("@SEC_MANAGE") & " [" & _ConnectionClone.Text & "]"
        SytarelMain.oConsole.StatusForm.Message = SytarelMain.oAgora.Translate("@DISPLAY_UPDATE")

        ' Nodes are added between BeginUpdate and EndUpdate so the tree redraws once; graying runs
        ' afterwards over the fully expanded tree.
        Me.tvBudgetItems.Initialise()
        Me.tvBudgetItems.Nodes.Clear()
        Me.tvBudgetItems.BeginUpdate()
        Me.myRootNode = New Console.TreeNodeExtender(_ConnectionClone)
        Me.tvBudgetItems.Nodes.Add(myRootNode)
        Me.myRootNode.ExpandAll()
        Me.tvBudgetItems.EndUpdate()
        Me.SynchroniseTreeForDisplay(Me.myRootNode)

        'Select.Current Node (or close to it)
        Dim selNode As Console.TreeNodeExtender
        ' The console's selected node lives in another tree, so it is matched here by its path
        ' text rather than by reference.
        selNode = SytarelMain.oConsole.GetSelectedNode
        If selNode Is Nothing Then
            Me.tvBudgetItems.SelectedNode = myRootNode
        Else
            ' Default target is just the last path segment, used when no segment matches the
            ' root's text or the path walk throws.
            Dim Target As String = selNode.FullPath.Substring(selNode.FullPath.LastIndexOf("\"c) + 1)
            Try
                Dim TargetArray() As String = selNode.FullPath.Split("\"c)
                Dim i As Integer
                Dim CheckPath As String = ""
                ' Walks the console path until a segment equals the root's text and keeps
                ' everything after it. Example: path "Root\Conn\Budget1\Group2" with root text
                ' "Conn" gives CheckPath "Root\Conn\" (10 characters) and Target "Budget1\Group2".
                For i = 0 To TargetArray.Length - 1
                    CheckPath &= TargetArray(i) & "\"
                    If TargetArray(i) = myRootNode.Text Then
                        Target = selNode.FullPath.Substring(CheckPath.Length)
                        Exit For
                    End If
                Next
            Catch ex As Exception
                Target = selNode.FullPath.Substring(selNode.FullPath.LastIndexOf("\"c) + 1)
            End Try
            ' The root is chosen directly when the target equals the root's own full path.
            If myRootNode.FullPath = Target Then
                Me.tvBudgetItems.SelectedNode = myRootNode
            Else
                Try
                    Dim tmpCon As Needle.NeedleTreeNode
                    ' Finds the node by relative path, then takes the child of its parent at the
                    ' console node's index, so selection follows position among siblings; any
                    ' failure lands in the Catch and selects the root.
                    tmpCon = CType(SytarelMain.oNeedle.FormsControlFunctions.FindNode(myRootNode, Target).Parent.Nodes(selNode.Index), Needle.NeedleTreeNode)
                    If Not tmpCon Is Nothing Then
                        Me.tvBudgetItems.SelectedNode = tmpCon
                    End If
                Catch
                    Me.tvBudgetItems.SelectedNode = myRootNode
                End Try
            End If

        End If

        ' Closes the status message that was opened at the start of this method.
        SytarelMain.oConsole.StatusForm.Close()
    End Sub

    ''' <summary>
    ''' Recursive walk from the given node down through every child, coloring each item that cannot
    ''' hold users.
    ''' </summary>
    Private Sub SynchroniseTreeForDisplay(ByVal n As Needle.NeedleTreeNode)
        Dim x As New SytarelBudgetObject(CType(n, Console.TreeNodeExtender).ConsoleTreeItemGet)
        ' Stored files and the root are drawn gray; SynchroniseUserList treats a gray node as one
        ' that cannot take users.
        If x.Style = VbmBudgetObjectStyle.StoredFile Or n.Parent Is Nothing Then
            n.ForeColor = System.Drawing.Color.Gray
            If Not n.Parent Is Nothing Then
                ' Only gray non-root nodes are collapsed, so the root stays expanded.
                n.Collapse(False)
            End If
        End If
        If n.Nodes.Count <> 0 Then
            For w As Integer = 0 To n.Nodes.Count - 1
                SynchroniseTreeForDisplay(CType(n.Nodes(w), Needle.NeedleTreeNode))
            Next
        End If
    End Sub

    ''' <summary>
    ''' The Static flag persists across calls, so an expansion raised while this handler is still
    ''' running returns immediately instead of being handled again.
    ''' </summary>
    Private Sub tvBudgetItems_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvBudgetItems.BeforeExpand
        Static InProgress As Boolean
        If InProgress Then Return
        InProgress = True

        Dim Synchronised As Boolean
        Dim ThisNode As Needle.NeedleTreeNode = CType(e.Node, Needle.NeedleTreeNode)
        ' The tree item decides whether expansion is allowed; when it reports it synchronised, the
        ' node rebuilds its children before the tree shows them.
        If CType(ThisNode, Console.TreeNodeExtender).ConsoleTreeItemGet.Expand(Synchronised, Nothing) Then
            e.Cancel = False
            If Synchronised Then
                CType(ThisNode, Console.TreeNodeExtender).Synchronise()
            End If
        Else
            e.Cancel = True
        End If

        InProgress = False
    End Sub
    ''' <summary>
    ''' Reads six line-feed-separated integers per connection: the two splitter positions, then the
    ''' widths of user columns 0 to 3.
    ''' </summary>
    Private Sub RestoreDefaultValues()
        Dim DataString As String
        Dim DataArray As String()

        DataString = SytarelMain.oAgora.Client.GetValue("SYTAREL", "wmManageBudgetSecDefaults" & Me.Connection.AlchemyConnectionIndex.ToString)
        ' An empty value means nothing was saved yet, so designer sizes stay.
        If DataString <> "" Then
            Try
                ' Any parse or index error is swallowed by the empty Catch; values applied before
                ' the failing one remain in effect.
                DataArray = DataString.Split(ChrW(10))
                Me.splVerticalLeft.SplitPosition = CInt(DataArray(0))
                Me.splVerticalRight.SplitPosition = CInt(DataArray(1))

                Me.lvUsers.Columns.Item(0).Width = CInt(DataArray(2))
                Me.lvUsers.Columns.Item(1).Width = CInt(DataArray(3))
                Me.lvUsers.Columns.Item(2).Width = CInt(DataArray(4))
                Me.lvUsers.Columns.Item(3).Width = CInt(DataArray(5))
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Writes the same six values RestoreDefaultValues reads, in the same order, under the same
    ''' per-connection key.
    ''' </summary>
    Private Sub PersistDefaultValues()
        Dim DataString As New System.Text.StringBuilder

        DataString.Append(Me.splVerticalLeft.SplitPosition.ToString)
        DataString.Append(ChrW(10))

        DataString.Append(Me.splVerticalRight.SplitPosition.ToString)
        DataString.Append(ChrW(10))

        DataString.Append(Me.lvUsers.Columns.Item(0).Width.ToString)
        DataString.Append(ChrW(10))
        DataString.Append(Me.lvUsers.Columns.Item(1).Width.ToString)
        DataString.Append(ChrW(10))
        DataString.Append(Me.lvUsers.Columns.Item(2).Width.ToString)
        DataString.Append(ChrW(10))
        DataString.Append(Me.lvUsers.Columns.Item(3).Width.ToString)
        ' The trailing line feed produces a seventh, empty element on Split, which the reader
        ' never indexes.
        DataString.Append(ChrW(10))

        Try
            SytarelMain.oAgora.Client.SetValue("SYTAREL", "wmManageBudgetSecDefaults" & Me.Connection.AlchemyConnectionIndex.ToString, DataString.ToString)
        Catch ex As Exception
            SytarelMain.oNeedle.Debug.Diagnostic(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Enforces dependencies between permission bits in MaskNormal, updating MaskNormal and
    ''' MaskGrey by reference. Returns True only when the user answers Cancel to a prompt, which the
    ''' caller treats as abort; every other path, including an exception, returns False.
    ''' </summary>
    Private Function ValidateUserPermissions(ByVal VbmUser As VbmUser, ByVal UserDetail As UserDetail, ByRef MaskNormal As Integer, ByRef MaskGrey As Integer) As Boolean
        Try
            ' Each flag tests one bit of the incoming mask; all flags are computed once here, so
            ' adjustments made by earlier prompts do not change later tests.
            Dim UserPerm_ChangeVersion As Boolean = Not (MaskNormal And 1) = 0
            Dim UserPerm_BudgetModify As Boolean = Not (MaskNormal And 8) = 0
            Dim UserPerm_FileModify As Boolean = Not (MaskNormal And 8192) = 0
            Dim UserPerm_StatusChange As Boolean = Not (MaskNormal And 128) = 0
            Dim UserPerm_WorkbookTransfer As Boolean = Not (MaskNormal And 1024) = 0
            Dim UserPerm_WorkbookDispatch As Boolean = Not (MaskNormal And 4096) = 0
            Dim UserPerm_WorkbookReceive As Boolean = Not (MaskNormal And 2048) = 0
            Dim UserPerm_ModifyPeriod As Boolean = Not (MaskNormal And 2097152) = 0
            Dim UserPerm_ReceivePeriod As Boolean = Not (MaskNormal And 4194304) = 0
            Dim UserPerm_ProcessPeriod As Boolean = Not (MaskNormal And 8388608) = 0
            Dim Message As String

            Message = "Security Update " & SytarelMain.oNeedle.String.TagText(VbmUser.UserName & SytarelMain.oNeedle.String.TagText(VbmUser.SiteId, "(", ")"), "[", "]")

            ' Budget modify requires change version. Example: MaskNormal = 8. Answering No clears
            ' bit 8, giving 0, and marks 8 in MaskGrey; answering Yes adds bit 1, giving 9, and
            ' marks 1 in MaskGrey.
            If UserPerm_BudgetModify And (Not UserPerm_ChangeVersion) Then
                Select Case SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SEC_PERM_DEPND", "@CHANGE_VERSION", "@BGT_MOD"), Message, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case DialogResult.Cancel
                        Return True
                    Case DialogResult.No
                        ' Subtraction clears the bit only because the If has just established that
                        ' bit 8 is set.
                        MaskNormal -= 8
                        MaskGrey = MaskGrey Or 8
                    Case DialogResult.Yes
                        MaskNormal = MaskNormal Or 1
                        MaskGrey = MaskGrey Or 1
                End Select
            End If

            ' Same Yes/No/Cancel pattern: file modify needs status change, bit 128.
            If UserPerm_FileModify And (Not UserPerm_StatusChange) Then
                Select Case SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SEC_PERM_DEPND", "@WB_STATUSCHG", "@BGT_FILEMOD"), Message, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    Case DialogResult.Cancel
                        Return True
                    Case DialogResult.No
                        MaskNormal -= 8192
                        MaskGrey = MaskGrey Or 8192
                    Case DialogResult.Yes
                        MaskNormal = MaskNormal Or 128
                        MaskGrey = MaskGrey Or 128
                End Select
            End If

            ' No choice is offered here: transfer is cleared whenever process period is absent,
            ' with an information message only.
            If UserPerm_WorkbookTransfer And (Not UserPerm_ProcessPeriod) Then
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SEC_PERM_CLEAR", "@WB_TRANSFER", "@TRANSFER_MAN2"), Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                MaskNormal = MaskNormal - 1024
                MaskGrey = MaskGrey Or 1024
            End If

            If UserPerm_WorkbookDispatch And (Not UserPerm_ModifyPeriod) Then
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SEC_PERM_CLEAR", "@WB_DISPATCH", "@DISPATCH_MAN"), Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                MaskNormal = MaskNormal - 4096
                MaskGrey = MaskGrey Or 4096
            End If

            If UserPerm_WorkbookReceive And (Not UserPerm_ReceivePeriod) Then
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SEC_PERM_CLEAR", "@WB_RECEIVE", "@RECEIVE_MAN"), Message, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                MaskNormal = MaskNormal - 2048
                MaskGrey = MaskGrey Or 2048
            End If

        Catch Ex As Exception
            ' An exception is reported but the method still returns False, so the caller continues
            ' with whatever masks were reached.
            SytarelMain.SafeMessage(Ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        Return (False)
    End Function
    ''' <summary>
    ''' Adds the selected users to the selected object (optionally its hierarchy), then writes the
    ''' panel's permissions to the selected object plus optional children and siblings, and finally
    ''' rebuilds the list while keeping unsaved rows and the selection.
    ''' </summary>
    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Dim ListItemIndex As Integer
        Dim lstItem As ListViewItem
        Dim MaskNormal As Integer
        Dim MaskGrey As Integer
        Dim objHeirarchy As List(Of SytarelBudgetObject)
        Dim objSiblings As List(Of SytarelBudgetObject)
        Dim ToBeAddedToListView As ArrayList
        Dim ToBeRemovedFromListView As ArrayList
        Dim uiRecordData As UserDetail
        Dim VbmUser As VbmUser
        Dim HasConflictPermissionsHeirarchy As Boolean
        Dim ConflictCount As Integer
        Dim MessageBuffer As System.Text.StringBuilder
        Dim ConflictDetectionIndex As Integer
        Dim SecurityProblemReportForm As Needle.TextViewer
        Dim TextViewerMetrics As Agora.Needle.WindowMetricDetail
        Dim ListItemIndexForm As Integer
        Dim InitialisationList As List(Of SytarelBudgetObject)
        Dim i As Integer
        Dim k As Integer
        Dim j As Integer

        ' Nothing to apply without at least one selected user.
        If Me.lvUsers.SelectedItems.Count = 0 Then
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@ONE_MUST_GEN", "@USER"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        uiRecordData = Nothing
        lstItem = Nothing
        VbmUser = Nothing

        'VBC-51
        InitialisationList = New List(Of SytarelBudgetObject)

        ' When users are not being added down the hierarchy, applying to a selection that includes
        ' lookup-added rows (state image 1) needs confirmation first.
        If Not Me.chkAddUsers.Checked Then
            For ListItemIndex = 0 To Me.lvUsers.SelectedItems.Count - 1
                If Me.lvUsers.SelectedItems(ListItemIndex).StateImageIndex = 1 Then
                    HasConflictPermissionsHeirarchy = True
                    Exit For
                End If
            Next
            If HasConflictPermissionsHeirarchy Then
                If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@USER_NEWNODESC"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
            End If
        End If

        '12.0l - Check for conflict while permission transfer... 
        If chkCopyToChildren.Checked Or chkCopyToSiblings.Checked Then
            'User side report and confirm the steps 
            MessageBuffer = New System.Text.StringBuilder
            ' Builds a fixed-width report of users whose stored conflict flags matter for the
            ' chosen copy direction.
            MessageBuffer.Append(SytarelMain.oAgora.Translate("@USER_PERMCONFL"))
            MessageBuffer.Append(ControlChars.CrLf)
            MessageBuffer.Append(ControlChars.CrLf)
            MessageBuffer.Append(SytarelMain.oAgora.Translate("@USER_NAME"))
            MessageBuffer.Append(ControlChars.CrLf)
            MessageBuffer.Append(New String("_"c, 31))
            MessageBuffer.Append(ControlChars.CrLf)
            MessageBuffer.Append(ControlChars.CrLf)

            For ConflictDetectionIndex = 0 To (lvUsers.SelectedItems.Count - 1)
                HasConflictPermissionsHeirarchy = False
                lstItem = lvUsers.SelectedItems(ConflictDetectionIndex)
                uiRecordData = CType(lstItem.Tag, UserDetail)
                ' The hierarchy flag counts only when copying to children and the sibling flag
                ' only when copying to siblings; the ElseIf counts each user at most once.
                If uiRecordData.HasConflictingPermissionsHeirarchy And chkCopyToChildren.Checked Then
                    HasConflictPermissionsHeirarchy = True
                ElseIf uiRecordData.HasConflictingPermissionsSiblings And chkCopyToSiblings.Checked Then
                    HasConflictPermissionsHeirarchy = True
                End If
                If HasConflictPermissionsHeirarchy Then
                    ConflictCount += 1
                    MessageBuffer.Append(lstItem.Text & ControlChars.CrLf)
                End If
            Next

            ' The report and the continue prompt appear only when at least one conflict was found.
            If ConflictCount <> 0 Then
                'Pop the list in the textviewer and Set Focus Into It
                TextViewerMetrics = New Needle.WindowMetricDetail("SYTAREL", "wmManageUserReportCPerms" & Me.Connection.AlchemyConnectionIndex.ToString)
                SecurityProblemReportForm = New Needle.TextViewer(TextViewerMetrics, False)
                AddHandler SecurityProblemReportForm.cmdHelp.Click, AddressOf HelpClick
                SecurityProblemReportForm.txtMessage.Text = MessageBuffer.ToString
                SecurityProblemReportForm.txtMessage.Select(0, 0)
                SecurityProblemReportForm.txtMessage.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
                SecurityProblemReportForm.Text = SytarelMain.oAgora.Translate("@REPORT_CONFLIC")
                SecurityProblemReportForm.chkWrapText.Checked = True
                SecurityProblemReportForm.FormIcon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Users", Agora.Needle.IconManager.IconStyle.Small)
                ' Shown modally, so the help handler can be detached and the viewer and its font
                ' disposed straight after it closes.
                SecurityProblemReportForm.ShowDialog()
                RemoveHandler SecurityProblemReportForm.cmdHelp.Click, AddressOf HelpClick
                Dim ReportFont As System.Drawing.Font = SecurityProblemReportForm.txtMessage.Font
                SecurityProblemReportForm.Dispose()
                ReportFont.Dispose()
                If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@CONTINUE_RUSUR"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
            End If
        End If

        ' InitialisationList decides which objects each selected user is first registered on: the
        ' whole hierarchy when adding users, otherwise only the selected object.
        If Me.chkAddUsers.Checked Then
            'Get Heirarchy and set up to add users to children of selected node
            If Not Me.Connection.BudgetObjectHeirarchyGet(_SelectedBudgetObject.Guid, InitialisationList) Then
                SytarelMain.oAgora.Debug.Warning("Can't find object heirarchy", _SelectedBudgetObject.Guid)
                Exit Sub
            End If
        Else
            'Add users to only the selected node
            InitialisationList.Clear()
            InitialisationList.Add(_SelectedBudgetObject)
        End If

        For ListItemIndex = 0 To Me.lvUsers.SelectedItems.Count - 1
            lstItem = Me.lvUsers.SelectedItems(ListItemIndex)
            ' Registers every selected user on each object in InitialisationList with zero
            ' permissions and masks, before the real masks are written in the loop below.
            Me.Connection.Database.TableHandlers.BudgetUser.SafeUpdate(lstItem.Text, lstItem.SubItems(3).Text, 0, InitialisationList, True, 0, 0)
        Next

        objHeirarchy = New List(Of SytarelBudgetObject)
        ' objHeirarchy becomes the target set for the permission write: the hierarchy when copying
        ' to children, otherwise just the selected object.
        If Me.chkCopyToChildren.Checked Then
            'VBC-51
            If Not Me.Connection.BudgetObjectHeirarchyGet(_SelectedBudgetObject.Guid, objHeirarchy) Then
                SytarelMain.oAgora.Debug.Warning("Can't find object heirarchy", _SelectedBudgetObject.Guid)
                Exit Sub
            End If
        Else
            'VBC-51
            objHeirarchy.Add(_SelectedBudgetObject)
        End If
        If Me.chkCopyToSiblings.Checked Then
            'VBC-51
            objSiblings = Nothing
            ' The siblings list is fetched; its first entry is removed before the rest are
            ' appended to the target set.
            If Not Me.Connection.BudgetObjectSiblingsGet(_SelectedBudgetObject.Guid, objSiblings) Then
                SytarelMain.oAgora.Debug.Warning("Can't find object heirarchy", _SelectedBudgetObject.Guid)
                Exit Sub
            End If
            'VBC-51
            objSiblings.RemoveAt(0)
            'VBC-51
            objHeirarchy.AddRange(objSiblings)
        End If

        '11.9t - Check for errors right up front
        Dim ValueOn As Integer
        Dim ValueGrey As Integer
        ' Captures the panel's on and grey values once, before any per-user processing.
        SecuritySettings.PermissionMaskGetFromControl(Me.pnlSettings, ValueOn, ValueGrey)

        'VBC-51
        For ListItemIndex = 0 To Me.lvUsers.SelectedItems.Count - 1
            ' Each pass puts the captured values back on the panel and reads them again, so every
            ' user starts from the same panel state.
            SecuritySettings.PermissionMaskApplyToControl(Me.pnlSettings, ValueOn, ValueGrey)
            ' Masks are reset per user so bits from the previous user cannot carry over.
            MaskNormal = 0
            MaskGrey = 0
            lstItem = Me.lvUsers.SelectedItems(ListItemIndex)
            uiRecordData = CType(lstItem.Tag, UserDetail)
            ' User record looked up by name and site column, which the next steps need for
            ' permissions and messages.
            VbmUser = Me.Connection.Database.TableHandlers.User.FindByNameAndSiteId(lstItem.Text, lstItem.SubItems(3).Text)

            'VBC-51
            SecuritySettings.PermissionMaskGetFromControl(Me.pnlSettings, MaskNormal, MaskGrey)

            'Add User Permisssions (Bgt Mod, File Mod etc) regardless of teh Add User Options (Or Ex Tex)
            MaskNormal = MaskNormal Or (VbmUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.MaskGeneral)

            ' Adds the user's own general permission bits, then lets ValidateUserPermissions
            ' adjust the masks; a True result stops the whole apply, leaving earlier users already
            ' written.
            If ValidateUserPermissions(VbmUser, uiRecordData, MaskNormal, MaskGrey) Then
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End If
            'VBC-51 Change - Wrap the update
            Me.Connection.Database.TableHandlers.BudgetUser.SafeUpdate(lstItem.Text, lstItem.SubItems(3).Text, uiRecordData.Permissions, objHeirarchy, Me.chkAddUsers.Checked, MaskNormal, MaskGrey)
        Next


        'Backup The users which will be appended/removed 
        'ListViewItems to be added 
        ToBeAddedToListView = New ArrayList
        ' Rows with state image 1 exist only in the list, so they are captured now to survive the
        ' rebuild below.
        For i = 0 To Me.lvUsers.Items.Count - 1
            lstItem = Me.lvUsers.Items(i)
            ' State image 1 is assigned by AddUserLookup to rows added through the lookup.
            If lstItem.StateImageIndex = 1 Then 'conflict 
                uiRecordData = CType(lstItem.Tag, UserDetail)
                'Record this item details for appending later.. later 
                Dim SavedRow As New ArrayList
                SavedRow.Add(lstItem.Text)
                SavedRow.Add(lstItem.SubItems(1).Text)
                SavedRow.Add(lstItem.SubItems(2).Text)
                SavedRow.Add(lstItem.SubItems(3).Text)
                SavedRow.Add(uiRecordData)
                ToBeAddedToListView.Add(SavedRow)
            End If
        Next

        'ListViewItems to be deleted
        ToBeRemovedFromListView = New ArrayList
        ' Selected rows are remembered by name and site so they can be selected again after the
        ' list is rebuilt.
        For i = 0 To Me.lvUsers.SelectedItems.Count - 1
            lstItem = Me.lvUsers.SelectedItems(i)
            uiRecordData = CType(lstItem.Tag, UserDetail)
            Dim SavedRow As New ArrayList
            SavedRow.Add(lstItem.Text)
            SavedRow.Add(lstItem.SubItems(1).Text)
            SavedRow.Add(lstItem.SubItems(2).Text)
            SavedRow.Add(lstItem.SubItems(3).Text)
            SavedRow.Add(uiRecordData)
            ToBeRemovedFromListView.Add(SavedRow)
        Next

        'BEGIN Re-Sync and other fancy stuff that appends 
        Me.SynchroniseUserList()

        'Now ReAdd what needs to be added 
        For j = 0 To ToBeAddedToListView.Count - 1
            ' Saved row layout: name, description, profile, site, then the UserDetail.
            Dim SavedRow As ArrayList = CType(ToBeAddedToListView.Item(j), ArrayList)
            ' A saved row is re-added only when the rebuild did not already bring back a row with
            ' the same name and site.
            If Me.FindIndexOfUserInListView(CStr(SavedRow(0)), CStr(SavedRow(3))) = -1 Then
                uiRecordData = CType(SavedRow(4), UserDetail)
                lstItem = Me.lvUsers.Items.Add(CStr(SavedRow(0)))
                lstItem.SubItems.Add(CStr(SavedRow(1)))
                lstItem.SubItems.Add(CStr(SavedRow(2)))
                lstItem.SubItems.Add(CStr(SavedRow(3)))
                ' UserDetail is a Structure, so the Tag is replaced with a new value carrying
                ' conflict flags recomputed for the current guid sets.
                uiRecordData = New UserDetail(uiRecordData.UserId, uiRecordData.Permissions, Me.Connection.Database.TableHandlers.BudgetUser.IsUserPermissionsConflict(uiRecordData.UserId, uiRecordData.Permissions, Me._SelectedGuidHeirarchy), Me.Connection.Database.TableHandlers.BudgetUser.IsUserPermissionsConflict(uiRecordData.UserId, uiRecordData.Permissions, Me._SelectedGuidSiblings))
                lstItem.Tag = uiRecordData
            End If
        Next

        'ReSelect the User in list which were selected before the operation 
        For k = 0 To ToBeRemovedFromListView.Count - 1
            Dim SavedRow As ArrayList = CType(ToBeRemovedFromListView.Item(k), ArrayList)
            ' Rows that no longer exist after the rebuild are skipped.
            ListItemIndexForm = Me.FindIndexOfUserInListView(CStr(SavedRow(0)), CStr(SavedRow(3)))
            If ListItemIndexForm <> -1 Then
                lvUsers.Items.Item(ListItemIndexForm).Selected = True
            End If
        Next
        'END Re-Sync Stuff 

        lvUsers.Refresh()
        ' Brings this dialog back to the front after the modal dialogs shown during the apply.
        Me.Activate()
        SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@BGT_FINISHED"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

#Region " Handlers and Support Functions for the Add List "
    ''' <summary>
    ''' Maps a tree node's item to a guid and object style and checks it exists in its table.
    ''' Returns False for a missing record or any exception, and True for item kinds that none of
    ''' the three branches match.
    ''' </summary>
    Private Function GetObjectDetails(ByVal n As Needle.NeedleTreeNode, ByRef ObjectGuid As String, ByRef ObjectType As VbmBudgetObjectStyle) As Boolean
        Try
            Dim treeItem As Console.ConsoleTreeItem = CType(n, Console.TreeNodeExtender).ConsoleTreeItemGet
            If TypeOf (treeItem) Is TreeItemBudget Then
                ObjectType = VbmBudgetObjectStyle.Budget
                ObjectGuid = CType(treeItem, TreeItemBudget).Guid
                If Not Me.Connection.Database.TableHandlers.Budget.FindByGuid(ObjectGuid) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            ElseIf TypeOf (treeItem) Is TreeItemGroup Then
                ObjectType = VbmBudgetObjectStyle.Group
                ObjectGuid = CType(treeItem, TreeItemGroup).Guid
                If Not Me.Connection.Database.TableHandlers.BudgetGroup.FindByGuid(ObjectGuid) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            ElseIf TypeOf (treeItem) Is TreeItemFileWorkbook Then
                ObjectType = VbmBudgetObjectStyle.Workbook
                ObjectGuid = CType(treeItem, TreeItemFileWorkbook).Guid
                If Not Me.Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(ObjectGuid) Is Nothing Then
                    Return True
                Else
                    Return False
                End If
            End If
        Catch ex As Exception
            Return False
        End Try
        Return (True)
    End Function

    ''' <summary>
    ''' Rows are identified by user name plus the site in column 3; returns -1 when none match.
    ''' </summary>
    Public Function FindIndexOfUserInListView(ByVal UserName As String, ByVal SiteId As String) As Integer
        Dim lstItemIndex As Integer

        For lstItemIndex = 0 To lvUsers.Items.Count - 1
            If lvUsers.Items(lstItemIndex).Text = UserName AndAlso lvUsers.Items(lstItemIndex).SubItems(3).Text = SiteId Then
                Return (lstItemIndex)
            End If
        Next
        Return (-1)
    End Function
    ''' <summary>
    ''' Shows a multi-select lookup of users not yet listed and appends each chosen user as an
    ''' unsaved row; nothing is written to the database here.
    ''' </summary>
    Private Sub AddUserLookup()
        Dim oLookup As Needle.LookupBasic = Nothing
        Try
            Dim lstItem As ListViewItem
            Dim oLookupDetail As Needle.Lookup.DetailBasic
            Dim uiDetail As UserDetail

            oLookupDetail = New Needle.Lookup.DetailBasic()
            Me.GetAddUserLookupData(oLookupDetail)
            ' An empty candidate list ends with a message and no lookup dialog.
            If oLookupDetail.Item.Length = 0 Then
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@NO_DATA_FOUND"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If

            oLookup = New Needle.LookupBasic(oLookupDetail)
            oLookup.lvItem.MultiSelect = True
            oLookup.ShowDialog()
            If Not oLookup.IsResultValid Then
                Exit Sub
            End If

            For i As Integer = 0 To oLookup.lvItem.SelectedItems.Count - 1
                ' The lookup row's Tag is an index into Detail.Item, whose own Tag holds the user
                ' item placed there by GetAddUserLookupData.
                Dim item As Engine.csDtoUserItem = CType(oLookupDetail.Item(CInt(oLookup.lvItem.SelectedItems(i).Tag)).Tag, Agora.Engine.csDtoUserItem)
                lstItem = Me.lvUsers.Items.Add(item.Code)
                lstItem.SubItems.Add(item.Description)
                lstItem.SubItems.Add(item.Profile.Code)
                ' New rows always get the current user's site, which later becomes part of the
                ' row's name-and-site identity.
                lstItem.SubItems.Add(SytarelMain.User.SiteId)
                Try
                    ' Users already in the user table keep their id and permissions; otherwise the
                    ' Catch supplies id 0 and no permissions.
                    Dim oUser As VbmUser = Me.Connection.Database.TableHandlers.User.FindByNameAndSiteId(item.Code, SytarelMain.User.SiteId)
                    uiDetail = New UserDetail(oUser.UserId, oUser.Permissions, False, False)
                Catch '  For Users not in SYTAREL add things initially 
                    uiDetail = New UserDetail(0, 0, False, False) 'changed regarding group permission to individual permission (VBMP-567)
                End Try

                lstItem.Tag = uiDetail
                ' State image 1 marks the row as added from the lookup, which Apply and Delete
                ' both check.
                lstItem.StateImageIndex = 1
                lstItem.ToolTipText = SytarelMain.oAgora.Translate("@USER_NEW")
            Next

        Catch
        Finally
            ' The lookup is disposed in every path, including the early Exit Sub and the swallowed
            ' exceptions.
            If oLookup IsNot Nothing Then oLookup.Dispose()
        End Try
    End Sub

#End Region

    Private Sub cmdAssistUsersPlus_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistUsersPlus.Click
        Me.AddUserLookup()
        Me.Activate()
    End Sub

    ''' <summary>
    ''' Removes the selected users from the list and deletes their database rows for every guid in
    ''' the selected hierarchy, inside one transaction.
    ''' </summary>
    Private Sub cmdAssistUsersDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistUsersDelete.Click
        If Me.lvUsers.SelectedItems.Count = 0 Then
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@NO_DATA_FOUND", "@USER"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End If

        ' Confirmation is required because the delete is written to the database immediately.
        If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@USER_DELDESC?") & ControlChars.CrLf & "(" & SytarelMain.oAgora.Translate("@ACTION_NOW") & ")", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Exit Sub
        End If

        'VBC-76 Wrap two updates into transaction to maintain integrity of table update and dirty record
        SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        'END VBC-76

        Try
            Dim i, j, l As Integer
            Dim uiRecordData As UserDetail = Nothing
            Dim lstItem As ListViewItem = Nothing
            ' Collects the rows to keep, because the list is cleared and refilled rather than
            ' edited in place.
            Dim alListViewItemsExpectedAfterRemoval As New List(Of ListViewItem)
            For i = 0 To lvUsers.Items.Count - 1
                lstItem = lvUsers.Items(i)
                If lvUsers.SelectedItems.Contains(lstItem) Then
                    ' Rows added from the lookup have no database entries, so they are just
                    ' dropped from the list.
                    If lstItem.StateImageIndex <> 1 Then
                        uiRecordData = CType(lstItem.Tag, UserDetail)
                        'For User Delection Inheritance from Parent to Child obejct 
                        For j = 0 To _SelectedGuidHeirarchy.Count - 1
                            Me.Connection.Database.TableHandlers.BudgetUser.Delete(uiRecordData.UserId, Me._SelectedGuidHeirarchy.Item(j), True)
                        Next
                    End If
                Else
                    alListViewItemsExpectedAfterRemoval.Add(lstItem)
                End If
            Next
            ' Refilling with the kept rows leaves no selection, so selection-driven state updates
            ' through the normal event.
            lvUsers.Items.Clear()
            For l = 0 To alListViewItemsExpectedAfterRemoval.Count - 1
                lvUsers.Items.Add(alListViewItemsExpectedAfterRemoval(l))
            Next

            ' The update-record and synchronisation writes must succeed for the transaction to
            ' commit; either failure, or any exception, jumps to the rollback.
            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetUser) Then GoTo Recover
            If Not Connection.WriteSynchronisationRecord() Then GoTo Recover

        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
            GoTo Recover
        End Try

        'VBC-76
        SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

        SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@BGT_FINISHED"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Return

Recover:
        ' Reached only by GoTo, so a successful run has already committed and returned.
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)

        SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Adding is allowed only on an item SynchroniseUserList judged valid; deleting needs a
    ''' selection.
    ''' </summary>
    Private Sub EnableUserAssistButtons()
        Me.cmdAssistUsersPlus.Enabled = Me._SelectedItemValidForUsers
        Me.cmdAssistUsersDelete.Enabled = (Not Me.lvUsers.SelectedItems.Count = 0)
    End Sub
    Private Sub InitialiseUserList()
        SytarelMain.oConsole.StatusForm.Message = SytarelMain.oAgora.Translate("@USER_RETREIVE")
        ' Only users with the generic access profile are offered and used for descriptions.
        Me._UserList = SytarelMain.oAgora.User.ListGet(Agora.Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_ACCESS)
        SytarelMain.oConsole.StatusForm.Close()
    End Sub
    ''' <summary>
    ''' Runs the security report command registered for this connection.
    ''' </summary>
    Private Sub cmdReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReport.Click
        CType(SytarelMain.CommandRegister(Me._ConnectionIndex)("SytarelReportSecurity"), Console.Command).Execute()
    End Sub
    ''' <summary>
    ''' Rebuilds the user rows for the selected tree node from the budget-user table and flags
    ''' conflicts with state images.
    ''' </summary>
    Private Sub SynchroniseUserList()
        Dim oUserListTreeItem As SytarelBudgetObject
        Dim VbmBudgetUsers As List(Of VbmBudgetUser)
        Dim VbmBudgetUserRecord As VbmBudgetUser
        Dim VbmUser As VbmUser
        Dim DtoUser As Agora.Engine.csDtoUserItem
        Dim uiRecordData As UserDetail
        Dim lstItem As ListViewItem
        Dim recordIndex As Integer

        ' The list is emptied first, so a gray node leaves it empty and marks the item as not
        ' valid for users.
        Me.lvUsers.Items.Clear()
        Me._SelectedItemValidForUsers = True
        If Me.tvBudgetItems.SelectedNode.ForeColor = System.Drawing.Color.Gray Then
            Me._SelectedItemValidForUsers = False
            Exit Sub
        End If

        oUserListTreeItem = New SytarelBudgetObject(CType(Me.tvBudgetItems.SelectedNode, Console.TreeNodeExtender).ConsoleTreeItemGet)
        ' Each budget-user record supplies the user id and permissions stored for this object.
        VbmBudgetUsers = Me.Connection.Database.TableHandlers.BudgetUser.FindList(oUserListTreeItem)
        For recordIndex = 0 To VbmBudgetUsers.Count - 1
            VbmBudgetUserRecord = VbmBudgetUsers.Item(recordIndex)

            VbmUser = Me.Connection.Database.TableHandlers.User.FindByUserId(VbmBudgetUserRecord.UserId)
            ' The display user is found by name in _UserList; users missing from it get "??"
            ' placeholders for description and profile.
            DtoUser = Agora.SYTAREL.SytarelMain.oAgora.User.FindUserByName(Me._UserList, VbmUser.UserName)
            If DtoUser Is Nothing Then
                DtoUser = New Agora.Engine.csDtoUserItem
                DtoUser.Code = VbmUser.UserName
                DtoUser.Description = "??"
                DtoUser.Profile = New Agora.Engine.csDtoUserProfileSimple
                DtoUser.Profile.Code = "??"
            End If

            lstItem = Me.lvUsers.Items.Add(VbmUser.UserName)
            lstItem.SubItems.Add(DtoUser.Description)
            lstItem.SubItems.Add(DtoUser.Profile.Code)
            lstItem.SubItems.Add(VbmUser.SiteId)

            '11.9y - Bug - Should not check children it focuses LOOK INWARDS
            uiRecordData = New UserDetail(VbmUser.UserId, VbmBudgetUserRecord.Permissions, Me.Connection.Database.TableHandlers.BudgetUser.IsUserPermissionsConflict(VbmBudgetUserRecord.UserId, VbmBudgetUserRecord.Permissions, Me._SelectedGuidHeirarchy), Me.Connection.Database.TableHandlers.BudgetUser.IsUserPermissionsConflict(VbmBudgetUserRecord.UserId, VbmBudgetUserRecord.Permissions, Me._SelectedGuidSiblings))

            lstItem.Tag = uiRecordData
            ' Both conflicts give image 0, hierarchy only 2, siblings only 3; rows with no
            ' conflict keep the default image.
            If uiRecordData.HasConflictingPermissionsHeirarchy And uiRecordData.HasConflictingPermissionsSiblings Then
                lstItem.StateImageIndex = 0
                lstItem.ToolTipText = SytarelMain.oAgora.Translate("@USER_CONFLICT1")
            ElseIf uiRecordData.HasConflictingPermissionsHeirarchy Then
                lstItem.StateImageIndex = 2
                lstItem.ToolTipText = SytarelMain.oAgora.Translate("@USER_CONFLICT2")
            ElseIf uiRecordData.HasConflictingPermissionsSiblings Then
                lstItem.StateImageIndex = 3
                lstItem.ToolTipText = SytarelMain.oAgora.Translate("@USER_CONFLICT3")
            End If

        Next
    End Sub

    Private Sub lvUsers_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvUsers.MouseMove
    End Sub

    ''' <summary>
    ''' Selection changes refresh the panel and the button states, except while events are muted.
    ''' </summary>
    Private Sub lvUsers_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUsers.SelectedIndexChanged
        If Me._IsIgnoreEvents Then Exit Sub
        SynchroniseUserPermissions()
        Me.EnableUserAssistButtons()
    End Sub

    Private Sub lvUsers_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvUsers.Resize
        ' Column 1 takes whatever width the other three columns leave, less a fixed 22.
        Me.lvUsers.Columns.Item(1).Width = Me.lvUsers.Width - Me.lvUsers.Columns.Item(0).Width - Me.lvUsers.Columns.Item(2).Width - Me.lvUsers.Columns.Item(3).Width - 22
    End Sub
    ''' <summary>
    ''' Drives both copy boxes from the master box; events are muted so their handlers do not
    ''' recompute the master's state.
    ''' </summary>
    Private Sub chkCopySecuritySettings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCopySecuritySettings.CheckedChanged
        If Me._IsIgnoreEvents Then Exit Sub
        Me._IsIgnoreEvents = True
        Me.chkCopyToChildren.Checked = Me.chkCopySecuritySettings.Checked
        Me.chkCopyToSiblings.Checked = Me.chkCopySecuritySettings.Checked
        Me._IsIgnoreEvents = False
    End Sub

    ''' <summary>
    ''' Passes this box's state and the sibling box's state so the master reflects both.
    ''' </summary>
    Private Sub chkCopyToChildren_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCopyToChildren.CheckedChanged
        If Me._IsIgnoreEvents Then Exit Sub
        Me._IsIgnoreEvents = True
        Me.SynchroniseSecurityOptions(CType(sender, CheckBox).Checked, Me.chkCopyToSiblings.Checked)
        Me._IsIgnoreEvents = False
    End Sub

    Private Sub chkCopyToSiblings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCopyToSiblings.CheckedChanged
        If Me._IsIgnoreEvents Then Exit Sub
        Me._IsIgnoreEvents = True
        Me.SynchroniseSecurityOptions(CType(sender, CheckBox).Checked, Me.chkCopyToChildren.Checked)
        Me._IsIgnoreEvents = False
    End Sub

    ''' <summary>
    ''' The master becomes Indeterminate when the states differ, otherwise Checked or Unchecked to
    ''' match them.
    ''' </summary>
    Private Sub SynchroniseSecurityOptions(ByVal ParamArray State() As Boolean)
        Const boolChop = True
        ' boolChop is True, so the Case matches exactly when all states are True.
        If IsStatesConflicting(State) Then
            Me.chkCopySecuritySettings.CheckState = CheckState.Indeterminate
        Else
            Select Case State(0)
                Case boolChop
                    Me.chkCopySecuritySettings.CheckState = CheckState.Checked
                Case Else
                    Me.chkCopySecuritySettings.CheckState = CheckState.Unchecked
            End Select
        End If
    End Sub
    ''' <summary>
    ''' True when any entry differs from the first. Example: {True, False} gives True; {False,
    ''' False} gives False. Callers always pass at least one value, since State(0) is read
    ''' unconditionally.
    ''' </summary>
    Private Function IsStatesConflicting(ByVal State() As Boolean) As Boolean
        Dim StateValue As Boolean
        Dim StateIndex As Integer


        StateValue = State(0)
        For StateIndex = 1 To State.Length - 1
            If State(StateIndex) Xor StateValue Then Return (True)
        Next
        Return (False)
    End Function

    ''' <summary>
    ''' Per-row data kept in each ListViewItem.Tag; being a value type, reading the Tag yields a
    ''' copy, so changes need a new value assigned back.
    ''' </summary>
    Private Structure UserDetail
        Public UserId As Integer
        Public Permissions As Integer
        Public HasConflictingPermissionsHeirarchy As Boolean
        Public HasConflictingPermissionsSiblings As Boolean

        Public Sub New(ByVal UserId As Integer, ByVal Permissions As Integer, ByVal HasConflictingPermissionsHeirarchy As Boolean, ByVal HasConflictingPermissionsSiblings As Boolean)
            Me.UserId = UserId
            Me.Permissions = Permissions
            Me.HasConflictingPermissionsHeirarchy = HasConflictingPermissionsHeirarchy
            Me.HasConflictingPermissionsSiblings = HasConflictingPermissionsSiblings
        End Sub
    End Structure
    ''' <summary>
    ''' Combines the permissions of every selected user and shows the result on the panel.
    ''' </summary>
    Private Sub SynchroniseUserPermissions()
        Dim UserPermissionBitsKnown As Integer
        Dim UserPermissionBitsMask As Integer
        Dim UserPermissionBitsTested As Integer
        Dim ListItemIndex As Integer
        Dim UserDetailSelected As UserDetail

        ' The panel is enabled only while something is selected; with nothing selected it is left
        ' unchanged.
        Me.pnlSettings.Enabled = (Me.lvUsers.SelectedItems.Count <> 0)
        If Me.lvUsers.SelectedItems.Count < 1 Then
            Exit Sub
        End If

        UserPermissionBitsKnown = 0
        UserPermissionBitsMask = 0
        UserDetailSelected = CType(Me.lvUsers.SelectedItems(0).Tag, UserDetail)
        ' Only the bits that survive MaskGeneralNot take part, so general bits do not drive the
        ' panel.
        UserPermissionBitsKnown = UserDetailSelected.Permissions And SecuritySettings.VbmSecuritySettingsStyle.MaskGeneralNot  '11.9r - Allow 2^2 = CHANGE VERSION
        UserPermissionBitsMask = UserPermissionBitsKnown
        ' Known keeps bits set for all selected users (AND) and Mask gathers bits set for any
        ' (OR). Example: 1010 and 0110 give Known 0010 and Mask 1110; bits in Mask but not Known
        ' differ between users.
        For ListItemIndex = 1 To Me.lvUsers.SelectedItems.Count - 1
            UserDetailSelected = CType(Me.lvUsers.SelectedItems(ListItemIndex).Tag, UserDetail)
            UserPermissionBitsTested = UserDetailSelected.Permissions And SecuritySettings.VbmSecuritySettingsStyle.MaskGeneralNot '11.9r - Allow 2^2 = CHANGE VERSION

            UserPermissionBitsKnown = UserPermissionBitsKnown And UserPermissionBitsTested
            UserPermissionBitsMask = UserPermissionBitsMask Or UserPermissionBitsTested
        Next
        ' Known is passed as the on value and Mask as the second value.
        SecuritySettings.PermissionMaskApplyToControl(Me.pnlSettings, UserPermissionBitsKnown, UserPermissionBitsMask)
    End Sub

    ''' <summary>
    ''' On right-click, removes the context menu from the node under the cursor; a click on empty
    ''' space yields no node, and the resulting exception is swallowed.
    ''' </summary>
    Private Sub tvBudgetItems_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvBudgetItems.MouseDown
        Dim rightClickTreeNode As Needle.NeedleTreeNode
        Try
            If e.Button = MouseButtons.Right Then
                rightClickTreeNode = CType(CType(sender, Needle.NeedleTreeView).HitTest(e.X, e.Y).Node, Needle.NeedleTreeNode)
                rightClickTreeNode.ContextMenuStrip = Nothing
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The rows of the lookup dialog: the users not yet in the list (code and description), tagged with the user.
    ''' </summary>
    Private Sub GetAddUserLookupData(ByRef Detail As Needle.Lookup.DetailBasic)
        ' Candidates are excluded by user code only; the site column is not compared.
        Dim Listed As New List(Of String)
        For Each Line As ListViewItem In lvUsers.Items
            Listed.Add(Line.Text)
        Next
        Dim Users As List(Of Engine.csDtoUserItem) = _UserList.FindAll(Function(u) Not Listed.Contains(u.Code))
        LookupDataFill(Detail, Users.ConvertAll(Function(u) u.Code), Users, Nothing)
        Detail.Text = SytarelMain.oAgora.Translate("@USERS")
        Detail.ColumnHeader = New Needle.Lookup.ColumnItem() {New Needle.Lookup.ColumnItem With {.Text = SytarelMain.oAgora.Translate("@CODE"), .Width = 100}, New Needle.Lookup.ColumnItem With {.Text = SytarelMain.oAgora.Translate("@DESCRIPTION"), .Width = 200}}
        ' Values are written by position, pairing Detail.Item(i) with Users(i).
        For i As Integer = 0 To Users.Count - 1
            Detail.Item(i).Value = New String() {Users(i).Code, Users(i).Description}
        Next
    End Sub

End Class
