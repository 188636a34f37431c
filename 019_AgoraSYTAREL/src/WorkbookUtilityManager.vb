' Lets the user tick workbooks in a copy of one connection's tree and run one chosen Excel utility
' on each ticked workbook. On load it fills the utility list, builds the tree from a clone of the
' connection, greys out branches with no workbooks, and pre-ticks either the automation target or
' the node selected in the console. Go, or Automate, calls DataProcess, which walks the tree
' twice: first to count the ticked workbooks and size the progress bar, then to open each one, run
' the macro, save it and close it. A MessageCollector shared across both passes holds the count
' and failure counters, and _fileIndex numbers the opened files across the whole run.
Imports Agora.Console
Imports Agora.Engine
Imports Agora.Needle

Public Class WorkbookUtilityManager
#Region " Abort "
    ''' <summary>
    ''' Taken once in the constructor; the tree and the window title are built from this copy, while
    ''' the Connection property reads the live entry for database lookups and display refresh.
    ''' </summary>
    Private _ConnectionClone As TreeItemConnection
    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
        ' The copy reflects the connection as it was when the form was created; later changes to
        ' ConnectionData(ConnectionIndex) reach the form only through Connection.
        _ConnectionClone = CType(SytarelMain.ConnectionData(ConnectionIndex).Clone, TreeItemConnection)
    End Sub

    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' Handed to the window-layout helpers: read by LoadToForm during load and written by
    ''' SaveFromForm when Close is pressed.
    ''' </summary>
    Private _WindowMetrics As WindowMetricDetail

    Private myRootNode As TreeNodeExtender

    Private TransferStatusBar As GenericStatusBarData
    Private frmStatus As GenericStatusBar

    ' Enumerators
    Private EnumeratorGuid As String
    Private EnumeratorStatus As VbmBudgetFileProcessingStatus
    Private EnumeratorDateValidated As Date

    Private Shared _Instance As WorkbookUtilityManager
    ''' <summary>
    ''' Each call builds a new form and stores it in _Instance, which Form_Closed sets back to
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As WorkbookUtilityManager
        _Instance = New WorkbookUtilityManager(ConnectionIndex)
        Return _Instance
    End Function

    Private _IsAborting As Boolean
    ''' <summary>
    ''' The flag is set before Close so that it is already true while the close events run.
    ''' </summary>
    Public Sub Abort()
        _IsAborting = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Tells the live connection's controller that the form has gone, clears the shared reference,
    ''' then disposes, so GetForm must be called again to show the form once more.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        Connection.FormControllers.WorkbookUtilityManager.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' Looks up ConnectionData by index on every read, so it always returns the current
            ' live item rather than the clone.
            Return ConnectionData(_ConnectionIndex)
        End Get
    End Property
#End Region

    ''' <summary>
    ''' InitialiseForm must run first so that the utility list and the window layout exist before
    ''' Synchronise builds the tree.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialiseForm()
        Synchronise()
    End Sub

#Region " Control Management "
    ''' <summary>
    ''' Translates the controls, fills the utility combo (which also selects the default style),
    ''' then restores the saved window layout.
    ''' </summary>
    Private Sub InitialiseForm()
        oAgora.FormTranslate(Me)

        InitialiseUtility()

        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
    End Sub
    ''' <summary>
    ''' Rebuilds the tree from the clone and ticks one starting node; the status message set below
    ''' opens the console's status form, and it is closed at the end.
    ''' </summary>
    Private Sub Synchronise()
        Me.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Manage Workbook Utilities", IconManager.IconStyle.TeamBudgets16)
        Me.Text = oAgora.Translate("@WB_UTILITYMAN") & " [" & _ConnectionClone.Text & "]"
        lblInstruction.Text = oAgora.Translate("@UTILITY_WB_SEL")

        oConsole.StatusForm.Message = oAgora.Translate("@DISPLAY_UPDATE")

        Try
            ' BeginUpdate is paired with EndUpdate in the Finally block, so painting resumes even
            ' if building the tree throws.
            tvTransferItem.BeginUpdate()
            tvTransferItem.Initialise()
            tvTransferItem.Nodes.Clear()

            myRootNode = New TreeNodeExtender(_ConnectionClone)
            tvTransferItem.Nodes.Add(myRootNode)
            myRootNode.ExpandAll()

            ' Runs after ExpandAll, so the recursion covers the nodes that are present once the
            ' tree has been expanded.
            AddCheckBoxes(myRootNode)

            ' Select the item which called this form's display
            If IsAutomating Then
                ' If no node has the automation object's guid, _IsAutomationError is set and
                ' Automate then returns False without processing anything.
                Dim n As NeedleTreeNode = FindNodeByGuid(myRootNode, AutomationTask.ObjectGuid)
                If n Is Nothing Then
                    AutomationLog.Add("Can't find object " & AutomationTask.ObjectGuid)
                    _IsAutomationError = True
                Else
                    n.Checked = True
                End If
            Else
                Dim selectedNode As TreeNodeExtender = oConsole.GetSelectedNode

                If Not selectedNode Is Nothing Then
                    ' Collect the keyname.
                    Dim selectedItemKey As String = selectedNode.FullPath.Substring(selectedNode.FullPath.LastIndexOf("\"c) + 1)
                    Try
                        ' Check first to see if the current table is even within the current connection.
                        ' Remove the connection in the selected node.
                        Dim myArray() As String = selectedNode.FullPath.Split("\"c)
                        Dim ReadKey As String = ""
                        For n As Integer = 0 To myArray.Length - 1
                            ReadKey &= myArray(n) & "\"

                            If myArray(n) = myRootNode.Text Then
                                selectedItemKey = selectedNode.FullPath.Substring(ReadKey.Length)
                                Exit For
                            End If
                        Next n
                    Catch ex As Exception
                        ' Any failure while splitting falls back to the last path segment.
                        selectedItemKey = selectedNode.FullPath.Substring(selectedNode.FullPath.LastIndexOf("\"c) + 1)
                    End Try

                    ' The root is the only top-level node here, so its FullPath is its own text; a
                    ' match means the connection itself was selected.
                    If myRootNode.FullPath = selectedItemKey Then
                        ' The root node is selected
                        myRootNode.Checked = True
                    Else
                        Try
                            ' Get the parent node to the selected node
                            Dim n As NeedleTreeNode = oNeedle.FormsControlFunctions.FindNode(myRootNode, selectedItemKey).Parent.Nodes.Item(selectedNode.Index)
                            If Not n Is Nothing Then
                                n.Checked = True
                                n.EnsureVisible()
                            End If
                        Catch ex As Exception
                            ' If there is no item when we click on the new tree.
                        End Try
                    End If
                End If
            End If
        Finally
            tvTransferItem.EndUpdate()
        End Try

        ' Closes the status form opened when the update message was set above.
        oConsole.StatusForm.Close()
    End Sub

    ''' <summary>
    ''' Recurses over every node, whatever the result: nodes that hold at least one workbook get
    ''' interactive check boxes, and the rest are greyed out and collapsed.
    ''' </summary>
    Private Sub AddCheckBoxes(ByVal n As NeedleTreeNode)
        If ContainsAtLeastOneWorkbook(n) Then
            n.IsCheckBoxInteractive = True
        Else
            n.ForeColor = Drawing.Color.Gray
            n.Collapse(False)
        End If

        ' Leaves have no children, so only the Else branch does any work.
        If n.Nodes.Count = 0 Then
        Else
            For index As Integer = 0 To n.Nodes.Count - 1
                AddCheckBoxes(CType(n.Nodes(index), NeedleTreeNode))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Caches its answer in Tag as a Boolean, with Nothing meaning not yet computed. Connections,
    ''' budgets and groups are true when any child is true, and the scan stops at the first true
    ''' child. Workbook files are true, and any other item type returns False without being cached.
    ''' </summary>
    Private Function ContainsAtLeastOneWorkbook(ByVal n As NeedleTreeNode) As Boolean

        ' Remember a node that already has children
        ' If it has at least one workbook, return true
        ' If it has no workbooks, return false

        ' If it is a new node, check children
        ' If it has at least one workbook, return true
        ' If it has no workbooks, return false

        Dim item As ConsoleTreeItem = CType(n, TreeNodeExtender).ConsoleTreeItemGet

        If n.Tag Is Nothing Then
            If TypeOf item Is TreeItemConnection _
            Or TypeOf item Is TreeItemBudget _
            Or TypeOf item Is TreeItemGroup Then
                For index As Integer = 0 To n.Nodes.Count - 1
                    If ContainsAtLeastOneWorkbook(CType(n.Nodes(index), NeedleTreeNode)) = True Then
                        n.Tag = True
                        Return True
                    End If
                Next
                n.Tag = False
                Return False
            ElseIf TypeOf item Is TreeItemFileWorkbook Then
                'Note that the budget note is not checked here as we don't need to transfer them.
                n.Tag = True
                Return True
            Else
                Return False
            End If
        Else
            ' A node that has already been evaluated returns its cached answer and is not walked
            ' again.
            Return CType(n.Tag, Boolean)
        End If

    End Function

    ''' <summary>
    ''' Returns False at once when Excel is not ready; otherwise it counts, processes, reports any
    ''' failures and returns True, unless the display refresh fails, in which case the form aborts
    ''' and False is returned.
    ''' </summary>
    Private Function DataProcess() As Boolean
        If oExcel.IsExcelReady = False Then Return False

        Dim resultCount As GenericStatusBarDataItem
        Dim UtilityStyle As WorkbookUtilityStyle = CType(CType(cboUtility.SelectedItem, ComboBoxItem).Tag, WorkbookUtilityStyle)

        ' Reset on every run, so file numbering starts again at 0.
        _fileIndex = 0

        '' Perform Pre-filtering process to get how many items to transfer;
        MessageCollector = New MessageCollector
        MessageCollector.AddCounter("WorkbookCount")
        MessageCollector.AddCounter("WorkbookFailure")

        Dim nIndex As Integer
        For nIndex = 0 To tvTransferItem.Nodes.Count - 1
            DataProcessCountSelectedWorkbooks(tvTransferItem.Nodes(nIndex))
        Next nIndex

        TransferStatusBar = New GenericStatusBarData(oAgora.Translate("@UTILITY_RUN%", ConvertWorkbookUtilityStyleToString(UtilityStyle)))
        ' The Count item is Items(0) and the Percent item is Items(1), the order DataProcessNode
        ' relies on. resultCount ends up on the Percent item, whose Maximum is the number of
        ' ticked workbooks; with 3 ticked, it reaches 3 after the third workbook.
        resultCount = TransferStatusBar.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Count))
        resultCount = TransferStatusBar.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Percent))
        resultCount.Maximum = MessageCollector.FindCounter("WorkbookCount").Value

        frmStatus = New GenericStatusBar
        frmStatus.AddStatusBarData(TransferStatusBar)

        For nIndex = 0 To tvTransferItem.Nodes.Count - 1
            DataProcessNode(tvTransferItem.Nodes(nIndex))
        Next nIndex

        frmStatus.Close()
        ' DataProcessNode reads TransferStatusBar, so it may only run between its creation above
        ' and this line.
        TransferStatusBar = Nothing
        oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_INFO, "DataProcess")

        ' A deleted file or a workbook that failed raises this counter. Their messages go to the
        ' automation log, or else to a report, as TransferManager reports its run. If the display
        ' can't be brought up to date the form aborts, and the tree update and finished message
        ' are skipped.
        If MessageCollector.FindCounter("WorkbookFailure").Value <> 0 Then
            If IsAutomating Then
                AutomationLog.AddRange(MessageCollector.ToList)
            Else
                MessageCollector.Report(Me.Text, New WindowMetricDetail("SYTAREL", "wmUtilityReport" & _ConnectionClone.AlchemyConnectionIndex.ToString), Nothing)
            End If
            If Connection.EnsureDisplayIsUpToDate = False Then
                Me.Abort() : Return False
            End If
        End If

        oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_INFO, "DataProcess Before tree update")

        ' Refreshes the console tree after the run, before the finished message is shown.
        oConsole.TreeUpdate()

        oConsole.FormActivate()
        Me.Activate()

        oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_INFO, "DataProcess Before safe message")

        SafeMessage(oAgora.Translate("@BGT_FINISHED"), "", MessageBoxButtons.OK, MessageBoxIcon.Information, Nothing)

        Return True
    End Function
    ''' <summary>
    ''' Counts a ticked leaf only if its item casts to a workbook; a failed cast is ignored, so the
    ''' count matches the leaves that DataProcessNode will actually process.
    ''' </summary>
    Private Sub DataProcessCountSelectedWorkbooks(ByVal n As NeedleTreeNode)
        Dim objWorkbook As VbmBudgetFileItemHelperWorkbook
        Dim nIndex As Integer

        If n.Nodes.Count = 0 Then
            If n.Checked Then
                Try
                    objWorkbook = CType(CType(n, TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                    With MessageCollector.FindCounter("WorkbookCount")
                        .Value = .Value + 1
                    End With
                Catch ex As Exception
                    ' continue with the loop, silently ignoring the error.   
                End Try
            End If
        Else
            For nIndex = 0 To n.Nodes.Count - 1
                DataProcessCountSelectedWorkbooks(n.Nodes(nIndex))
            Next nIndex
        End If
    End Sub
    ''' <summary>
    ''' Numbers the opened files across one run. It advances only after a utility has been run, so a
    ''' deleted file does not use up a number.
    ''' </summary>
    Dim _fileIndex As Integer
    Private Sub DataProcessNode(ByVal n As NeedleTreeNode)
        Dim objWorkbook As VbmBudgetFileItemHelperWorkbook = Nothing
        Dim nIndex As Integer
        Dim objResult As GenericStatusBarDataItem
        Dim objCount As GenericStatusBarDataItem
        Dim UtilityStyle As WorkbookUtilityStyle

        ' Index 0 is the Count item, which shows the file name; index 1 is the Percent item, which
        ' advances per workbook.
        objResult = TransferStatusBar.Items.Item(0)
        objCount = TransferStatusBar.Items.Item(1)
        ' The style is read again for every node, the same way DataProcess reads it.
        UtilityStyle = CType(CType(cboUtility.SelectedItem, ComboBoxItem).Tag, WorkbookUtilityStyle)

        If n.Nodes.Count = 0 Then
            If n.Checked Then
                Dim strResult As String

                Try
                    objWorkbook = CType(CType(n, TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                    Try
                        If SytarelMain.IsAutomating Then
                            AutomationLog.Add(objWorkbook.File.Name & " (" & n.FullPath & ")")
                        End If
                    Catch
                    End Try

                    objResult.Text = objWorkbook.File.Name

                    ' Advances before the existence check, so the bar still reaches its maximum
                    ' when a file turns out to be deleted.
                    objCount.Value += 1

                    frmStatus.Show()
                    ' Check if the file still exists, as it may have been removed by another workbook
                    If Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(objWorkbook.File.FileGuid) Is Nothing Then
                        MessageCollector.AddMessage(n.FullPath & " " & oAgora.Translate("@FIND_COULDNOT%", "@WORKBOOK") & " (" & oAgora.Translate("@DELETE_BYOTHER") & ")")
                        With MessageCollector.FindCounter("WorkbookFailure")
                            .Value += 1
                        End With
                    Else

                        ' The running index as text, for example "0" for the first opened file; it
                        ' is passed to OpenInExcel and then put in front of the file name handed
                        ' to the recalculation macro.
                        strResult = "" & _fileIndex
                        ' open file
                        objWorkbook.OpenInExcel(Connection, strResult)

                        ' Run the selected utility
                        Select Case UtilityStyle
                            ' The three recalculation styles call the same macro with 0, 1 or 2 as
                            ' the first argument; LinkFormulas calls a different macro with only
                            ' True.
                            Case WorkbookUtilityStyle.RecalculateAllFormulas
                                oExcel.Application.Run("AgXLB_RecalculateSpecial", 0, "Workbook", strResult & objWorkbook.File.Name, , , True)
                            Case WorkbookUtilityStyle.RecalculateVisionFormulas
                                oExcel.Application.Run("AgXLB_RecalculateSpecial", 1, "Workbook", strResult & objWorkbook.File.Name, , , True)
                            Case WorkbookUtilityStyle.RecalculateVisionFormulasNot
                                oExcel.Application.Run("AgXLB_RecalculateSpecial", 2, "Workbook", strResult & objWorkbook.File.Name, , , True)
                            Case WorkbookUtilityStyle.LinkFormulas
                                oExcel.Application.Run("AgXLB_UtilityOfflineFormulas", True)
                        End Select

                        _fileIndex += 1

                        ' Save              
                        oExcel.Application.ActiveWorkbook.Save()
                        ' Marking the workbook as saved after Save means the Close(False) that
                        ' follows discards nothing new.
                        oExcel.Application.ActiveWorkbook.Saved = True
                        oExcel.Application.ActiveWorkbook.Close(False)
                        oAgora.Debug.Log(csEngineConstants.LS_DEBUG_TYPE.IS_INFO, "DataProcessNode")

                        ' Waits three seconds after each workbook, so a run of n workbooks takes
                        ' at least 3n seconds.
                        System.Threading.Thread.Sleep(3000)

                    End If

                    ' Dispose
                    objWorkbook = Nothing
                    ' Clears the reference and forces a collection before the next workbook is
                    ' handled.
                    GC.Collect()

                Catch ex As Exception
                    ' A workbook whose open or macro call throws is counted as a failure, as a
                    ' deleted file is.
                    MessageCollector.AddMessage(" -- " & n.FullPath & oAgora.Translate("@WB_NOPROC") & " (" & oAgora.Translate("@ERR_CRITCL_MSG") & ").")
                    With MessageCollector.FindCounter("WorkbookFailure")
                        .Value += 1
                    End With
                End Try
            End If
        Else
            For nIndex = 0 To n.Nodes.Count - 1
                DataProcessNode(n.Nodes(nIndex))
            Next nIndex
        End If
    End Sub
#End Region
#Region " Control Click Handling "
    ''' <summary>
    ''' The window layout is saved only on this path; closing through Abort or Automate does not
    ''' save it.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Me.Close()
    End Sub
    Private Sub cmdGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGo.Click
        ' The result is ignored; when Excel is not ready, the form simply stays open with no
        ' message.
        DataProcess()

    End Sub

    Private Sub tvTransferItem_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvTransferItem.BeforeExpand
        ' The static flag blocks re-entry: an expansion raised while Expand or Synchronise is
        ' running exits early and leaves Cancel unchanged, so that expansion goes ahead.
        Static myActiveNodebeforeexpand As Boolean
        If myActiveNodebeforeexpand Then Exit Sub
        myActiveNodebeforeexpand = True

        Dim i_complete As Boolean
        Dim n As TreeNodeExtender

        n = e.Node
        ' Expand reports whether the node may open; i_complete asks for the node to be rebuilt
        ' with Synchronise, and a False result cancels the expansion.
        If n.ConsoleTreeItemGet.Expand(i_complete, Nothing) = True Then
            e.Cancel = False
            If i_complete Then n.Synchronise()
        Else
            e.Cancel = True
        End If
        myActiveNodebeforeexpand = False
    End Sub

#End Region

#Region " Utility "
    ''' <summary>
    ''' Adds the four styles in a fixed order, each tagged with its enum value, then selects the one
    ''' equal to _DefaultUtilityStyle.
    ''' </summary>
    Private Sub InitialiseUtility()
        Dim objItem As ComboBoxItem

        With cboUtility
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .DisplayMember = "Text"

            objItem = New ComboBoxItem(ConvertWorkbookUtilityStyleToString(WorkbookUtilityStyle.RecalculateAllFormulas))
            objItem.Tag = WorkbookUtilityStyle.RecalculateAllFormulas
            .Items.Add(objItem)

            objItem = New ComboBoxItem(ConvertWorkbookUtilityStyleToString(WorkbookUtilityStyle.RecalculateVisionFormulas))
            objItem.Tag = WorkbookUtilityStyle.RecalculateVisionFormulas
            .Items.Add(objItem)

            objItem = New ComboBoxItem(ConvertWorkbookUtilityStyleToString(WorkbookUtilityStyle.RecalculateVisionFormulasNot))
            objItem.Tag = WorkbookUtilityStyle.RecalculateVisionFormulasNot
            .Items.Add(objItem)

            objItem = New ComboBoxItem(ConvertWorkbookUtilityStyleToString(WorkbookUtilityStyle.LinkFormulas))
            objItem.Tag = WorkbookUtilityStyle.LinkFormulas
            .Items.Add(objItem)

            For i As Integer = 0 To cboUtility.Items.Count - 1
                objItem = CType(cboUtility.Items.Item(i), ComboBoxItem)
                ' If no item matches the default, no item is selected.
                If CType(objItem.Tag, Integer) = _DefaultUtilityStyle Then
                    .SelectedIndex = i
                    Exit Sub
                End If
            Next i
        End With
    End Sub
    Private _DefaultUtilityStyle As WorkbookUtilityStyle

    Private Function ConvertWorkbookUtilityStyleToString(ByVal Style As WorkbookUtilityStyle) As String
        Select Case Style
            Case WorkbookUtilityStyle.RecalculateAllFormulas : Return oAgora.Translate("@RECALC_ALL_FOR")
            Case WorkbookUtilityStyle.RecalculateVisionFormulas : Return oAgora.Translate("@RECAL_VIS_FORM")
            Case WorkbookUtilityStyle.RecalculateVisionFormulasNot : Return oAgora.Translate("@RECAL_NON_VISF")
            Case WorkbookUtilityStyle.LinkFormulas : Return oAgora.Translate("@FORMULA_LINK")
            ' An unknown style gets an empty caption.
            Case Else
                Return ""
        End Select
    End Function
#End Region

    ''' <summary>
    ''' A right-click removes the context menu from the node under the cursor; a click on empty
    ''' space finds no node, and the resulting exception is swallowed.
    ''' </summary>
    Private Sub tvTransferItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvTransferItem.MouseDown
        Try
            If e.Button = MouseButtons.Right Then
                Dim oNode As NeedleTreeNode = CType(CType(sender, NeedleTreeView).HitTest(e.X, e.Y).Node, NeedleTreeNode)
                oNode.ContextMenuStrip = Nothing
            End If
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' The getter reads the combo, but the setter only stores a default, which InitialiseUtility
    ''' applies during Load; setting it after the form has loaded does not change the selection.
    ''' </summary>
    Public Property UtilityStyle() As WorkbookUtilityStyle
        Get
            Return CType(CType(cboUtility.SelectedItem, ComboBoxItem).Tag, WorkbookUtilityStyle)
        End Get
        Set(ByVal Value As WorkbookUtilityStyle)
            _DefaultUtilityStyle = Value
        End Set
    End Property

    Private _IsAutomationError As Boolean

    ''' <summary>
    ''' Show triggers Load and so Synchronise, which ticks the automation target; a missing target
    ''' returns False, and the Finally block closes the form in every case.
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
    ''' Depth-first and pre-order: each child is compared, then its whole subtree is searched before
    ''' the next sibling. A child whose item cannot be wrapped is compared using a default
    ''' SytarelBudgetObject.
    ''' </summary>
    Private Function FindNodeByGuid(ByVal StartNode As Windows.Forms.TreeNode, ByVal Guid As String) As TreeNode
        ' Iterates through all children, then all grandchildren etc
        ' Returns Nothing if not found
        For Each n As TreeNode In StartNode.Nodes
            Dim itm As New SytarelBudgetObject
            Try
                itm = New SytarelBudgetObject(CType(n, TreeNodeExtender).ConsoleTreeItemGet)
            Catch
            End Try
            If itm.Guid = Guid Then Return n

            Dim sub_return As TreeNode = FindNodeByGuid(n, Guid)

            If sub_return IsNot Nothing Then Return sub_return
        Next
        Return Nothing
    End Function
End Class
