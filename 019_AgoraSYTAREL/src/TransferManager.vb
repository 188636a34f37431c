' Shows one connection's budget tree with check boxes, lets the user tick workbooks, and transfers
' each ticked workbook, then reports the results. GetForm creates the form; on Load,
' InitialiseForm and Synchronise build the tree, grey out branches with no workbook, and preselect
' the console's node or the automation target. OK calls DataProcess, which counts the ticked
' leaves for the progress bar and walks the tree through DataProcessNode. DataProcessNode runs
' each workbook through a status check, a security check, an adjustment prompt, optional GEM
' post-transfer steps, the Excel transfer, value checks and a database write in one transaction.
' The adjustment answers and EnumeratorStatus are fields, so they carry over from one workbook to
' the next.
Option Strict On
Imports Agora.Needle

Partial Public Class TransferManager
    ''' <summary>
    ''' Set once in the constructor from the Clone of the ConnectionData entry. Besides the uses
    ''' named on Connection, the final BudgetFile update in DataProcessNode goes through this copy's
    ''' Database.
    ''' </summary>
    Private _ConnectionClone As TreeItemConnection
    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
        ' CType on the Clone result needs the entry to clone into a TreeItemConnection; any other
        ' type makes construction throw InvalidCastException.
        _ConnectionClone = CType(SytarelMain.ConnectionData(ConnectionIndex).Clone, TreeItemConnection)
    End Sub

    ''' <summary>
    ''' Index into SytarelMain.ConnectionData, read again by Connection on every access.
    ''' </summary>
    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' Passed to WindowMetrics.LoadToForm when the form loads and to SaveFromForm after OK, so the
    ''' layout is restored and saved through the same detail.
    ''' </summary>
    Private _WindowMetrics As WindowMetricDetail
    ''' <summary>
    ''' Root of tvTransferItem, built from _ConnectionClone in Synchronise. The preselection logic
    ''' compares console paths against its Text and FullPath.
    ''' </summary>
    Private myRootNode As Console.TreeNodeExtender
    ''' <summary>
    ''' Built anew by each DataProcess run. DataProcessNode reads Items(0) as the workbook-name
    ''' message and Items(1) as the progress bar, so the AddItem order in DataProcess must stay the
    ''' same.
    ''' </summary>
    Private TransferStatusBar As GenericStatusBarData
    Private frmStatus As GenericStatusBar
    Private EnumeratorGuid As String
    ''' <summary>
    ''' Outcome written to each workbook's ProcessingStatus in the final update. Set to Transferred
    ''' or Failed per workbook.
    ''' </summary>
    Private EnumeratorStatus As VbmBudgetFileProcessingStatus
    ''' <summary>
    ''' Stamp copied to DateTransferred only when a workbook's transfer is allowed.
    ''' </summary>
    Private EnumeratorDateTransferred As DateTime
    ''' <summary>
    ''' Shared reference to the latest form. Each GetForm replaces it and Form_Closed clears it.
    ''' </summary>
    Private Shared _Instance As TransferManager
    Private _IsAborting As Boolean
    ''' <summary>
    ''' The three adjustment-workbook flags belong to the form instance, so one "to all" answer
    ''' covers every later adjustment workbook in the walk. Cancelled stops the loops in DataProcess
    ''' and DataProcessNode.
    ''' </summary>
    Private IsAdjustmentWorkbooksOptionYesToAll As Boolean
    Private IsAdjustmentWorkbooksOptionNoToAll As Boolean
    Private IsAdjustmentWorkbooksOptionCancelled As Boolean
    ''' <summary>
    ''' Set by Synchronise when the automation task's object is not in the tree. Automate then
    ''' returns False without transferring.
    ''' </summary>
    Private _IsAutomationError As Boolean
    ''' <summary>
    ''' Builds a fresh form on every call and records it as the shared instance. The caller shows
    ''' it.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As TransferManager
        _Instance = New TransferManager(ConnectionIndex)
        Return _Instance
    End Function

    ''' <summary>
    ''' Sets _IsAborting and then closes, which runs Form_Closed.
    ''' </summary>
    Public Sub Abort()
        _IsAborting = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tells the connection's TransferManager form controller that the form has closed, drops the
    ''' shared reference and disposes the form, in that order.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Connection.FormControllers.TransferManager.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Looked up in SytarelMain.ConnectionData by _ConnectionIndex on every access. It is used for
    ''' database work, while titles, the tree and the Excel transfer use _ConnectionClone.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' Returns the live entry, not the clone, so database work sees any later change to
            ' ConnectionData at this index.
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    ''' <summary>
    ''' Translation and restored window metrics come first, then Synchronise builds the tree.
    ''' Synchronise also closes the console status form it used.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialiseForm()
        Synchronise()
    End Sub

    Private Sub InitialiseForm()
        SytarelMain.oAgora.FormTranslate(Me)
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
    End Sub

    ''' <summary>
    ''' Sets the icon and title, then builds and marks the tree inside BeginUpdate/EndUpdate. Next
    ''' it ticks either the automation target or a node matching the console selection.
    ''' </summary>
    Private Sub Synchronise()
        Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage Transfer")
        Me.Text = SytarelMain.oAgora.Translate("@TRANSFER_MAN") & " [" & _ConnectionClone.Text & "]"
        lblInstruction.Text = SytarelMain.oAgora.Translate("@WB_SELECT%", "@BGT_TRANSFER")
        ' The console status form shows this message while the tree is built. It is closed at the
        ' end of this method, after EndUpdate.
        SytarelMain.oConsole.StatusForm.Message = SytarelMain.oAgora.Translate("@DISPLAY_UPDATE")
        Try
            ' The Finally pairs EndUpdate with this call, so drawing resumes even when building
            ' the tree throws.
            tvTransferItem.BeginUpdate()
            tvTransferItem.Initialise()
            tvTransferItem.Nodes.Clear()
            myRootNode = New Console.TreeNodeExtender(_ConnectionClone)
            tvTransferItem.Nodes.Add(myRootNode)
            ' ExpandAll raises BeforeExpand for each node, so each item's Expand runs through
            ' tvTransferItem_BeforeExpand before AddCheckBoxes walks the children.
            myRootNode.ExpandAll()
            AddCheckBoxes(myRootNode)

            If SytarelMain.IsAutomating Then
                ' The search compares against the root's descendants only. A miss returns Nothing,
                ' and DirectCast passes Nothing through to the check below.
                Dim n As NeedleTreeNode = DirectCast(FindNodeByGuid(myRootNode, SytarelMain.AutomationTask.ObjectGuid), NeedleTreeNode)
                If n Is Nothing Then
                    ' A missing target is logged and flagged here instead of thrown, so Automate
                    ' can return False cleanly.
                    SytarelMain.AutomationLog.Add("Can't find object " & SytarelMain.AutomationTask.ObjectGuid)
                    _IsAutomationError = True
                Else
                    n.Checked = True
                End If
            Else
                'Preselect a single node if one is selected in the console
                Dim SytarelBudgetObjectNode As Console.TreeNodeExtender = SytarelMain.oConsole.GetSelectedNode
                ' Without a console selection nothing is preselected and the user ticks nodes by
                ' hand.
                If Not SytarelBudgetObjectNode Is Nothing Then
                    Dim CurrentHelperPath As String
                    Dim HelperPath As String
                    ' Default: the last segment of the console node's path. It is kept when no
                    ' segment matches the root's text.
                    CurrentHelperPath = SytarelBudgetObjectNode.FullPath.Substring(SytarelBudgetObjectNode.FullPath.LastIndexOf("\"c) + 1) 'Temp value
                    Try
                        ' Builds the console path one segment at a time until a segment equals the
                        ' root's text, then keeps what follows. For example, "Server\Conn A\Budget
                        ' 1\Book" with root "Conn A" gives "Budget 1\Book".
                        Dim pathArray() As String = SytarelBudgetObjectNode.FullPath.Split("\"c)
                        HelperPath = ""
                        For x As Integer = 0 To pathArray.Length - 1
                            HelperPath += pathArray(x) & "\"
                            If pathArray(x) = myRootNode.Text Then
                                CurrentHelperPath = SytarelBudgetObjectNode.FullPath.Substring(HelperPath.Length)
                                Exit For
                            End If
                        Next
                    Catch ex As Exception
                        ' Reached when the console node is the connection itself. For "Server\Conn
                        ' A", HelperPath becomes "Server\Conn A\" (14 characters), and
                        ' Substring(14) on the 13-character path throws. The fallback gives "Conn
                        ' A", which the next test matches to the root.
                        CurrentHelperPath = SytarelBudgetObjectNode.FullPath.Substring(SytarelBudgetObjectNode.FullPath.LastIndexOf("\"c) + 1)
                    End Try
                    ' A root node's FullPath is its own Text, so this is true when the console
                    ' selection resolves to the connection node.
                    If myRootNode.FullPath = CurrentHelperPath Then
                        myRootNode.Checked = True
                    Else
                        Try
                            ' Finds the node by its path below the root, then takes the sibling at
                            ' the console node's Index under that node's parent. This relies on
                            ' both trees keeping the same child order. A failed lookup throws on
                            ' Parent and is swallowed, leaving nothing ticked.
                            Dim n As NeedleTreeNode = DirectCast(SytarelMain.oNeedle.FormsControlFunctions.FindNode(myRootNode, CurrentHelperPath).Parent.Nodes(SytarelBudgetObjectNode.Index), NeedleTreeNode)
                            If Not n Is Nothing Then
                                n.Checked = True
                                n.EnsureVisible()
                            End If
                        Catch ex As Exception

                        End Try
                    End If
                End If
            End If

        Finally
            tvTransferItem.EndUpdate()
        End Try
        SytarelMain.oConsole.StatusForm.Close()
    End Sub

    ''' <summary>
    ''' Walks the whole subtree. Nodes with a workbook somewhere below get an interactive check box;
    ''' the rest are greyed and collapsed, but their children are still visited.
    ''' </summary>
    Private Sub AddCheckBoxes(ByVal n As NeedleTreeNode)
        If ContainsAtLeastOneWorkbook(n) Then
            n.IsCheckBoxInteractive = True
        Else
            n.ForeColor = Color.Gray
            n.Collapse(False)
        End If
        If n.Nodes.Count <> 0 Then
            For i As Integer = 0 To n.Nodes.Count - 1
                AddCheckBoxes(DirectCast(n.Nodes(i), NeedleTreeNode))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Caches the answer in n.Tag, where Nothing means not yet computed. Because AddCheckBoxes asks
    ''' again at every level, the cache keeps repeated subtree scans from multiplying. CBool needs
    ''' Tag to hold only Nothing or a Boolean on these nodes.
    ''' </summary>
    Private Function ContainsAtLeastOneWorkbook(ByVal n As NeedleTreeNode) As Boolean
        ' Every node in this tree must be a Console.TreeNodeExtender, or the DirectCast throws.
        Dim cti As Console.ConsoleTreeItem = DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet
        If n.Tag Is Nothing Then
            ' Container items are true when any child is true. The loop stops at the first child
            ' that contains a workbook.
            If TypeOf cti Is TreeItemConnection Or TypeOf cti Is TreeItemBudget Or TypeOf cti Is TreeItemGroup Then
                For i As Integer = 0 To n.Nodes.Count - 1
                    If ContainsAtLeastOneWorkbook(DirectCast(n.Nodes(i), NeedleTreeNode)) Then
                        n.Tag = True
                        Return True
                    End If
                Next
                n.Tag = False
                Return False
            ElseIf TypeOf cti Is TreeItemFileWorkbook Then
                n.Tag = True
                Return True
            Else
                ' Other item types return False without caching, so they are evaluated again on
                ' each call.
                Return False
            End If
        Else
            Return CBool(n.Tag)
        End If
    End Function

    ''' <summary>
    ''' Returns False before any work when Excel is not ready or the definition send is refused.
    ''' Otherwise it runs the whole transfer, reports it and returns True, even when some workbooks
    ''' fail or the user cancels.
    ''' </summary>
    Private Function DataProcess() As Boolean
        If Not SytarelMain.oExcel.IsExcelReady Then Return False

        Dim ProcessName As String = ""
        ' ProcessName is filled in by the call. When it stays empty a generic denial is shown;
        ' otherwise the denial names that process.
        If Not Connection.GEM.Active.IsDataSendDefinitionAllowed(ProcessName) Then
            If ProcessName = "" Then
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@ACCESS_DEN") & vbNewLine & SytarelMain.oAgora.Translate("@DEFINITION"), SytarelMain.oAgora.Translate("@DATASEND"), MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
            Else
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@ACCESS_DEN") & vbNewLine & SytarelMain.oAgora.Translate("@DEFINITION%", ProcessName), SytarelMain.oAgora.Translate("@DATASEND"), MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
            End If
            Return False
        End If

        ' A new collector replaces the shared one on each run. Every counter later fetched by name
        ' with FindCounter must be added here first.
        SytarelMain.MessageCollector = New MessageCollector
        SytarelMain.MessageCollector.AddCounter("TransferSuccess")
        SytarelMain.MessageCollector.AddCounter("TransferFailure")
        SytarelMain.MessageCollector.AddCounter("TransferIgnoredStatus")
        SytarelMain.MessageCollector.AddCounter("TransferIgnoredSecurity")
        SytarelMain.MessageCollector.AddCounter("TransferWarning")
        SytarelMain.MessageCollector.AddCounter("WorkbookCount")
        SytarelMain.MessageCollector.AddCounter("TransferAdjustmentWorkbookIgnored")
        SytarelMain.MessageCollector.AddCounter("TransferCancelled")

        ' First pass over the tree: only counts the ticked workbook leaves, so the progress bar
        ' maximum is known before any transfer starts.
        For i As Integer = 0 To Me.tvTransferItem.Nodes.Count - 1
            DataProcessCountSelectedWorkbooks(Me.tvTransferItem.Nodes(i))
        Next
        TransferStatusBar = New GenericStatusBarData(SytarelMain.oAgora.Translate("@TRANSFERING", "@WORKBOOK"))
        Dim wb As GenericStatusBarDataItem = TransferStatusBar.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Message))
        Dim tot As GenericStatusBarDataItem = TransferStatusBar.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.ProgressBar))
        tot.Maximum = SytarelMain.MessageCollector.FindCounter("WorkbookCount").Value
        frmStatus = New GenericStatusBar()
        frmStatus.AddStatusBarData(TransferStatusBar)
        ' Second pass does the transfers. The check after each top-level node stops the walk once
        ' Cancel is chosen at an adjustment prompt.
        For i As Integer = 0 To Me.tvTransferItem.Nodes.Count - 1
            DataProcessNode(Me.tvTransferItem.Nodes(i))
            If IsAdjustmentWorkbooksOptionCancelled Then Exit For
        Next i
        frmStatus.Close()
        TransferStatusBar = Nothing
        ' Summary lines go after the per-workbook messages. The adjustment-ignored and cancelled
        ' lines appear only when their counters are non-zero.
        SytarelMain.MessageCollector.AddMessage("")
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMTRNS", SytarelMain.MessageCollector.FindCounter("TransferSuccess").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WARN_NUMREP", SytarelMain.MessageCollector.FindCounter("TransferWarning").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMTRNSFAIL", SytarelMain.MessageCollector.FindCounter("TransferFailure").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMIGNRSTAT", SytarelMain.MessageCollector.FindCounter("TransferIgnoredStatus").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMIGNORSEC", SytarelMain.MessageCollector.FindCounter("TransferIgnoredSecurity").Value.ToString))
        If SytarelMain.MessageCollector.FindCounter("TransferAdjustmentWorkbookIgnored").Value <> 0 Then SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMIGNORADJ", SytarelMain.MessageCollector.FindCounter("TransferAdjustmentWorkbookIgnored").Value.ToString))
        If SytarelMain.MessageCollector.FindCounter("TransferCancelled").Value <> 0 Then SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMCANCEL", SytarelMain.MessageCollector.FindCounter("TransferCancelled").Value.ToString))
        If IsAdjustmentWorkbooksOptionCancelled Then
            SytarelMain.MessageCollector.AddMessage("")
            SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"))
        End If
        ' Under automation the messages go to the automation log. Otherwise a report window opens,
        ' with its layout stored under a key that includes the connection's
        ' AlchemyConnectionIndex.
        If SytarelMain.IsAutomating Then
            SytarelMain.AutomationLog.AddRange(SytarelMain.MessageCollector.ToList)
        Else
            Dim wm As WindowMetricDetail = New WindowMetricDetail("SYTAREL", "wmTransferReport" & _ConnectionClone.AlchemyConnectionIndex.ToString)
            SytarelMain.MessageCollector.Report(SytarelMain.oAgora.Translate("@TRANSFER_REPT"), wm, AddressOf HelpClick)
        End If
        ' Runs after every completed pass, including a cancelled one, then refreshes the console
        ' tree.
        Connection.WriteSynchronisationRecord()
        SytarelMain.oConsole.TreeUpdate()
        Return True
    End Function

    ''' <summary>
    ''' Counts ticked leaves only. A ticked node with children adds nothing itself; its leaves are
    ''' visited instead.
    ''' </summary>
    Private Sub DataProcessCountSelectedWorkbooks(ByVal n As NeedleTreeNode)
        If n.Nodes.Count = 0 Then
            If n.Checked Then
                Try
                    ' The cast chain acts only as a test that the leaf is a workbook item. Leaves
                    ' that fail it are skipped quietly and not counted.
                    Dim wb As VbmBudgetFileItemHelperWorkbook = DirectCast(DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                    With SytarelMain.MessageCollector.FindCounter("WorkbookCount")
                        .Value += 1
                    End With
                Catch ex As Exception
                End Try
            End If
        Else
            For i As Integer = 0 To n.Nodes.Count - 1
                DataProcessCountSelectedWorkbooks(DirectCast(n.Nodes(i), NeedleTreeNode))
            Next i
        End If
    End Sub

    Private Sub DataProcessNode(ByVal n As NeedleTreeNode)
        ' Fetched by position, matching the order in which DataProcess added the message item and
        ' the progress item.
        Dim wbsi As GenericStatusBarDataItem = CType(Me.TransferStatusBar.Items(0), GenericStatusBarDataItem)
        Dim tot As GenericStatusBarDataItem = CType(Me.TransferStatusBar.Items(1), GenericStatusBarDataItem)
        ' Same walk as the counting pass, so the progress value ends at the counted maximum unless
        ' the walk is cancelled early.
        If n.Nodes.Count = 0 Then
            If n.Checked Then
                'LoadWorkbook
                Try
                    SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Starting a workbook")
                    Dim cti As Console.ConsoleTreeItem = DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet
                    Dim wb As VbmBudgetFileItemHelperWorkbook = DirectCast(cti, TreeItemFileWorkbook).Item
                    ' Snapshot taken before any change. It is passed with wb to Auditing.LogUpdate
                    ' as the before and after pair.
                    Dim wbbak As VbmBudgetFileItemHelperWorkbook = CType(wb.Clone(), VbmBudgetFileItemHelperWorkbook)
                    Dim IsTransferPassed As Boolean
                    Dim IsTransferAllowed As Boolean
                    Dim DateTransferred As DateTime
                    Dim ch As IO.FileStream
                    Dim IsTransferCancelled As Boolean
                    Dim UpdateWorkbook As Boolean

                    wbsi.Text = wb.File.Name
                    ' Progress advances before any check, so ignored, failed and cancelled
                    ' workbooks all move the bar.
                    tot.Value += 1
                    Me.frmStatus.Show()

                    ' The file row is looked up again by FileGuid. If it is gone, the workbook is
                    ' counted as a failure and nothing else is tried.
                    If Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(wb.File.FileGuid) Is Nothing Then
                        SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@VALIDATE_FAIL") & " (" & SytarelMain.oAgora.Translate("@DELETE_BYOTHER") & ")")
                        SytarelMain.MessageCollector.FindCounter("TransferFailure").Value += 1
                    Else
                        ' Only Ready and Validated files go further. Any other status is reported
                        ' by name in the Else branch and counted as ignored for status.
                        If wb.File.ProcessingStatus = VbmBudgetFileProcessingStatus.Ready Or wb.File.ProcessingStatus = VbmBudgetFileProcessingStatus.Validated Then
                            Dim ProcessName As String = ""
                            Dim SytarelExtensionModuleProfileDetail As SytarelExtensionModuleProfileDetail = Nothing
                            Dim Profile As VbmProfileItem = Nothing
                            Dim temporarybackupfilename As String = ""
                            Dim Values As New ArrayList
                            Dim PrimaryWorkbookFullPath As String = ""
                            Dim IsStransferValueTooOld As Boolean = False
                            Dim IsAdjustmentWorkbook As Boolean = False
                            Dim IsIgnoredWorkbook As Boolean
                            Dim GemIsAssumedFalse As Boolean
                            Dim User As VbmUser = Nothing
                            Dim BudgetUser As VbmBudgetUser = Nothing

                            ' The profile, extension detail, current user and budget-user rows are
                            ' read inside one transaction. On any exception it rolls back, and
                            ' those variables keep whatever was set before the failure.
                            Try
                                SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
                                IsTransferPassed = True
                                ' True when the transfer style is SytarelExtensionModule. It gates
                                ' every GEM post-transfer step below.
                                GemIsAssumedFalse = Connection.FentenoConfiguration.TransferStyleCurrent = FentenoConfigurationTransferStyle.SytarelExtensionModule
                                SytarelExtensionModuleProfileDetail = Connection.Database.TableHandlers.ProfileExtend.GetDetail(wb.File.ProfileGuid, Connection.FentenoProductCode)
                                Profile = Connection.Database.TableHandlers.Profile.FindByGuid(wb.File.ProfileGuid)
                                ' Starts True; the security checks below set it False to skip the
                                ' workbook. Only when it stays True does processing continue.
                                IsIgnoredWorkbook = True
                                User = Connection.Filter.CurrentUser
                                BudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(User.UserId, wb.File.Guid)
                                SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
                            Catch
                                SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
                            End Try

                            ' Users whose profile grants the generic super-user access skip both
                            ' budget-user checks.
                            If SytarelMain.oAgora.User.ProfileGrantsAccessTo(User.UserName, Agora.Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) = False Then
                                If BudgetUser Is Nothing Then
                                    SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_IGNOR") & " (" & SytarelMain.oAgora.Translate("@USER_NOACBUD") & ")")
                                    SytarelMain.MessageCollector.FindCounter("TransferIgnoredSecurity").Value += 1
                                    IsIgnoredWorkbook = False
                                Else
                                    ' The WorkbookTransfer flag must be set in the budget user's
                                    ' Permissions. Otherwise the workbook is ignored for security.
                                    If (BudgetUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookTransfer) = 0 Then '1024 is the user security code for transfer ability
                                        SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_IGNOR") & " (" & SytarelMain.oAgora.Translate("@SEC_PERM_NOPRC") & ")")
                                        SytarelMain.MessageCollector.FindCounter("TransferIgnoredSecurity").Value += 1
                                        IsIgnoredWorkbook = False
                                    End If
                                End If
                            End If
                            If IsIgnoredWorkbook Then
                                ' Whether the workbook belongs to an adjustment group decides
                                ' whether the user is asked before transfer.
                                IsAdjustmentWorkbook = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(wb.File.BudgetGroupGuid).IsAdjustmentGroup
                                If IsAdjustmentWorkbook Then
                                    ' A previous "to all" answer is reused without prompting.
                                    ' IsStransferValueTooOld acts as the proceed flag here: True
                                    ' means transfer.
                                    If IsAdjustmentWorkbooksOptionNoToAll Or IsAdjustmentWorkbooksOptionYesToAll Then
                                        IsStransferValueTooOld = IsAdjustmentWorkbooksOptionYesToAll
                                    Else
                                        If SytarelMain.IsAutomating Then
                                            ' Automation never prompts. The first adjustment
                                            ' workbook is skipped and NoToAll is set, so later
                                            ' ones are skipped the same way.
                                            IsStransferValueTooOld = False
                                            IsAdjustmentWorkbooksOptionNoToAll = True
                                        Else
                                            ' Answer codes: 0 yes, 1 no, 2 yes to all, 3 no to
                                            ' all, 4 cancel. Any other value leaves the proceed
                                            ' flag False, so the workbook is ignored as an
                                            ' adjustment.
                                            Select Case SytarelMain.SafeMessageYesNoBothAllCancel(SytarelMain.oAgora.Translate("@WB_PROC_ADJ?", wb.File.Name), "", System.Drawing.SystemIcons.Question)
                                                Case 0
                                                    IsStransferValueTooOld = True
                                                Case 1
                                                    IsStransferValueTooOld = False
                                                Case 2
                                                    IsStransferValueTooOld = True
                                                    IsAdjustmentWorkbooksOptionYesToAll = True
                                                Case 3
                                                    IsStransferValueTooOld = False
                                                    IsAdjustmentWorkbooksOptionNoToAll = True
                                                Case 4
                                                    IsAdjustmentWorkbooksOptionCancelled = True
                                                    ' Leaves before any count or message is recorded for
                                                    ' this workbook. The Cancelled flag then stops the
                                                    ' loops in the callers.
                                                    Exit Sub
                                            End Select
                                        End If
                                    End If
                                    If Not IsStransferValueTooOld Then
                                        SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_IGNOR") & " (" & SytarelMain.oAgora.Translate("@WB_ADJ") & ")")
                                        SytarelMain.MessageCollector.FindCounter("TransferAdjustmentWorkbookIgnored").Value += 1
                                    End If
                                Else
                                    ' Workbooks outside adjustment groups always proceed.
                                    IsStransferValueTooOld = True 'Not an adjustment group
                                End If
                                If IsStransferValueTooOld Then
                                    If GemIsAssumedFalse Then
                                        SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "GEM ProcessingRequried Start")
                                        ' GEM setup runs in two steps, initialise with the profile
                                        ' and then create the temporary table. A failure in either
                                        ' step clears IsTransferPassed, so the Excel step is
                                        ' skipped and the workbook ends as failed.
                                        ' ConnectionPrimarySet follows every GEM call in this
                                        ' method.
                                        Dim PostTransferProcessingInitialise As Boolean = Connection.GEM.Active.PostTransferProcessingInitialise(Profile)
                                        SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
                                        SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "GEM ProcessingRequried after primary set")
                                        If Not PostTransferProcessingInitialise Then
                                            SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@ERROR") & " (" & SytarelMain.oAgora.Translate("@INIT_FAIL") & ")")
                                            IsTransferPassed = False
                                        End If
                                        If IsTransferPassed Then
                                            SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Transfer Allowed Start")
                                            ' The returned process name is needed later by
                                            ' PostTransferProcessingStart. An empty name counts as
                                            ' a failure to create the table.
                                            ProcessName = Connection.GEM.Active.PostTransferProcessingCreateTemporaryTable()
                                            SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
                                            SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Transfer Allowed after primary set")
                                            If ProcessName = "" Then
                                                SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@ERROR") & " (" & SytarelMain.oAgora.Translate("@TEMP_TABLECRER") & ")")
                                                IsTransferPassed = False
                                            End If
                                        End If
                                    End If
                                    SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Transfer Before")
                                    If IsTransferPassed Then
                                        ' Ready files are read from Excel now. Validated files
                                        ' reuse the values already stored for the file and are
                                        ' taken as allowed.
                                        If wb.File.ProcessingStatus = VbmBudgetFileProcessingStatus.Ready Then
                                            ' GetTempFileName creates an empty temp file.
                                            ' Appending ".gvvf" gives a second name, which is
                                            ' created empty and closed so that Transfer receives a
                                            ' file that already exists.
                                            temporarybackupfilename = IO.Path.GetTempFileName
                                            temporarybackupfilename &= ".gvvf"
                                            ch = IO.File.Create(temporarybackupfilename)
                                            ch.Close()
                                            IsTransferAllowed = SytarelMain.oExcel.Transfer(_ConnectionClone, wb, True, "", PrimaryWorkbookFullPath, DateTransferred, temporarybackupfilename)
                                            If IsTransferAllowed Then
                                                ' The values file is stored against the file Guid
                                                ' and then read back, so the Ready and Validated
                                                ' paths both validate values as held in the
                                                ' database.
                                                If Not Connection.Database.TableHandlers.WorkbookTransferValues.ValuesFileSafeUpdate(wb.File.Guid, temporarybackupfilename) Then
                                                    EnumeratorStatus = VbmBudgetFileProcessingStatus.Failed
                                                    SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@ERROR") & " (" & SytarelMain.oAgora.Translate("@FILE_VALREADFL") & ")")
                                                    IsTransferAllowed = False
                                                Else
                                                    Values = Connection.Database.TableHandlers.WorkbookTransferValues.RestoreValuesFile(wb.File.Guid)
                                                End If
                                            End If
                                            Try
                                                IO.File.Delete(temporarybackupfilename)
                                                ' ChangeExtension with Nothing strips ".gvvf" and
                                                ' gives back the GetTempFileName file;
                                                ' "tmp1A.tmp.gvvf" becomes "tmp1A.tmp". Both temp
                                                ' files go, and delete errors are ignored.
                                                IO.File.Delete(IO.Path.ChangeExtension(temporarybackupfilename, Nothing))
                                            Catch
                                            End Try
                                            ' For Ready files the validation date is stamped
                                            ' whether or not the transfer was allowed.
                                            wb.File.DateValidated = Connection.GetDateTime
                                        Else
                                            Values = Connection.Database.TableHandlers.WorkbookTransferValues.RestoreValuesFile(wb.File.Guid)
                                            IsTransferAllowed = True
                                        End If
                                    End If
                                    SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Transfer After")
                                    ' With an empty values list both validation and GEM start are
                                    ' skipped, and the outcome rests on IsTransferAllowed alone.
                                    If Values.Count <> 0 Then
                                        If IsTransferAllowed Then
                                            ' ValidateValues returns False only when the user
                                            ' refuses the adjustment count prompt. That marks the
                                            ' workbook as cancelled, not failed.
                                            If Not Me.ValidateValues(Values, n.FullPath, wb.File.Guid, IsAdjustmentWorkbook) Then
                                                IsTransferCancelled = True
                                            End If
                                            If GemIsAssumedFalse And Not IsTransferCancelled Then
                                                SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Transfer Successful Start")
                                                ' Values is the same ArrayList that ValidateValues
                                                ' trimmed in place, so GEM receives the values
                                                ' without their header items.
                                                Dim PostTransferProcessingStart As Boolean = Connection.GEM.Active.PostTransferProcessingStart(ProcessName, wb, SytarelMain.User.UserName, Profile, SytarelExtensionModuleProfileDetail, wb(Connection), Values)
                                                SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
                                                SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Transfer Successful After primary set")
                                                If Not PostTransferProcessingStart Then
                                                    SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@ERROR") & " (" & SytarelMain.oAgora.Translate("@TRANS_PSTFAIL") & ")")
                                                    IsTransferAllowed = False
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' The drop is attempted whenever the GEM path is active, even
                                    ' after an earlier GEM step failed. A failed drop only adds a
                                    ' warning; it does not change the outcome.
                                    If GemIsAssumedFalse Then
                                        SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Remove temp tables Start")
                                        Dim ErrorList As List(Of String) = Nothing
                                        Dim IsTemporaryTableDropped As Boolean = Connection.GEM.Active.PostTransferProcessingDropTemporaryTable(ErrorList)
                                        SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
                                        SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Remove temp tables After primary set")
                                        If Not IsTemporaryTableDropped Then
                                            SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@WARNING") & " (" & SytarelMain.oAgora.Translate("@TEMP_TABLEDRER") & ")")
                                            SytarelMain.MessageCollector.FindCounter("TransferWarning").Value += 1
                                            SytarelMain.oAgora.Debug.Log("Can't remove temporary tables", ErrorList.ToArray)
                                        End If
                                    End If
                                    ' Three outcomes: cancelled, transferred or failed. Each has
                                    ' its own message and counter.
                                    If IsTransferCancelled Then
                                        SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_CNCL"))
                                        SytarelMain.MessageCollector.FindCounter("TransferCancelled").Value += 1
                                    Else
                                        If IsTransferAllowed Then
                                            EnumeratorStatus = VbmBudgetFileProcessingStatus.Transferred
                                            EnumeratorDateTransferred = Connection.GetDateTime
                                            SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_SCCS"))
                                            SytarelMain.MessageCollector.FindCounter("TransferSuccess").Value += 1
                                        Else
                                            EnumeratorStatus = VbmBudgetFileProcessingStatus.Failed
                                            SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_FAIL"))
                                            SytarelMain.MessageCollector.FindCounter("TransferFailure").Value += 1
                                        End If
                                    End If
                                    SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Waiting for save to finish before")
                                    Try
                                        Dim image() As Byte
                                        ' When Transfer reported a saved workbook path, the file
                                        ' is read, compressed with Xceed QuickCompression and
                                        ' stored as the workbook image. Any error here leaves
                                        ' UpdateWorkbook False, so only the file row is written.
                                        If PrimaryWorkbookFullPath <> "" Then
                                            image = SytarelMain.oNeedle.FileToByteArray(PrimaryWorkbookFullPath)
                                            image = Xceed.Compression.QuickCompression.Compress(image)
                                            wb.Workbook.FileImage = image
                                            UpdateWorkbook = True
                                        End If
                                    Catch
                                    End Try
                                    If Not IsTransferCancelled Then
                                        ' These fields were set earlier in this pass. Being
                                        ' fields, they keep their value from one workbook to the
                                        ' next, so a failed workbook keeps its own transferred date.
                                        wb.File.ProcessingStatus = EnumeratorStatus
                                        If IsTransferAllowed Then wb.File.DateTransferred = EnumeratorDateTransferred
                                        Dim TransferMessageAction As VbmAuditMessageStyle
                                        If IsTransferAllowed Then
                                            TransferMessageAction = VbmAuditMessageStyle.Transferred
                                        Else
                                            TransferMessageAction = VbmAuditMessageStyle.IsInvalid
                                        End If
                                        Try
                                            ' One transaction covers the file row, the optional
                                            ' workbook image with its last-update markers and
                                            ' synchronisation record, the file marker and the
                                            ' audit entry. Any False result jumps to UpdateFailed
                                            ' and rolls back. GoTo UpdateFinished skips the
                                            ' rollback after a commit, and exceptions also roll
                                            ' back.
                                            SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
                                            Me._ConnectionClone.Database.TableHandlers.BudgetFile.Update(wb.File, True, False)
                                            If UpdateWorkbook Then
                                                If Not Connection.Database.TableHandlers.BudgetWorkbook.Update(wb.Workbook, True) Then GoTo UpdateFailed
                                                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorkbook) Then GoTo UpdateFailed
                                                If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetWorksheet) Then GoTo UpdateFailed
                                                If Not Connection.WriteSynchronisationRecord() Then GoTo UpdateFailed
                                            End If
                                            If Not Connection.Database.TableHandlers.System.UpdateRecordWrite(SytarelSystemTableLastUpdateStyle.BudgetFile) Then GoTo UpdateFailed
                                            If Not Connection.Database.TableHandlers.Auditing.LogUpdate(wbbak, wb, Nothing) Then GoTo UpdateFailed
                                            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)
                                            GoTo UpdateFinished
UpdateFailed:
                                            SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
                                            SytarelMain.oAgora.Debug.Warning("Couldn't update workbook during final stages of Transfer")
UpdateFinished:
                                        Catch
                                            SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
                                            SytarelMain.oAgora.Debug.Warning("Couldn't update workbook during final stages of Transfer")
                                        End Try
                                        SytarelMain.oAgora.Debug.Log("Transfer DataProcessNode", "Waiting for save to finish after")
                                    End If
                                End If
                            End If
                        Else
                            ' ProcessingStatusName supplies the status shown in the ignored
                            ' message.
                            SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_IGNOR") & " (" & SytarelMain.oAgora.Translate("@TRANSFER_IGNR2", wb.File.ProcessingStatusName) & ")")
                            SytarelMain.MessageCollector.FindCounter("TransferIgnoredStatus").Value += 1
                        End If
                    End If
                    wb = Nothing
                    GC.Collect()
                Catch ex As Exception
                    ' Any exception escaping the steps above counts the workbook as a failure with
                    ' a critical message. The walk then moves on to the next leaf.
                    SytarelMain.MessageCollector.AddMessage(" -- " & n.FullPath & SytarelMain.oAgora.Translate("@WB_NOPROC") & " (" & SytarelMain.oAgora.Translate("@ERR_CRITCL_MSG") & ").")
                    SytarelMain.MessageCollector.FindCounter("TransferFailure").Value += 1
                End Try
            End If
        Else
            For i As Integer = 0 To n.Nodes.Count - 1
                DataProcessNode(DirectCast(n.Nodes(i), NeedleTreeNode))
                ' Stops the sibling loop once Cancel is chosen, and the check in DataProcess ends
                ' the outer loop.
                If IsAdjustmentWorkbooksOptionCancelled Then Exit For
            Next i
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' DataProcess runs whatever its result, and the window layout is saved afterwards. When the
    ''' display cannot be brought up to date the form closes through Abort, which sets _IsAborting
    ''' first; otherwise it closes normally.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
        DataProcess()
        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        If Not Connection.EnsureDisplayIsUpToDate Then
            Me.Abort()
            Exit Sub
        End If
        Me.Close()
    End Sub

    ''' <summary>
    ''' The Static flag is kept per form and makes a nested BeforeExpand, raised while Expand or
    ''' Synchronise runs, return at once without cancelling that expansion.
    ''' </summary>
    Private Sub tvTransferItem_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvTransferItem.BeforeExpand
        Static _IsBusy As Boolean
        If _IsBusy Then Exit Sub
        _IsBusy = True
        Dim CancelProcessing As Boolean
        Dim n As Console.TreeNodeExtender = DirectCast(e.Node, Console.TreeNodeExtender)
        ' Expand returning False cancels the expansion. When it returns True but sets
        ' CancelProcessing, the node is synchronised again before it opens.
        If n.ConsoleTreeItemGet.Expand(CancelProcessing, Nothing) Then
            e.Cancel = False
            If CancelProcessing Then
                n.Synchronise()
            End If
        Else
            e.Cancel = True
        End If
        _IsBusy = False
    End Sub

    ''' <summary>
    ''' Passed to the transfer report as its help handler.
    ''' </summary>
    Private Sub HelpClick(ByVal sender As Object, ByVal e As System.EventArgs)
        SytarelMain.oAgora.HelpDisplay("SYTAREL:TransferManager")
    End Sub

    ''' <summary>
    ''' Reads the header at the front of the values list and then removes it in place, so the
    ''' caller's list keeps only the values. Returns False only when the user refuses the adjustment
    ''' count prompt. Date and owner problems add warnings but still return True.
    ''' </summary>
    Private Function ValidateValues(ByVal Values As ArrayList, ByVal WorkbookFullPath As String, ByVal WorkbookFileGuid As String, ByVal IsAdjustmentWorkbook As Boolean) As Boolean
        ' Item 0 is the position of the last header item. RemoveRange(0, position + 1) drops items
        ' 0 up to and including it; a value of 6 removes seven items.
        Dim ValuesValueStartPosition As Integer = CInt(CStr(Values(0)))
        Dim DateTransferred As Date
        Dim ValuesArrayCount As String = CStr(Values.Item(1))
        ' Item 1 holds the count wrapped in one character on each side, which is stripped: "[2]"
        ' becomes "2".
        Dim ValueCount As String = ValuesArrayCount.Substring(1, ValuesArrayCount.Length - 2)
        DateTransferred = Connection.Database.TableHandlers.System.ConvertStringToDate(CStr(Values.Item(2)), "yyyyMMdd HHmmss")
        Dim FileUserName As String = CStr(Values.Item(3)) 'Extract line
        Dim FileUserSiteId As String = CStr(Values.Item(4))
        Dim StartTransferValueCount As Integer = -1
        Dim ValuesValueCount As Integer = -1
        ' Items 5 and 6 are read only when that count is above 1. For adjustment workbooks their
        ' sum and the start count are shown for confirmation.
        If CDbl(ValueCount) > 1 Then
            StartTransferValueCount = CInt(CStr(Values.Item(5)))
            ValuesValueCount = CInt(CStr(Values.Item(6)))
            If IsAdjustmentWorkbook Then
                If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@BGT_TRANCOUNT", (StartTransferValueCount + ValuesValueCount).ToString, StartTransferValueCount.ToString), "", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, Nothing) <> Windows.Forms.DialogResult.OK Then
                    Return False
                End If
            End If
        End If
        Values.RemoveRange(0, ValuesValueStartPosition + 1)

        ' AddMonths keeps the time of day, while Now.Date is midnight. A value stamped at 14:30
        ' therefore triggers the warning only from the day after the one-month mark. The message
        ' reports the whole days elapsed.
        If Now.Date >= DateTransferred.AddMonths(1) Then
            SytarelMain.MessageCollector.AddMessage(WorkbookFullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_WRN2", CStr(Now.Date.Subtract(DateTransferred).Days)))
            SytarelMain.MessageCollector.FindCounter("TransferWarning").Value += 1
        End If

        ' Checked only when the file's user name or site differs from the current user. The owner
        ' must exist and be a budget user of this file; otherwise a warning is added and the
        ' transfer goes on.
        If FileUserName <> SytarelMain.User.UserName Or FileUserSiteId <> SytarelMain.User.SiteId Then
            Dim User As VbmUser = Connection.Database.TableHandlers.User.FindByNameAndSiteId(FileUserName, FileUserSiteId)
            Dim IsOwnerInvalidWarning As Boolean
            If User Is Nothing Then
                IsOwnerInvalidWarning = True
            Else
                Dim BudgetUser As VbmBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(User.UserId, WorkbookFileGuid)
                If BudgetUser Is Nothing Then
                    IsOwnerInvalidWarning = True
                End If
            End If
            If IsOwnerInvalidWarning Then
                SytarelMain.MessageCollector.AddMessage(WorkbookFullPath & " " & SytarelMain.oAgora.Translate("@TRANSFER_WRN1", FileUserName & "[" & FileUserSiteId & "]"))
                SytarelMain.MessageCollector.FindCounter("TransferWarning").Value += 1
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' A right-click clears the clicked node's context menu strip. A click on empty space yields no
    ''' node, and the resulting exception is swallowed.
    ''' </summary>
    Private Sub tvTransferItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvTransferItem.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                'Context menu hack to disable context menu
                Dim n As NeedleTreeNode = CType(CType(sender, NeedleTreeView).HitTest(e.X, e.Y).Node, NeedleTreeNode)
                n.ContextMenuStrip = Nothing
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Show raises Load, so Synchronise ticks the automation target before the check below. The
    ''' Finally closes the form on every path, including a return and an exception.
    ''' </summary>
    Public Function Automate() As Boolean
        Try
            Me.Show()
            If _IsAutomationError Then Return False
            Return DataProcess()
        Finally
            Me.Close()
        End Try
    End Function
    ''' <summary>
    ''' Depth-first, pre-order search of StartNode's descendants; StartNode itself is not compared.
    ''' It returns the first node whose item, wrapped in a SytarelBudgetObject, has a matching Guid,
    ''' or Nothing.
    ''' </summary>
    Private Function FindNodeByGuid(StartNode As Windows.Forms.TreeNode, Guid As String) As Windows.Forms.TreeNode
        For Each n As Windows.Forms.TreeNode In StartNode.Nodes
            Dim h As SytarelBudgetObject = Nothing
            Try
                h = New SytarelBudgetObject(DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet)
            Catch ex As Exception
            End Try
            If h.Guid = Guid Then
                Return n
            Else
                Dim m As Windows.Forms.TreeNode = FindNodeByGuid(n, Guid)
                If Not m Is Nothing Then Return m
            End If
        Next
        Return Nothing
    End Function
End Class
