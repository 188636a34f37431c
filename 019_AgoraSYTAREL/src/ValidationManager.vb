' Lets a user tick workbooks under one product connection and validates each ticked workbook in
' turn. On load it builds a checkable tree from a clone of the connection and pre-ticks a node:
' the one the automation task names by guid, or the node currently selected in the console. On OK
' it walks the tree twice. The first pass counts ticked leaf workbooks to size the progress bar.
' The second pass validates each workbook through the Excel transfer, using a temporary results
' file, and then saves its image and status inside a connection transaction. Outcomes are tallied
' in counters on the shared MessageCollector and then reported, or appended to the automation log.
' The answers to the adjustment-group prompt live in form fields that persist across the recursive
' walk, and GetForm keeps a single shared instance that Form_Closed clears.
Imports Agora.Console
Imports Agora.Engine
Imports Agora.Needle
Imports Xceed.Compression
Imports System.IO


Partial Public Class ValidationManager

    ''' <summary>
    ''' The tree, the title and the workbook transfer all use this clone, while the Connection
    ''' property reads the live entry by index each time it is used.
    ''' </summary>
    Private _ConnectionClone As TreeItemConnection
    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' The index is stored first because Connection looks up the live entry through it.
        _ConnectionIndex = ConnectionIndex
        _ConnectionClone = CType(SytarelMain.ConnectionData(ConnectionIndex).Clone, TreeItemConnection)
    End Sub

    Private _ConnectionIndex As Int32
    ''' <summary>
    ''' Passed to LoadToForm on load and to SaveFromForm after OK, so the window layout is restored
    ''' and then stored again.
    ''' </summary>
    Private _WindowMetrics As WindowMetricDetail

    ''' <summary>
    ''' Its Text is used in Synchronise to strip the console path down to a path relative to this
    ''' tree.
    ''' </summary>
    Private myRootNode As TreeNodeExtender

    ''' <summary>
    ''' Created fresh for each DataProcess run. DataProcessNode reads its Items(0) as the text item
    ''' and Items(1) as the meter, so it must exist before the walk starts; it is set to Nothing
    ''' afterwards.
    ''' </summary>
    Private TransferStatusBar As GenericStatusBarData
    Private frmStatus As GenericStatusBar

    Private EnumeratorGuid As String
    ''' <summary>
    ''' Set by the transfer branch of DataProcessNode and then copied onto the workbook file before
    ''' the database update.
    ''' </summary>
    Private EnumeratorStatus As VbmBudgetFileProcessingStatus
    ''' <summary>
    ''' Starts as the file's existing DateValidated and is replaced by the connection time only when
    ''' validation succeeds.
    ''' </summary>
    Private EnumeratorDateValidated As Date

    ''' <summary>
    ''' Each call replaces _Instance with a new form for the given connection; any earlier instance
    ''' is not closed here.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Int32) As ValidationManager

        _Instance = New ValidationManager(ConnectionIndex)

        Return _Instance
    End Function

    ''' <summary>
    ''' Sets the flag and then closes the form; closing runs Form_Closed, which notifies the
    ''' controller, clears the singleton and disposes the form.
    ''' </summary>
    Public Sub Abort()

        _IsAborting = True

        Me.Close()

    End Sub

    Private Sub Form_Closed(
        ByVal sender As Object,
        ByVal e As System.EventArgs) Handles MyBase.Closed

        ' Tells the live connection's controller that the dialog has gone, before the singleton
        ' reference is cleared and the form is disposed.
        Connection.FormControllers.ValidationManager.FormClosed()

        _Instance = Nothing

        Me.Dispose()

    End Sub

    ''' <summary>
    ''' Unlike _ConnectionClone, this returns whatever entry ConnectionData holds at the stored
    ''' index at the moment it is read.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    'Shared reference for singleton 
    Private Shared _Instance As ValidationManager

    Private _IsAborting As Boolean

    ''' <summary>
    ''' These three answer flags are reset at the start of each DataProcess run. They persist across
    ''' the recursive DataProcessNode calls, so a Yes to All or No to All applies to every later
    ''' adjustment workbook, and Cancelled stops both the node loop and the root loop.
    ''' </summary>
    Private IsAdjustmentWorkbooksOptionYesToAll As Boolean
    Private IsAdjustmentWorkbooksOptionNoToAll As Boolean
    Private IsAdjustmentWorkbooksOptionCancelled As Boolean
    ''' <summary>
    ''' Set when the automation guid cannot be found in the tree; Automate then returns False
    ''' without processing anything.
    ''' </summary>
    Private _IsAutomationError As Boolean

    ''' <summary>
    ''' Translation and layout are applied before Synchronise fills the tree.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        InitialiseForm()

        Synchronise()

    End Sub

    Private Sub InitialiseForm()

        SytarelMain.oAgora.FormTranslate(Me)

        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

    End Sub

    Private Sub Synchronise()

        Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(
            SytarelMain.IconHashTable, _
            "Manage Validation", _
            IconManager.IconStyle.Img16x16)

        Me.Text = SytarelMain.oAgora.Translate("@VALIDATE_MAN") + " [" + _ConnectionClone.Text + "]"
        Me.lblInstruction.Text = SytarelMain.oAgora.Translate("@WB_SELECT%", "@BGT_TTVALIDATE")

        ' This status message stays up while the tree is populated and is closed at the end of
        ' Synchronise.
        SytarelMain.oConsole.StatusForm.Message = SytarelMain.oAgora.Translate("@DISPLAY_UPDATE")

        Try

            ' EndUpdate sits in the Finally block, so the tree repaints even when Exit Try leaves
            ' the automation branch early.
            tvTransferItem.BeginUpdate()

            tvTransferItem.Initialise()

            'Populate tree
            tvTransferItem.Nodes.Clear()
            myRootNode = New TreeNodeExtender(_ConnectionClone)
            tvTransferItem.Nodes.Add(myRootNode)
            ' ExpandAll raises BeforeExpand for the nodes it opens, so tvTransferItem_BeforeExpand
            ' decides which nodes actually expand and whether their children are resynchronised.
            myRootNode.ExpandAll()

            'Add check boxes to the appropriate nodes. This is called recursively
            AddCheckBoxes(myRootNode)

            ' When automating, the node to tick comes from the task's object guid; otherwise it
            ' comes from the node selected in the console.
            If SytarelMain.IsAutomating Then
                ' FindNodeByGuid searches only the descendants of the root, so the root itself is
                ' never matched here.
                Dim AutomationNode As NeedleTreeNode = CType(FindNodeByGuid(myRootNode, SytarelMain.AutomationTask.ObjectGuid), NeedleTreeNode)
                If AutomationNode Is Nothing Then
                    SytarelMain.AutomationLog.Add("Can't find object " + SytarelMain.AutomationTask.ObjectGuid)
                    _IsAutomationError = True
                    ' Leaves the Try early; the Finally still runs EndUpdate, and the status form
                    ' is still closed afterwards.
                    Exit Try
                Else
                    AutomationNode.Checked = True
                End If
            Else
                'Identify highlighted node
                Dim SelectedNode As TreeNodeExtender = SytarelMain.oConsole.GetSelectedNode()

                If SelectedNode IsNot Nothing Then

                    'Try and find selected node within tree to show tree is correct
                    Dim SearchText As String = SelectedNode.FullPath.Substring(SelectedNode.FullPath.LastIndexOf("\"c) + 1)

                    Try
                        Dim Parts As String() = SelectedNode.FullPath.Split("\"c)
                        Dim CurrentFullPath As String = ""
                        For Loop1 As Integer = 0 To Parts.Length - 1
                            CurrentFullPath += Parts(Loop1) + "\"
                            If Parts(Loop1) = myRootNode.Text Then
                                SearchText = SelectedNode.FullPath.Substring(CurrentFullPath.Length)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        SearchText = SelectedNode.FullPath.Substring(SelectedNode.FullPath.LastIndexOf("\"c) + 1)
                    End Try

                    If myRootNode.FullPath = SearchText Then
                        'Path does not contain slashes so connection or group then check the root node
                        myRootNode.Checked = True
                    Else
                        Try

                            ' FindNode locates the node by path, then the child at the selected
                            ' node's Index is taken from that node's parent. This assumes siblings
                            ' are in the same order in both trees. Any exception, such as a path
                            ' that is not found or an index out of range, is swallowed and nothing
                            ' is ticked.
                            Dim NodeToCheck As NeedleTreeNode = CType(SytarelMain.oNeedle.FormsControlFunctions.FindNode(myRootNode, SearchText).Parent.Nodes(SelectedNode.Index), NeedleTreeNode)

                            If NodeToCheck IsNot Nothing Then
                                NodeToCheck.Checked = True
                                NodeToCheck.EnsureVisible()
                            End If

                        Catch ex As Exception
                            'Do not check a node
                        End Try
                    End If

                End If
            End If

        Finally
            tvTransferItem.EndUpdate()
        End Try

        SytarelMain.oConsole.StatusForm.Close()

    End Sub

    ' Make nodes that contain at least one workbook checkable and pale out the others,
    ' recursing through the whole tree.
    Private Sub AddCheckBoxes(ByVal n As NeedleTreeNode)
        'Check whether this node has any workbooks below it in the tree
        If ContainsAtLeastOneWorkbook(n) Then
            ' Only nodes with a workbook somewhere below them get an interactive check box; the
            ' others are greyed and collapsed.
            n.IsCheckBoxInteractive = True
        Else
            'Pale out the node if it has no data on it.
            n.ForeColor = Color.Gray
            n.Collapse(False)
        End If
        ' Every child is visited whatever this node's result was, so each node in the tree is
        ' classified. The Tag cache keeps the repeated subtree scans cheap.
        If Not n.Nodes.Count = 0 Then
            For Loop1 As Int32 = 0 To n.Nodes.Count - 1
                AddCheckBoxes(CType(n.Nodes(Loop1), NeedleTreeNode))
            Next
        End If
    End Sub

    'Determine if a node is a workbook or has a workbook below it
    Private Function ContainsAtLeastOneWorkbook(ByVal n As NeedleTreeNode) As [Boolean]
        ' The node's Tag doubles as a cache of the result, so Tag must be Nothing before the first
        ' call for the scan to run. Example: a budget holding an empty group and then a workbook
        ' caches False on the group, True on the workbook and True on the budget. Any siblings
        ' after the first workbook stay uncached until AddCheckBoxes reaches them. Leaves of other
        ' types return False without caching.
        Dim Item As ConsoleTreeItem = CType(n, TreeNodeExtender).ConsoleTreeItemGet
        'Do not look if we have already calculated the result
        If n.Tag Is Nothing Then
            'Look below the node if it is a Connection, Budget or Group
            If TypeOf Item Is TreeItemConnection Or _
                TypeOf Item Is TreeItemBudget Or _
                TypeOf Item Is TreeItemGroup Then
                'Loop through the children looking for a workbook
                For Loop1 As Integer = 0 To n.Nodes.Count - 1
                    If ContainsAtLeastOneWorkbook(DirectCast(n.Nodes(Loop1), NeedleTreeNode)) Then
                        'Cache the result using the Tag
                        n.Tag = True
                        Return True
                    End If
                Next
                'Cache the result using the Tag
                n.Tag = False
                Return False
            ElseIf TypeOf Item Is TreeItemFileWorkbook Then
                'Cache the result using the Tag
                n.Tag = True
                Return True
            Else
                Return False
            End If
        End If
        Return CType(n.Tag, [Boolean])
    End Function

    ''' <summary>
    ''' Returns False only when Excel is not ready or the data-send definition is refused, which
    ''' happens before any counters exist. Once processing starts it returns True even if every
    ''' workbook failed.
    ''' </summary>
    Private Function DataProcess() As Boolean

        ' USED BY AUTOMATE & CmdOK.Click

        If Not SytarelMain.oExcel.IsExcelReady() Then Return False

        Dim sDefinitionName As String = ""

        ' sDefinitionName is filled in by the call. When it comes back empty, the generic definition
        ' message is shown instead of the named one.
        If Not Me.Connection.GEM.Active.IsDataSendDefinitionAllowed(sDefinitionName) Then
            If sDefinitionName = "" Then
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@ACCESS_DEN") + vbCrLf + SytarelMain.oAgora.Translate("@DEFINITION"), SytarelMain.oAgora.Translate("@DATASEND"), MessageBoxButtons.OK, MessageBoxIcon.Stop, Nothing)
            Else
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@ACCESS_DEN") + vbCrLf + SytarelMain.oAgora.Translate("@DEFINITION%", sDefinitionName), SytarelMain.oAgora.Translate("@DATASEND"), MessageBoxButtons.OK, MessageBoxIcon.Stop, Nothing)
            End If
            Return False
        End If

        'Create a Transaction collector
        SytarelMain.MessageCollector = New MessageCollector()
        ' The count pass and DataProcessNode call FindCounter on these names, so all six counters
        ' must be added before either pass runs.
        SytarelMain.MessageCollector.AddCounter("ValidateSuccess")
        SytarelMain.MessageCollector.AddCounter("ValidateFailure")
        SytarelMain.MessageCollector.AddCounter("ValidateIgnoredStatus")
        SytarelMain.MessageCollector.AddCounter("ValidateIgnoredSecurity")
        SytarelMain.MessageCollector.AddCounter("WorkbookCount")
        SytarelMain.MessageCollector.AddCounter("ValidateAdjustmentWorkbookIgnored")

        'Count all checked workbooks to create the total for the progress bar
        For Loop1 As Integer = 0 To tvTransferItem.Nodes.Count - 1
            ' The counting pass must finish before the status bar is built, because the meter's
            ' Maximum is taken from WorkbookCount.
            DataProcessCountSelectedWorkbooks(tvTransferItem.Nodes(Loop1))
        Next

        IsAdjustmentWorkbooksOptionYesToAll = False
        IsAdjustmentWorkbooksOptionNoToAll = False
        IsAdjustmentWorkbooksOptionCancelled = False

        TransferStatusBar = New GenericStatusBarData(SytarelMain.oAgora.Translate("@VALIDATING", "@WORKBOOK"))

        ' The order of these two AddItem calls fixes the indexes that DataProcessNode reads: 0 for
        ' the text and 1 for the meter.
        Dim StatusText As GenericStatusBarDataItem = TransferStatusBar.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Text))
        Dim ProgressMeter As GenericStatusBarDataItem = TransferStatusBar.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.ProgressMeter))
        ProgressMeter.Maximum = SytarelMain.MessageCollector.FindCounter("WorkbookCount").Value

        frmStatus = New GenericStatusBar()
        frmStatus.AddStatusBarData(TransferStatusBar)

        'Process all nodes to do the validation
        For Loop2 As Integer = 0 To tvTransferItem.Nodes.Count - 1
            DataProcessNode(tvTransferItem.Nodes(Loop2))
            If IsAdjustmentWorkbooksOptionCancelled Then
                Exit For
            End If
        Next

        frmStatus.Close()
        TransferStatusBar = Nothing

        SytarelMain.MessageCollector.AddMessage("")
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMVAL", SytarelMain.MessageCollector.FindCounter("ValidateSuccess").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMVALFAIL", SytarelMain.MessageCollector.FindCounter("ValidateFailure").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMIGNRSTAT", SytarelMain.MessageCollector.FindCounter("ValidateIgnoredStatus").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMIGNORSEC", SytarelMain.MessageCollector.FindCounter("ValidateIgnoredSecurity").Value.ToString))
        ' The adjustment line is added only when some adjustment workbook was skipped; the other
        ' four totals are always listed.
        If SytarelMain.MessageCollector.FindCounter("ValidateAdjustmentWorkbookIgnored").Value <> 0 Then
            SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMIGNORADJ", SytarelMain.MessageCollector.FindCounter("ValidateAdjustmentWorkbookIgnored").Value.ToString))
        End If
        If IsAdjustmentWorkbooksOptionCancelled Then
            SytarelMain.MessageCollector.AddMessage("")
            SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"))
        End If

        If SytarelMain.IsAutomating Then
            SytarelMain.AutomationLog.AddRange(SytarelMain.MessageCollector.ToList)
        Else
            'Display list of workbooks not validated with reasons
            Dim WDetail As New WindowMetricDetail("SYTAREL", "wmValidationReport" + _ConnectionClone.AlchemyConnectionIndex.ToString)
            SytarelMain.MessageCollector.Report(SytarelMain.oAgora.Translate("@VALIDATE_REPT"), WDetail, AddressOf HelpClick)
        End If

        ' re display the tree
        SytarelMain.oConsole.TreeUpdate()

        Return True

    End Function

    ''' <summary>
    ''' Only ticked leaves are counted, and only when they cast to a workbook item. The Item local
    ''' exists only to force that cast; a non-workbook leaf throws and is left out of the count.
    ''' DataProcessNode later records such a leaf as a failure.
    ''' </summary>
    Private Sub DataProcessCountSelectedWorkbooks(ByVal n As NeedleTreeNode)
        If n.Nodes.Count = 0 Then
            If n.Checked Then
                Try
                    Dim Item As VbmBudgetFileItemHelperWorkbook = CType(CType(n, TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                    SytarelMain.MessageCollector.FindCounter("WorkbookCount").Value += 1
                Catch ex As Exception
                    Exit Sub
                End Try
            End If
        Else
            For Loop1 As Int32 = 0 To n.Nodes.Count - 1
                DataProcessCountSelectedWorkbooks(CType(n.Nodes(Loop1), NeedleTreeNode))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Each ticked leaf normally adds to exactly one counter. A Cancel at the adjustment prompt
    ''' returns without adding to any counter, and any exception is recorded as a failure by the
    ''' outer Catch.
    ''' </summary>
    Private Sub DataProcessNode(ByVal n As NeedleTreeNode)

        Dim DateTransferred As Date
        Dim StatusText As GenericStatusBarDataItem = CType(TransferStatusBar.Items(0), GenericStatusBarDataItem)
        Dim ProgressMeter As GenericStatusBarDataItem = CType(TransferStatusBar.Items(1), GenericStatusBarDataItem)
        Dim FileName As String = ""

        If n.Nodes.Count = 0 Then

            If n.Checked Then

                Try

                    SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "Starting a workbook")

                    Dim Item As VbmBudgetFileItemHelperWorkbook = CType(CType(n, TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item

                    'Update status bar
                    StatusText.Text = Item.File.Name
                    ' The meter advances before the deleted, status and security checks, so
                    ' skipped workbooks still move the bar, which keeps it in step with the count
                    ' pass.
                    ProgressMeter.Value += 1

                    frmStatus.Show()

                    ' The file is looked up again in the database by its guid, so a workbook
                    ' removed since the tree was built is reported instead of being transferred.
                    If Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(Item.File.FileGuid) Is Nothing Then
                        'Work book has been deleted by another user but we have not updated our display of the file
                        SytarelMain.MessageCollector.AddMessage(n.FullPath + " " + _
                            SytarelMain.oAgora.Translate("@VALIDATE_FAIL") + " (" + _
                            SytarelMain.oAgora.Translate("@DELETE_BYOTHER") + ")")
                        SytarelMain.MessageCollector.FindCounter("ValidateFailure").Value += 1
                        GoTo CleanUp

                    ElseIf Not Item.File.ProcessingStatus = VbmBudgetFileProcessingStatus.Ready Then
                        'Workbook is not at the correct processing level
                        SytarelMain.MessageCollector.AddMessage(n.FullPath + " " + _
                            SytarelMain.oAgora.Translate("@VALIDATE_IGNOR") + " (" + _
                            SytarelMain.oAgora.Translate("@VALIDATE_IGNR2", Item.File.ProcessingStatusName) + ")")
                        SytarelMain.MessageCollector.FindCounter("ValidateIgnoredStatus").Value += 1
                        GoTo CleanUp
                    End If

                    Dim bResult As Boolean
                    Dim ResultsFilename As String
                    Dim DebugStream As FileStream
                    Dim PostTransferProcessingInitialisationOK As Boolean
                    Dim Valid As Boolean = True
                    ' True only when the connection's current transfer style is the extension
                    ' module; only then is post-transfer initialisation run for the file's
                    ' profile.
                    Dim PostTransferProcessingInitialisation As Boolean = Connection.FentenoConfiguration.TransferStyleCurrent = FentenoConfigurationTransferStyle.SytarelExtensionModule
                    Dim GroupItem As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(Item.File.ProfileGuid)

                    Dim SecurityClear As Boolean = True
                    Dim SentToAdjust As Boolean = False
                    Dim CurrentUser As VbmUser
                    Dim CurrentBudgetUser As VbmBudgetUser

                    'First check the user has rights to transfer the data irrespective of beneficial owner
                    CurrentUser = Connection.Filter.CurrentUser
                    ' The lookup is keyed by the user's id and the budget file's Guid. A missing
                    ' row means the user has no access to this budget.
                    CurrentBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(CurrentUser.UserId, Item.File.Guid)
                    ' A user whose profile grants the SYTAREL upload right skips the per-budget check.
                    ' Anyone else needs a budget-user row with bit 1024 set in Permissions.
                    If Not SytarelMain.oAgora.User.ProfileGrantsAccessTo(CurrentUser.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_ACCESS) Then
                        If CurrentBudgetUser Is Nothing Then
                            'No access
                            SytarelMain.MessageCollector.AddMessage(n.FullPath + " " +
                                SytarelMain.oAgora.Translate("@VALIDATE_IGNOR") + " (" +
                                SytarelMain.oAgora.Translate("@USER_NOACBUD") + ")")
                            SytarelMain.MessageCollector.FindCounter("ValidateIgnoredSecurity").Value += 1
                            SecurityClear = False
                        ElseIf (CurrentBudgetUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookTransfer) = 0 Then
                            'Read only access
                            SytarelMain.MessageCollector.AddMessage(n.FullPath + " " +
                                SytarelMain.oAgora.Translate("@VALIDATE_IGNOR") + " (" +
                                SytarelMain.oAgora.Translate("@SEC_PERM_NOPRC") + ")")
                            SytarelMain.MessageCollector.FindCounter("ValidateIgnoredSecurity").Value += 1
                            SecurityClear = False
                        End If
                    End If
                    ' Files in a non-adjustment group always proceed. For adjustment groups, an
                    ' earlier to-All answer is reused, automation behaves as No to All, and
                    ' otherwise the user is asked.
                    If SecurityClear Then
                        'Then determine if the user can process a workbook of an adjustment group
                        If Connection.Database.TableHandlers.BudgetGroup.FindByGuid(Item.File.BudgetGroupGuid).IsAdjustmentGroup Then
                            'Adjustment group
                            If IsAdjustmentWorkbooksOptionNoToAll Or IsAdjustmentWorkbooksOptionYesToAll Then
                                'Do last global answer
                                SentToAdjust = IsAdjustmentWorkbooksOptionYesToAll
                            ElseIf SytarelMain.IsAutomating Then
                                SentToAdjust = False
                                IsAdjustmentWorkbooksOptionNoToAll = True
                            Else
                                ' Return values 0 to 4 map to Yes, No, Yes to All, No to All and
                                ' Cancel. Cancel sets the flag and returns at once, skipping
                                ' CleanUp, the GC call and the per-workbook log, and it adds to no
                                ' counter.
                                Select Case SytarelMain.SafeMessageYesNoBothAllCancel(SytarelMain.oAgora.Translate("@WB_PROC_ADJ?", Item.File.Name), "", System.Drawing.SystemIcons.Question)
                                    Case 0
                                        'Yes
                                        SentToAdjust = True
                                    Case 1
                                        'No
                                        SentToAdjust = False
                                    Case 2
                                        'Yes to All
                                        SentToAdjust = True
                                        IsAdjustmentWorkbooksOptionYesToAll = True
                                    Case 3
                                        'No to All
                                        SentToAdjust = False
                                        IsAdjustmentWorkbooksOptionNoToAll = True
                                    Case 4
                                        'Cancel
                                        IsAdjustmentWorkbooksOptionCancelled = True
                                        Exit Sub
                                End Select
                            End If
                        Else
                            SentToAdjust = True
                        End If

                        If Not SentToAdjust Then
                            'The user has answered no to the adjustment workbook message box for this workbook or no to all

                            SytarelMain.MessageCollector.AddMessage(n.FullPath + " " +
                                SytarelMain.oAgora.Translate("@VALIDATE_IGNOR") + " (" +
                                   SytarelMain.oAgora.Translate("@WB_ADJ") + ")")
                            SytarelMain.MessageCollector.FindCounter("ValidateAdjustmentWorkbookIgnored").Value += 1

                        Else
                            'The user may validate the file

                            If PostTransferProcessingInitialisation Then
                                'Initialise the SYTAREL Post transfer details
                                SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "Before Connection primary")
                                ' ConnectionPrimarySet runs whether or not the initialisation
                                ' succeeded. A failed initialisation counts as a failure and sends
                                ' the flow to CleanUp through the Valid check.
                                PostTransferProcessingInitialisationOK = _
                                    Connection.GEM.Active.PostTransferProcessingInitialise(GroupItem)
                                SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
                                SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "After Connection primary")
                                If Not PostTransferProcessingInitialisationOK Then
                                    SytarelMain.MessageCollector.AddMessage(n.FullPath + " " +
                                    SytarelMain.oAgora.Translate("@ERROR") + " (" +
                                    SytarelMain.oAgora.Translate("@INIT_FAIL") + ")")
                                    SytarelMain.MessageCollector.FindCounter("ValidateFailure").Value += 1
                                    Valid = False
                                End If

                            End If
                            If Valid Then
                                SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "Before transfer")

                                ' GetTempFileName creates an empty file such as "x.tmp", and
                                ' appending ".gvvf" gives "x.tmp.gvvf". Later, ChangeExtension
                                ' with Nothing strips ".gvvf" and yields "x.tmp" again, which is
                                ' why both names are deleted.
                                ResultsFilename = Path.GetTempFileName()
                                ResultsFilename += ".gvvf"
                                ' Create the file to get a file lock
                                DebugStream = File.Create(ResultsFilename)
                                DebugStream.Close()

                                'Pass true so that the worksheets in the Workbook document part are validated
                                bResult = SytarelMain.oExcel.Transfer(_ConnectionClone, _
                                    Item, _
                                    True, _
                                    "", _
                                    FileName, _
                                    DateTransferred, _
                                    ResultsFilename)
                                ' Captures the file's current date first, so a failed validation
                                ' keeps the old DateValidated while the status becomes Failed.
                                EnumeratorDateValidated = Item.File.DateValidated
                                If bResult Then
                                    ' Even after a successful transfer, the validation counts as
                                    ' failed if its results file cannot be stored against the
                                    ' file's Guid.
                                    If Not Connection.Database.TableHandlers.WorkbookTransferValues.ValuesFileSafeUpdate(Item.File.Guid, ResultsFilename) Then
                                        EnumeratorStatus = VbmBudgetFileProcessingStatus.Failed
                                        SytarelMain.MessageCollector.AddMessage(n.FullPath + " " +
                                           SytarelMain.oAgora.Translate("@VALIDATE_FAIL") + " (" +
                                           SytarelMain.oAgora.Translate("@FILE_VALREADFL") + ")")
                                        SytarelMain.MessageCollector.FindCounter("ValidateFailure").Value += 1
                                    Else
                                        EnumeratorStatus = VbmBudgetFileProcessingStatus.Validated
                                        EnumeratorDateValidated = Connection.GetDateTime()
                                        SytarelMain.MessageCollector.AddMessage(n.FullPath + " " + SytarelMain.oAgora.Translate("@VALIDATE_SCCS"))
                                        SytarelMain.MessageCollector.FindCounter("ValidateSuccess").Value += 1
                                    End If
                                Else
                                    EnumeratorStatus = VbmBudgetFileProcessingStatus.Failed
                                    SytarelMain.MessageCollector.AddMessage(n.FullPath + " " + SytarelMain.oAgora.Translate("@VALIDATE_FAIL"))
                                    SytarelMain.MessageCollector.FindCounter("ValidateFailure").Value += 1
                                End If

                                ' The results file and the empty file GetTempFileName made are
                                ' deleted on both success and failure.
                                File.Delete(ResultsFilename)
                                File.Delete(Path.ChangeExtension(ResultsFilename, Nothing))

                                SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "After transfer")
                            End If
                            ' Only an initialisation failure leaves here. A failed transfer
                            ' carries on, so its Failed status and the workbook image are still
                            ' saved below.
                            If Not Valid Then GoTo CleanUp

                            SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "Before wait")

                            SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "After wait")

                            ' Get the name of the file and load it into the database

                            Dim FileImage As Byte() = SytarelMain.oNeedle.FileToByteArray(FileName)

                            ' The workbook file is read whole into memory and compressed with
                            ' Xceed QuickCompression before being stored on the workbook item.
                            FileImage = QuickCompression.Compress(FileImage)

                            Item.Workbook.FileImage = FileImage

                            'Update the status and date validated to the file and workbook table for the validated workbook

                            Item.File.ProcessingStatus = EnumeratorStatus
                            Item.File.DateValidated = EnumeratorDateValidated

                            '----- FENTENO -----

                            Try

                                ' The transaction is opened on the live connection. AndAlso stops
                                ' at the first system-record write that returns False, and that
                                ' outcome, like any exception, rolls everything back. Counters are
                                ' not changed here, so a workbook already counted as a success
                                ' stays counted after a rollback.
                                SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

                                ' Update the individual line
                                _ConnectionClone.Database.TableHandlers.BudgetFileWorkbookFile.Update(Item, VbmAuditMessageStyle.IsInvalid, True, Nothing)

                                ' Update the system records - worksheet, workbook, etc and write a synchronisation record
                                If Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) AndAlso _
                                    Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorkbook) AndAlso _
                                    Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorksheet) AndAlso _
                                    Connection.WriteSynchronisationRecord Then

                                    SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

                                Else

                                    SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
                                    SytarelMain.oAgora.Debug.Warning("Couldn't update workbook during final stages of Transfer", FileName)

                                End If

                            Catch

                                SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
                                SytarelMain.oAgora.Debug.Warning("Couldn't update workbook during final stages of Transfer", FileName)

                            End Try

                            '-------------------

                        End If
                    End If

                    'Clear the variables used in the processnode function
CleanUp:
                    ' CleanUp is reached through GoTo from the deleted-file, wrong-status and
                    ' initialisation-failure paths, as well as by falling through after
                    ' processing. A garbage collection is forced after each workbook.
                    SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "Before GC")

                    Item = Nothing

                    GC.Collect()

                Catch ex As Exception
                    ' Any exception raised while a workbook is being processed is recorded against
                    ' that leaf's path and counted as a failure; the walk then moves on to the
                    ' next node.
                    SytarelMain.MessageCollector.AddMessage(" -- " + n.FullPath + SytarelMain.oAgora.Translate("@WB_NOPROC") + " (" + SytarelMain.oAgora.Translate("@ERR_CRITCL_MSG") + ").")
                    SytarelMain.MessageCollector.FindCounter("ValidateFailure").Value += 1
                End Try
                SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "Processed workbook")
            End If
        Else
            For Loop1 As Int32 = 0 To n.Nodes.Count - 1
                DataProcessNode(CType(n.Nodes(Loop1), NeedleTreeNode))
                ' Checking the flag after each child lets a Cancel from a deep leaf unwind every
                ' level of the recursion without processing more nodes.
                If IsAdjustmentWorkbooksOptionCancelled Then Exit Sub
            Next
        End If

        SytarelMain.oAgora.Debug.Log("Validation ProcessNode", "End")

    End Sub

    Private Sub cmdCancel_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) Handles cmdCancel.Click

        Me.Close()

    End Sub

    Private Sub cmdOk_Click(
        ByVal sender As System.Object,
        ByVal e As System.EventArgs) Handles cmdOk.Click

        ' Window metrics are saved whatever DataProcess returns.
        DataProcess()

        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        ' Next test that the Connection is still up to date
        If Not Me.Connection.EnsureDisplayIsUpToDate Then

            Abort()

        Else

            Me.Close()

        End If

    End Sub

    ''' <summary>
    ''' While this flag is set, any nested BeforeExpand event returns at once without calling Expand
    ''' and without cancelling the expansion.
    ''' </summary>
    Dim l As Boolean ' Stop possibility of recursion. 
    Private Sub tvTransferItem_BeforeExpand(
        ByVal sender As Object,
        ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvTransferItem.BeforeExpand
        If l Then Exit Sub
        l = True
        Dim Requery As Boolean
        With CType(e.Node, TreeNodeExtender)
            ' Expand reports whether the node may open. Requery signals that the node's children
            ' must be rebuilt with Synchronise; a refusal cancels the expansion so the expand icon
            ' goes.
            If .ConsoleTreeItemGet.Expand(Requery, Nothing) Then
                e.Cancel = False
                If Requery Then
                    .Synchronise()
                End If
            Else
                e.Cancel = True 'Remove expand icon
            End If
        End With
        l = False
    End Sub

    Private Sub HelpClick(ByVal sender As Object, ByVal e As EventArgs)
        SytarelMain.oAgora.HelpDisplay("SYTAREL:ValidationManager")
    End Sub

    Private Sub tvTransferItem_MouseDown(
        ByVal sender As System.Object,
        ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvTransferItem.MouseDown
        ' **** Subroutine stops the display of the context menu as a result of a mouse down
        ' event over a node.
        Try
            ' Only right clicks are handled. A click on empty space gives no node, and the
            ' resulting exception is swallowed. Clearing ContextMenuStrip stays in effect on that
            ' node afterwards.
            If e.Button = MouseButtons.Right Then
                ' Determine which node has been clicked and remove its context menu
                Dim f As NeedleTreeNode = CType(CType(sender, NeedleTreeView).HitTest(e.X, e.Y).Node, NeedleTreeNode)
                f.ContextMenuStrip = Nothing
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Show raises Load, which runs Synchronise and ticks the automation node. Automate returns
    ''' False if that node was not found, otherwise it returns the result of DataProcess, and the
    ''' Finally block closes the form in every case.
    ''' </summary>
    Public Function Automate() As Boolean

        Try

            Me.Show()
            If _IsAutomationError Then
                Return False
            End If
            Return DataProcess()

        Finally

            Me.Close()

        End Try

    End Function

    ''' <summary>
    ''' Depth-first search that returns the first match. Children whose SytarelBudgetObject cannot be
    ''' built are not matched through a failed constructor; the exception is swallowed.
    ''' </summary>
    Private Function FindNodeByGuid(StartNode As TreeNode, Guid As String) As TreeNode

        For Each Child As TreeNode In StartNode.Nodes
            Dim Item As SytarelBudgetObject = Nothing
            Try
                Item = New SytarelBudgetObject(CType(Child, TreeNodeExtender).ConsoleTreeItemGet)
            Catch ex As Exception
            End Try
            If Item.Guid = Guid Then
                Return Child
            Else

                Dim ReturnedNode As TreeNode = FindNodeByGuid(Child, Guid)

                If ReturnedNode IsNot Nothing Then
                    Return ReturnedNode
                End If
            End If
        Next
        ' No descendant matched; Synchronise then logs the missing guid and sets
        ' _IsAutomationError.
        Return Nothing

    End Function
End Class
