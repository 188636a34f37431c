Imports Xceed.FileSystem
Imports Xceed.Zip
Imports Xceed.Compression
Imports Agora.Needle
Imports System.IO

Public Class DispatchToFileSystem

#Region " Constructors "
    '
    ' Since SYTAREL-aware client is an MDI application, forms must not be shown as dialogs
    '
    ' Workbook Dispatch invovles walking the tree of the connection, budgets, groups and workbooks.
    ' Whilst some action may be appropriate at all levels, only workbooks will result in an action
    ' attempted and the action is simply to copy workbook files from production to the file system
    ' whether that is the final destination or notionally a temporary zip directory to be zipped in
    ' full at the end.  Also note that the dispatch may only be attempted at individual workbook 
    ' selections at (and under) group selection points.  The checkboxes will not appear under groups
    ' that of course do not have any workbooks, nor under those that have not been "stamped" with 
    ' a arbitrarily assigned mapped path which will later become the root of files destined file
    ' system.  Whilst actions may be attempted at upper levels of the tree, workbooks will be 
    ' only allowed to commence a workbook dispatch when there remains some workbook that is yet
    ' ready to dispatch at that selection and those under, otherwise the caller will be told
    ' that no file selection has been made.
    '

    Private _ConnectionClone As TreeItemConnection

    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
    End Sub

    Private _ConnectionIndex As Integer

    '
    ' Dispatch style is defined as constants on the Tag property of the items
    ' in the comboDispatchStyle control
    '
    Private Enum DispatchStyle
        ''' <summary>
        ''' These values are also the combo item order, the index into _DefaultValues and the
        ''' persisted style number, so they must stay 0 and 1.
        ''' </summary>
        FilePath = 0
        Archive = 1
    End Enum

    '
    ' This holds a list of strings which essentially belong to user state and since r6.0 of the
    ' product we persist those defaults to registry. If we are completely honest we wonder why
    ' we are expecting users to navigate to a path on disk and select files in a OpenFile dialog
    ' such a crude infrastructure for permissioning or organisation that is likely to quickly 
    ' become obsolete.
    '
    Private _DefaultValues As Generic.List(Of String)

    Private _ZipFile As DiskFile

    Private _ZipArchive As ZipArchive

    Private Shared _Instance As DispatchToFileSystem

    Public Shared Function GetForm(ByVal ConnectionIndex As Int32) As DispatchToFileSystem
        ' Each call builds a new form and replaces the shared instance. Form_Closed clears it
        ' again.
        _Instance = New DispatchToFileSystem(ConnectionIndex)
        Return _Instance
    End Function

    Private _WindowMetrics As WindowMetricDetail

#End Region

#Region " Form Events "

    Private myRootNode As Console.TreeNodeExtender

    Private StatusBarData As GenericStatusBarData

    Private frmStatus As GenericStatusBar

    Private EnumeratorGuid As String

    Private EnumeratorStatus As VbmBudgetFileProcessingStatus

    Private EnumeratorDateTransferred As Date

    Private ErrorProvider As ErrorProvider

    Private _IsAborting As Boolean

    Public Sub Abort()
        _IsAborting = True
        Me.Close()
    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        Connection.FormControllers.DispatchToFileSystem.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

#End Region

#Region " Population "

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        InitialiseForm()
        Synchronise()
    End Sub

    Private Sub InitialiseForm()
        SytarelMain.oAgora.FormTranslate(Me)
        InitaliseIcons()
        InitialiseDispatchStyle()
        InitialiseErrorProvider()
        RestoreDefaultValues()
        txtDispatchDetail.Text = _DefaultValues(CInt(DirectCast(cboDispatchStyle.SelectedItem, ComboBoxItem).Tag))
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
        '
        ' Below is double buffering implementation as opposed to the simple implementation
        ' where Me.DoubleBuffered = True can simply be called
        '
        ' Note: the tvDispatchItem is double-buffered therefore the flickering may be in 
        ' the magnitude of buffering of the form and tree at different times.
        '
        Me.DoubleBuffered = True
        ' DoubleBuffered is protected on Control, so the tree's flag is set through reflection.
        ' The PropertyInfo is taken from the form's type but applied to tvDispatchItem.
        Dim method As Reflection.PropertyInfo = Me.GetType().GetProperty( _
            "DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic _
        )
        method.SetValue(Me.tvDispatchItem, True, Nothing)
    End Sub

#Region " Icons "

    Private Sub InitaliseIcons()
        tvDispatchItem.IconAdd(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Connection Open", IconManager.IconStyle.TrueColour16))
        tvDispatchItem.IconAdd(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Budget", IconManager.IconStyle.TrueColour16))
        tvDispatchItem.IconAdd(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Budget Group", IconManager.IconStyle.TrueColour16))
        tvDispatchItem.IconAdd(SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Workbook", IconManager.IconStyle.TrueColour16))
    End Sub

    Private Enum Images As Integer
        ''' <summary>
        ''' Values are icon indexes and must match the order of the IconAdd calls in InitaliseIcons.
        ''' </summary>
        Fenteno = 0
        Budget = 1
        BudgetGroup = 2
        Workbook = 3
    End Enum

#End Region

    Private Sub Synchronise()

        Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Dispatch to File System", IconManager.IconStyle.Form)
        Text = SytarelMain.oAgora.Translate("@BGT_FSDESPATCH") & " [" & _ConnectionClone.Text & "]"

        lblInstruction.Text = SytarelMain.oAgora.Translate("@WB_SELECT%", "@BGT_DISPATCH")

        SytarelMain.oConsole.StatusForm.Message = SytarelMain.oAgora.Translate("@DISPLAY_UPDATE")


        Try

            tvDispatchItem.BeginUpdate()
            tvDispatchItem.Nodes.Clear()

            '
            ' Creates a connection node as the Root node of the tree from
            ' the defined Connection instance
            '
            myRootNode = New Console.TreeNodeExtender(_ConnectionClone)
            tvDispatchItem.Nodes.Add(myRootNode)
            myRootNode.ExpandAll()

            '
            ' Temporary node for checking with the selected node in the Console
            '
            Dim selectedNode As NeedleTreeNode = Nothing
            '
            ' If the form is not displaying a pre-selected file list via the 
            ' PassedGuidMode, grab the console's selected node, this is used
            ' only in order to preselect an appropriate node on the new Dispatch
            ' form, which may or may not be the same as the Console's
            '
            If _Style = FormStyle.Normal Then
                Dim node As NeedleTreeNode = SytarelMain.oConsole.GetSelectedNode

                If node IsNot Nothing Then

                    Dim Path As String = node.FullPath.Substring(node.FullPath.LastIndexOf("\"c) + 1) ' Just the file name

                    Try

                        '
                        ' Look for the root node in the selection's path, which will normally
                        ' be successful when the Dispatch form is not opened from the top of
                        ' the tree, but from deeper inside.
                        '
                        Dim BudgetPath As String = node.FullPath
                        ' Strips everything up to and including the segment equal to the root's
                        ' text, making the path relative to the root. Example: 'Srv\Budget A\Group
                        ' 1\Book' with root text 'Srv' gives test 'Srv\' (4 characters) and Path
                        ' 'Budget A\Group 1\Book'.
                        Dim tmp() As String = BudgetPath.Split("\"c)
                        Dim test As String = ""

                        For i As Int32 = 0 To tmp.Length - 1
                            test &= tmp(i) & "\"
                            If tmp(i) = myRootNode.Text Then
                                Path = node.FullPath.Substring(test.Length)
                                Exit For
                            End If
                        Next

                    Catch ex As Exception
                        ' Also reached when the Console selection is the connection node itself.
                        ' test then runs one character past FullPath and Substring throws, and the
                        ' last segment kept here then matches the root's FullPath below.
                        Path = node.FullPath.Substring(node.FullPath.LastIndexOf("\"c) + 1) ' Just the file name
                    End Try

                    '
                    ' When form is opened from the root node, test for Fenteno itself
                    '
                    If myRootNode.FullPath = Path Then

                        myRootNode.Checked = True

                    Else

                        '
                        ' Find the matching node below the root node and take the sibling
                        ' at the index of the Console's selected node
                        '
                        Try
                            ' The node is found by path and the sibling at the Console node's own
                            ' index is taken, which assumes both trees order siblings alike. Any
                            ' failure leaves selectedNode Nothing, so nothing is preselected.
                            selectedNode = SytarelMain.oNeedle.FormsControlFunctions.FindNode(myRootNode, Path).Parent.Nodes(node.Index)
                        Catch ex As Exception
                            '
                            ' Do not assume the typical Workbook selection when the node is the page heading
                            '
                        End Try

                        '
                        ' Note: selectedNode still remains defined in case it is appropriate to assign to
                        '       the matching node found on the Dispatch, it will then be checked
                        '       just after the tree is initialised with the checkboxes
                        '
                    End If

                End If

            End If

            InitialiseNodes(myRootNode)

            '
            ' If a selected node in the Console was returned above we now have
            ' a pointer to the matching node on the Dispatch
            '

            If selectedNode IsNot Nothing Then
                selectedNode.Checked = True

                selectedNode.EnsureVisible()

            End If

            If _Style = FormStyle.PassedGuidMode Then
                ' In this mode the Console preselection above was skipped, so only the passed
                ' workbooks start checked.
                SynchronisePassedGuids(tvDispatchItem.Nodes(0))
            End If

            SytarelMain.oConsole.StatusForm.Close()

            ' Runs after all checks are set, so the detail label reflects the initial selection.
            SynchroniseDispatch()

        Finally
            tvDispatchItem.EndUpdate()
        End Try

    End Sub

    Private Function InitialiseNodes(ByVal n As NeedleTreeNode) As Object

        Dim o As Console.ConsoleTreeItem = DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet
        Dim image As Images
        Dim returnValue As Object
        Dim i As Int32

        ' Container nodes end up with a Tag equal to the number of unassigned workbooks below
        ' them, which is 0 when every workbook has a dispatch path. The Tag is Nothing when no
        ' workbook lies below at all. Example: a group with one assigned and two unassigned
        ' workbooks gets Tag 2, and its budget adds that to the counts of its other groups.
        If TypeOf o Is TreeItemConnection Or _
                TypeOf o Is TreeItemBudget Or _
                TypeOf o Is TreeItemGroup _
                Then
            For i = 0 To n.Nodes.Count - 1
                ' The first child that returns a value seeds the Tag. A child returning Nothing
                ' leaves it unset, so a container stays Nothing only when no child produced a
                ' count.
                If n.Tag Is Nothing Then
                    n.Tag = InitialiseNodes(DirectCast(n.Nodes(i), NeedleTreeNode))
                Else
                    returnValue = InitialiseNodes(DirectCast(n.Nodes(i), NeedleTreeNode))
                    If returnValue IsNot Nothing Then
                        n.Tag = CInt(n.Tag) + CInt(returnValue)
                    End If
                End If

            Next

            '
            ' Decide on icon to use
            '
            Select Case True
                Case TypeOf o Is TreeItemConnection
                    image = Images.Fenteno
                Case TypeOf o Is TreeItemBudget
                    image = Images.Budget
                Case TypeOf o Is TreeItemGroup
                    image = Images.BudgetGroup
            End Select

            ' Must run after the children are visited, because AddCheckBox reads the Tag the loop
            ' has just summed.
            AddCheckBox(n, image)

            If n.Tag Is Nothing Then
                Return Nothing
            Else
                Return CType(n.Tag, Integer)
            End If


        ElseIf TypeOf o Is TreeItemFileWorkbook Then

            Dim tiwb As TreeItemFileWorkbook = DirectCast(o, TreeItemFileWorkbook)
            '
            ' Workbooks with an assigned dispatch path show the path and are tagged 0,
            ' workbooks without one are tagged 1 (unassigned)
            '
            If tiwb.Item.File.DispatchPath <> "" Then
                n.Text &= " (" & tiwb.Item.File.DispatchPath & ")"
                n.Tag = 0
            Else
                n.Tag = 1
            End If

            AddCheckBox(n, Images.Workbook)

            Return CType(n.Tag, Integer)

        Else

            AddCheckBox(n, -1)

            Return Nothing

        End If


    End Function

    ''' <summary>
    ''' A node with no Tag (nothing to dispatch beneath it) is greyed, collapsed and given no
    ''' interactive checkbox. Every other node stays selectable, including an all-assigned group
    ''' with Tag 0.
    ''' </summary>
    Private Sub AddCheckBox(ByVal n As NeedleTreeNode, ByVal iconIndex As Images)
        n.IconIndexExpanded = iconIndex
        n.IconIndexExpandedNot = iconIndex
        n.IconIndexNoChildren = iconIndex

        '
        ' Disablong checkboxes is not an issue, we can still report on the number of selected children
        '
        If n.Tag Is Nothing Then
            n.ForeColor = Color.Gray
            n.Collapse(False)
        Else
            n.IsCheckBoxInteractive = True
        End If

    End Sub

#End Region

#Region " Address database "

    Private Function DataProcess() As Boolean

        Dim oStatusBarDataItemProgress As GenericStatusBarDataItem
        Dim oStatusBarDataItemStatus As GenericStatusBarDataItem

        SytarelMain.MessageCollector = New MessageCollector
        SytarelMain.MessageCollector.AddCounter("DispatchSuccess")
        SytarelMain.MessageCollector.AddCounter("DispatchFailure")
        SytarelMain.MessageCollector.AddCounter("DispatchIgnoredSecurity")
        SytarelMain.MessageCollector.AddCounter("WorkbookCount")
        SytarelMain.MessageCollector.AddCounter("DispatchAdjustmentWorkbookIgnored")

        For i As Int32 = 0 To Me.tvDispatchItem.Nodes.Count - 1
            DataProcessCountSelectedWorkbooks(tvDispatchItem.Nodes(i))
        Next

        ' With nothing checked, False is returned and cmdOk_Click keeps the form open so the
        ' selection can be changed.
        If SytarelMain.MessageCollector.FindCounter("WorkbookCount").Value = 0 Then
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@DISPATCH_SELNO"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
            Return False
        End If

        ' Set before every run. DataProcessNode reads them for each adjustment workbook, and the
        ' Cancel flag stops both tree walks.
        IsAdjustmentWorkbooksOptionYesToAll = False
        IsAdjustmentWorkbooksOptionNoToAll = False
        IsAdjustmentWorkbooksOptionCancelled = False

        StatusBarData = New GenericStatusBarData(SytarelMain.oAgora.Translate("@DISPATCH_INPRO"))
        oStatusBarDataItemStatus = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Display))
        oStatusBarDataItemProgress = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Progress))
        oStatusBarDataItemProgress.Maximum = SytarelMain.MessageCollector.FindCounter("WorkbookCount").Value

        '
        ' Create Status form from generic class
        '
        frmStatus = New GenericStatusBar
        frmStatus.AddStatusBarData(StatusBarData)

        '
        ' Open the ZIP file connection
        ' 
        If CInt(DirectCast(cboDispatchStyle.SelectedItem, ComboBoxItem).Tag) = DispatchStyle.Archive Then

            ' Any existing archive at this path is removed first, so each run builds a new zip
            ' instead of adding to an old one. File.Delete does not throw when the file is absent.
            System.IO.File.Delete(txtDispatchDetail.Text)
            _ZipFile = New DiskFile(Me.txtDispatchDetail.Text)
            _ZipArchive = New ZipArchive(_ZipFile)

        End If

        Dim j As Int32
        For j = 0 To Me.tvDispatchItem.Nodes.Count - 1
            DataProcessNode(tvDispatchItem.Nodes(j))
            If IsAdjustmentWorkbooksOptionCancelled Then Exit For
        Next

        frmStatus.Close()
        StatusBarData = Nothing

        SytarelMain.MessageCollector.AddMessage("")
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMDISP", SytarelMain.MessageCollector.FindCounter("DispatchSuccess").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMDISPFAIL", SytarelMain.MessageCollector.FindCounter("DispatchFailure").Value.ToString))
        SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMIGNORSEC", SytarelMain.MessageCollector.FindCounter("DispatchIgnoredSecurity").Value.ToString))

        If SytarelMain.MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value <> 0 Then
            SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@WB_NUMIGNORADJ", SytarelMain.MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value.ToString))
        End If

        If IsAdjustmentWorkbooksOptionCancelled Then
            SytarelMain.MessageCollector.AddMessage("")
            SytarelMain.MessageCollector.AddMessage(SytarelMain.oAgora.Translate("@OPERATION_ABRT"))
        End If

        Dim Metrics As New WindowMetricDetail("SYTAREL", "wmDispatch2FSReport" & _ConnectionClone.AlchemyConnectionIndex.ToString)
        SytarelMain.MessageCollector.Report(SytarelMain.oAgora.Translate("@DISPATCH_REPRT"), Metrics, AddressOf HelpClick)

        Return True

    End Function

    Private Sub DataProcessCountSelectedWorkbooks(ByVal n As NeedleTreeNode)

        Dim wb As VbmBudgetFileItemHelperWorkbook

        If n.Nodes.Count = 0 Then

            If n.Checked Then
                ' If the tree view item is unchecked then it is not processed
                Try
                    ' Non-workbook leaves fail this cast and are not counted, as in
                    ' DataProcessNode, so the progress Maximum equals the number of progress
                    ' steps.
                    wb = DirectCast(DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                    SytarelMain.MessageCollector.FindCounter("WorkbookCount").Value += 1
                Catch ex As Exception
                    ' Its not been initialised as a TreeItemFileWorkbook, and
                    ' therefore is not selectable, hence should be ignored
                End Try
            End If

        Else

            Dim i As Int32
            For i = 0 To n.Nodes.Count - 1
                DataProcessCountSelectedWorkbooks(DirectCast(n.Nodes(i), NeedleTreeNode))
            Next

        End If

    End Sub

    Private Sub DataProcessNode(ByVal n As NeedleTreeNode)

        ' Items(0) and Items(1) rely on DataProcess adding the status item before the progress
        ' item.
        Dim oStatusBarDataItemStatus As GenericStatusBarDataItem = DirectCast(StatusBarData.Items(0), GenericStatusBarDataItem)
        Dim oStatusBarDataItemProgress As GenericStatusBarDataItem = DirectCast(StatusBarData.Items(1), GenericStatusBarDataItem)
        Dim wb As VbmBudgetFileItemHelperWorkbook
        Dim bu As VbmBudgetUser
        Dim IsLeaf As Boolean
        Dim IsToBeProcessed As Boolean
        Dim u As VbmUser
        Dim targetPath As String
        Dim replyYesNo As Integer

        If n.Nodes.Count = 0 Then

            If n.Checked Then
                ' If the tree view item is unchecked then it is not processed
                Try
                    ' A checked leaf that is not a workbook fails this cast. The outer Catch only
                    ' logs it, so the leaf is neither counted nor reported.
                    wb = DirectCast(DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                    oStatusBarDataItemStatus.Text = wb.File.Name
                    oStatusBarDataItemProgress.Value += 1
                    frmStatus.Show()

                    '
                    ' Connection had a "stamped" root folder, now get the workbook
                    '
                    If Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(wb.File.FileGuid) Is Nothing Then

                        ' The workbook row is looked up again by file guid. One removed since the
                        ' tree was built is reported as deleted by another user and counted as a
                        ' failure.
                        SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_FAIL") & " (" & SytarelMain.oAgora.Translate("@DELETE_BYOTHER") & ")")
                        SytarelMain.MessageCollector.FindCounter("DispatchFailure").Value += 1

                    Else

                        IsLeaf = True
                        IsToBeProcessed = False

                        u = Connection.Filter.CurrentUser
                        bu = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(u.UserId, wb.File.Guid)

                        ' Select Case False enters the branch only when ProfileGrantsAccessTo
                        ' returns False. Users whose profile grants LS_GB_DEF skip the per-budget
                        ' check.
                        Select Case False
                            Case SytarelMain.oAgora.User.ProfileGrantsAccessTo(u.UserName, Agora.Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_ACCESS)

                                ' With no budget user row, or with bit 4096 clear in its
                                ' Permissions, the workbook is counted as ignored for security,
                                ' not as failed.
                                If bu Is Nothing Then
                                    SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_IGNOR") & " (" & SytarelMain.oAgora.Translate("@USER_NOACBUD") & ")")
                                    SytarelMain.MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                                    IsLeaf = False
                                Else
                                    If (bu.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDispatch) = 0 Then
                                        SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_IGNOR") & " (" & SytarelMain.oAgora.Translate("@SEC_PERM_NOPRC") & ")")
                                        SytarelMain.MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                                        IsLeaf = False
                                    End If
                                End If
                        End Select

                        If IsLeaf Then

                            If Connection.Database.TableHandlers.BudgetGroup.FindByGuid(wb.File.BudgetGroupGuid).IsAdjustmentGroup Then

                                ' Once a to-all answer is held, later adjustment workbooks take it
                                ' without asking.
                                If IsAdjustmentWorkbooksOptionNoToAll Or IsAdjustmentWorkbooksOptionYesToAll Then
                                    IsToBeProcessed = IsAdjustmentWorkbooksOptionYesToAll
                                Else
                                    replyYesNo = SytarelMain.SafeMessageYesNoBothAllCancel(SytarelMain.oAgora.Translate("@WB_PROC_ADJ?", wb.File.Name), "", System.Drawing.SystemIcons.Question)
                                    Select Case replyYesNo
                                        Case 0 ' Yes
                                            IsToBeProcessed = True
                                        Case 1 ' No
                                            IsToBeProcessed = False
                                        Case 2 ' Yes to all
                                            IsToBeProcessed = True
                                            IsAdjustmentWorkbooksOptionYesToAll = True
                                        Case 3 ' No to all
                                            IsToBeProcessed = False
                                            IsAdjustmentWorkbooksOptionNoToAll = True
                                        Case 4 ' Cancel
                                            IsAdjustmentWorkbooksOptionCancelled = True
                                            ' Cancel leaves this workbook unreported. The flag
                                            ' stops every enclosing DataProcessNode loop and the
                                            ' loop in DataProcess, and the report then adds the
                                            ' aborted line.
                                            Exit Sub
                                    End Select
                                End If

                                If Not IsToBeProcessed Then
                                    SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_IGNOR") & " (" & SytarelMain.oAgora.Translate("@WB_ADJ") & ")")
                                    SytarelMain.MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value += 1
                                End If

                            Else

                                IsToBeProcessed = True

                            End If

                            If IsToBeProcessed Then

                                targetPath = ""

                                Select Case DirectCast(cboDispatchStyle.SelectedItem, ComboBoxItem).Tag

                                    Case DispatchToFileSystem.DispatchStyle.FilePath

                                        ' A workbook's own dispatch path takes precedence. The
                                        ' text box only supplies the folder for workbooks without
                                        ' one, which is why it is mandatory only while such a
                                        ' workbook is checked.
                                        If wb.File.DispatchPath <> "" Then
                                            targetPath = wb.File.DispatchPath
                                        Else
                                            targetPath = Me.txtDispatchDetail.Text
                                        End If

                                    ' Archive workbooks are first written to a fixed folder under
                                    ' the user's temp path and copied into the zip from there.
                                    Case DispatchStyle.Archive

                                        '
                                        ' A TMP file will be taken as the target into this location before
                                        ' adding to the zip file (to be exetracted afterwards again
                                        ' 
                                        targetPath = System.IO.Path.GetTempPath & "Renverex\SYTAREL\"

                                End Select

                                Try

                                    ' The separator is added only when missing, so 'C:\Out' and
                                    ' 'C:\Out\' both give 'C:\Out\Book'.
                                    If Not targetPath.EndsWith(IO.Path.DirectorySeparatorChar) Then
                                        targetPath &= IO.Path.DirectorySeparatorChar
                                    End If
                                    targetPath &= wb.File.Name

                                    '
                                    ' Potential use case, another user having the same file open, so if possible,
                                    ' we need to test whether the file is locked
                                    '
                                    If SytarelMain.oNeedle.IsFileInUse(targetPath) Then

                                        SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_FAIL") & " (" & SytarelMain.oAgora.Translate("@FILE_INUSE") & ")")
                                        SytarelMain.MessageCollector.FindCounter("DispatchFailure").Value += 1

                                    Else

                                        '
                                        ' Existing file signature does not matter: we simply want to create it.
                                        '
                                        If Not (SytarelMain.oNeedle.ByteArrayToFile(QuickCompression.Decompress(wb.Workbook.FileImage), targetPath)) Then

                                            SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_FAIL") & " (" & SytarelMain.oAgora.Translate("@FAILED_WRITE") & ")")
                                            SytarelMain.MessageCollector.FindCounter("DispatchFailure").Value += 1

                                        Else

                                            If CInt(DirectCast(cboDispatchStyle.SelectedItem, ComboBoxItem).Tag) = DispatchStyle.Archive Then

                                                Dim z As New DiskFile(targetPath)

                                                ' Zip entries are keyed by file name alone, so two
                                                ' selected workbooks with the same name from
                                                ' different groups collide here. The second one is
                                                ' reported as failed, its temporary file is removed,
                                                ' and Exit Try skips the timestamp.
                                                If _ZipArchive.GetFile(z.Name).Exists Then

                                                    z.Delete()

                                                    SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_FAIL") & " (" & SytarelMain.oAgora.Translate("@ZIP_EXISTSIN") & ")")
                                                    SytarelMain.MessageCollector.FindCounter("DispatchFailure").Value += 1
                                                    Exit Try

                                                Else

                                                    z.CopyTo(_ZipArchive, False)

                                                End If

                                            End If

                                            ' Timestamp dispatch time of workbook
                                            wb.File.DateDispatched = Connection.GetDateTime()
                                            ' Reached only after the file was written and, for an
                                            ' archive, added to the zip. Failed or duplicate
                                            ' workbooks are never stamped or audited as
                                            ' Dispatched.
                                            _ConnectionClone.Database.TableHandlers.BudgetFileWorkbookFile.Update(wb, VbmAuditMessageStyle.Dispatched, False, Nothing)
                                            SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_SCESS"))
                                            SytarelMain.MessageCollector.FindCounter("DispatchSuccess").Value += 1

                                        End If

                                    End If

                                Catch ex As Exception

                                    ' An exception while writing or stamping fails only this
                                    ' workbook, and the walk carries on with the next.
                                    SytarelMain.MessageCollector.AddMessage(n.FullPath & " " & SytarelMain.oAgora.Translate("@DISPATCH_FAIL"))
                                    SytarelMain.MessageCollector.FindCounter("DispatchFailure").Value += 1

                                End Try

                            End If

                        End If

                    End If

                    wb = Nothing

                    GC.Collect()

                Catch ex As Exception
                    ' Its not been initialised as a TreeItemFileWorkbook, and
                    ' therefore is not selectable, hence should be ignored
                    SytarelMain.oNeedle.Debug.Diagnostic(ex.Message)
                End Try

            End If

        Else

            Dim i As Int32
            For i = 0 To n.Nodes.Count - 1
                DataProcessNode(DirectCast(n.Nodes(i), NeedleTreeNode))
                If IsAdjustmentWorkbooksOptionCancelled Then Exit For
            Next

        End If

    End Sub

#End Region

#Region " Control Flow "

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
        Exit Sub
    End Sub

    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        ' Defaults and window metrics are saved before validation, so they persist even when the
        ' dispatch is refused.
        PersistDefaultValues()

        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        ValidateForm()

        ' ValidateSelectedWorkbooks puts duplicate-name errors on lblInstruction. They stop the
        ' run with a message box before the controls are validated in general.
        If Not (ErrorProvider.GetError(lblInstruction) = "") Then

            SytarelMain.SafeMessage(ErrorProvider.GetError(lblInstruction), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)

        Else

            If SytarelMain.oNeedle.FormValidation.ValidateFormForContinue( _
                    Me.Controls, _
                    ErrorProvider, _
                    SytarelMain.ProjectDisplayName, _
                    False, _
                    True _
                ) Then

                Dim success = DataProcess()

                ' Checked whether or not anything was dispatched. When the display cannot be
                ' brought up to date, the form is closed through Abort.
                If Not Connection.EnsureDisplayIsUpToDate Then
                    Abort()
                    Exit Sub
                End If

                If Not success Then
                    Exit Sub
                End If

                Me.Close()

            End If

        End If

    End Sub

#End Region

#Region " Anonymous event locking "

    Private myIsExpandingReportFolder As Boolean

#End Region

#Region " Select Checkboxes "

    Private Sub tvDispatchItem_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) _
            Handles tvDispatchItem.BeforeExpand
        ' Ignores a BeforeExpand raised while a previous one is still being handled here.
        If myIsExpandingReportFolder Then Return
        myIsExpandingReportFolder = True
        Dim reload As Boolean
        Dim n As Console.TreeNodeExtender = DirectCast(e.Node, Console.TreeNodeExtender)
        If n.ConsoleTreeItemGet.Expand(reload, Nothing) Then
            e.Cancel = False
            If reload Then
                n.Synchronise()                     ' Items also have children loaded
            End If
        Else
            e.Cancel = True
        End If
        myIsExpandingReportFolder = False

    End Sub

#End Region

#Region " Select Checkboxes "

    Private Function ContainsAtLeastOneSelectedUnassignedWorkbook(ByVal n As NeedleTreeNode) As Boolean

        Dim o As Console.ConsoleTreeItem = DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet
        Dim Count As Int32
        Dim outputInclude As Boolean

        If TypeOf o Is TreeItemConnection Or _
                TypeOf o Is TreeItemBudget Or _
                TypeOf o Is TreeItemGroup _
                Then

            ' A container is searched only when it is partly or fully checked and its Tag shows an
            ' unassigned workbook below. Nothing or 0 prunes the whole subtree.
            If n.CheckState = CheckState.Unchecked Then

                ' No need to search
                Return False

            ElseIf n.Tag Is Nothing Then

                ' No need to search
                Return False

            ElseIf CInt(n.Tag) = 0 Then

                ' No need to search
                Return False

            End If

            For Count = 0 To n.Nodes.Count - 1
                outputInclude = ContainsAtLeastOneSelectedUnassignedWorkbook(DirectCast(n.Nodes(Count), NeedleTreeNode))
                If outputInclude Then
                    Return True
                End If
            Next

            Return False

        ElseIf TypeOf o Is TreeItemFileWorkbook Then

            ' Tag 1 marks a workbook without a dispatch path. Only a checked one of those makes
            ' the folder in the text box mandatory.
            If n.CheckState = CheckState.Checked And CInt(n.Tag) = 1 Then
                Return True
            End If

            Return False

        Else

            Return False

        End If


    End Function

    Private Sub tvDispatchItem_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) _
            Handles tvDispatchItem.AfterCheck
        SynchroniseDispatch()
        ValidateDispatch()
    End Sub

    Private Sub SynchroniseDispatch()

        Try
            Select Case DirectCast(cboDispatchStyle.SelectedItem, ComboBoxItem).Tag
                Case DispatchStyle.FilePath
                    lblDispatchDetail.Text = SytarelMain.oAgora.Translate("@FILEPATH_UNASS")
                    If ContainsAtLeastOneSelectedUnassignedWorkbook(Me.tvDispatchItem.Nodes(0)) Then
                        ' Bold marks the detail as mandatory. In file path mode it is bold only
                        ' while a checked workbook lacks a dispatch path, and in archive mode
                        ' always.
                        lblDispatchDetail.Font = New Font(txtDispatchDetail.Font, FontStyle.Bold)
                    Else
                        lblDispatchDetail.Font = New Font(txtDispatchDetail.Font, FontStyle.Regular)
                    End If
                Case DispatchStyle.Archive
                    lblDispatchDetail.Text = SytarelMain.oAgora.Translate("@ZIP_FILENAME")
                    lblDispatchDetail.Font = New Font(txtDispatchDetail.Font, FontStyle.Bold)
            End Select
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Validation "

#Region " General "

    Private Sub InitialiseErrorProvider()
        With Me.ErrorProvider
            .BlinkStyle = ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(Me.txtDispatchDetail, ErrorIconAlignment.MiddleRight)
            ' Negative padding places the error icon inside the right edge of the text box.
            .SetIconPadding(Me.txtDispatchDetail, -18)
        End With
    End Sub

    Private Sub txtDispatchDetail_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles txtDispatchDetail.Validating
        ValidateDispatch()
    End Sub

    Private Sub ValidateForm()
        ValidateDispatch()
    End Sub

    Private Sub ValidateDispatch()

        ' While duplicate names are selected, the folder and zip checks are not run.
        If ValidateSelectedWorkbooks() Then
            Exit Sub
        End If

        ValidateUnassignedFilePath()

        ValidateZipFileName(False)

    End Sub

    Private Function ValidateSelectedWorkbooks() As Boolean

        Dim workbookName As String
        Try
            Dim listNames As New Generic.List(Of String)
            Dim listCheck As Generic.List(Of NeedleTreeNode)
            For i As Int32 = 0 To tvDispatchItem.Nodes.Count - 1
                listCheck = FindSelectedWorkbooksUnderNode(tvDispatchItem.Nodes(i))
                listNames.Clear()
                For q As Int32 = 0 To listCheck.Count - 1
                    workbookName = listCheck(q).Text
                    ' Names are compared per top-level node using the node text, and for an
                    ' assigned workbook that text ends in its dispatch path in brackets. Two
                    ' workbooks of the same name clash here only when both lack a path or share
                    ' one. In archive mode, same names with different paths still meet at the zip
                    ' check in DataProcessNode.
                    If listNames.Contains(workbookName) Then
                        ErrorProvider.SetError(lblInstruction, SytarelMain.oAgora.Translate("@DISPATCH_SAME", workbookName))
                        Return True
                    End If
                    listNames.Add(workbookName)
                Next
            Next
            ErrorProvider.SetError(lblInstruction, "")
            Return False
        Catch ex As Exception
            ' After an unexpected error the function falls through and returns False, so the
            ' remaining checks still run.
            SytarelMain.SafeMessage(ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
        End Try

    End Function

    Private Function FindSelectedWorkbooksUnderNode(ByVal root As NeedleTreeNode) As Generic.List(Of NeedleTreeNode)

        Dim outputList As New Generic.List(Of NeedleTreeNode)
        Try
            If root.Nodes.Count = 0 And root.Checked Then
                outputList.Add(root)
            End If
            For i As Int32 = 0 To root.Nodes.Count - 1
                outputList.AddRange(FindSelectedWorkbooksUnderNode(DirectCast(root.Nodes(i), NeedleTreeNode)))
            Next
        Catch ex As Exception
        End Try
        Return outputList

    End Function

    Private Sub ValidateUnassignedFilePath()
        Try
            If CInt(DirectCast(Me.cboDispatchStyle.SelectedItem, ComboBoxItem).Tag) <> DispatchStyle.FilePath Then
                Exit Sub
            End If
            ' The folder is mandatory only while some checked workbook has no dispatch path. An
            ' empty text box is otherwise accepted, but a non-empty one must name an existing
            ' directory.
            If ContainsAtLeastOneSelectedUnassignedWorkbook(Me.tvDispatchItem.Nodes(0)) Then
                If Not SytarelMain.oNeedle.FormValidation.ValidateMandatory(txtDispatchDetail, lblDispatchDetail.Text, ErrorProvider) Then
                    Exit Sub
                End If
            End If
            If txtDispatchDetail.Text <> "" Then
                If Not Directory.Exists(txtDispatchDetail.Text) Then
                    ErrorProvider.SetError(Me.txtDispatchDetail, SytarelMain.oAgora.Translate("@INVALID_GEN", "@FILEPATH", txtDispatchDetail.Text))
                    Exit Sub
                End If
            End If
            ErrorProvider.SetError(Me.txtDispatchDetail, "")
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Tests the value of the Dispatch Detail containing the dispatch (ZIP) file
    ''' name and sets an error message on the detail when it is not valid.
    ''' Empty string value is an error
    ''' </summary>
    ''' <remarks>Multi objective function in order to reduce the amount of code that is
    ''' hidden within event functions, hence any error messages set on the Detail box
    ''' are just set by these tests</remarks>
    Private Sub ValidateZipFileName(ByVal ignoreExtension As Boolean)

        If CInt(DirectCast(Me.cboDispatchStyle.SelectedItem, ComboBoxItem).Tag) <> DispatchStyle.Archive Then
            Exit Sub
        End If
        If Not SytarelMain.oNeedle.FormValidation.ValidateMandatory(Me.txtDispatchDetail, lblDispatchDetail.Text, ErrorProvider) Then Exit Sub
        '
        ' Note: if the file does not exist it will by definition not be a 
        '       directory
        '
        If Me.txtDispatchDetail.Text <> "" Then

            ' Callers passing False are Validating, OK and the browse button, and there a wrong
            ' extension is repaired by appending .zip: 'budgets' becomes 'budgets.zip' and 'a.b'
            ' becomes 'a.b.zip'. TextChanged passes True so typing is never rewritten and a bad
            ' extension is reported instead. The appended text raises TextChanged, which stores it
            ' and rechecks with True.
            If Not ignoreExtension Then

                If System.IO.Path.GetExtension(Me.txtDispatchDetail.Text).ToUpper <> ".ZIP" Then
                    ' Do not bother with error message, it is not a valid format other than a file with a .zip extension
                    ' typing the full stop (.) is not difficult, but the convention is not to erptoect the user from these issues
                    ' but to try and help by "guessing" (fixing) it
                    '
                    ' Tested behaivour:
                    ' Filename == "a.b.blah"    -> Extension = ".blah"
                    ' Filename == "a.b"         -> Extension = ".b"
                    ' Filename == "a"           -> Extension = ""
                    ' Filename == "a."          -> Extension = "."
                    Me.txtDispatchDetail.Text &= ".zip"
                End If

            Else

                If System.IO.Path.GetExtension(Me.txtDispatchDetail.Text).ToUpper <> ".ZIP" Then
                    ErrorProvider.SetError(Me.txtDispatchDetail, SytarelMain.oAgora.Translate("@INVALID_GEN", "@FILE_EXTENSION", System.IO.Path.GetExtension(Me.txtDispatchDetail.Text)))
                    Exit Sub
                End If

            End If

            ' Test for an invalid filename
            Dim existingFileName As String
            Dim isValidFileName As Boolean = False

            Try
                '
                ' Confirm the file name and path are valid file path characters
                '
                existingFileName = System.IO.Path.GetDirectoryName(Me.txtDispatchDetail.Text)                   ' Extract the path
                '
                ' Make sure that the path ends with a "separator" (for comparison purposes).
                '
                If Not existingFileName.EndsWith(IO.Path.DirectorySeparatorChar) Then
                    existingFileName &= IO.Path.DirectorySeparatorChar
                End If
                existingFileName &= System.IO.Path.GetFileName(Me.txtDispatchDetail.Text)
                ' GetFullPath equals the rebuilt path only for an absolute path with valid
                ' characters. 'C:\Out\b.zip' passes. 'b.zip' is rebuilt as '\b.zip' but expands
                ' against the current directory, so it fails. Invalid characters throw and leave
                ' isValidFileName False.
                If System.IO.Path.GetFullPath(Me.txtDispatchDetail.Text) = existingFileName Then
                    isValidFileName = True                                                                      ' All characters are valid
                End If
            Catch
            End Try
            If Not isValidFileName Then
                ErrorProvider.SetError(Me.txtDispatchDetail, SytarelMain.oAgora.Translate("@INVALID_GEN", "@FILENAME", Me.txtDispatchDetail.Text))
                Exit Sub
            End If

            ' Finally validate existence of the directory
            If Not System.IO.Directory.Exists(System.IO.Path.GetDirectoryName(Me.txtDispatchDetail.Text)) Then
                ErrorProvider.SetError(Me.txtDispatchDetail, SytarelMain.oAgora.Translate("@INVALID_GEN", "@FILEPATH", System.IO.Path.GetDirectoryName(Me.txtDispatchDetail.Text)))
                Exit Sub
            End If

        End If

        ErrorProvider.SetError(Me.txtDispatchDetail, "")

    End Sub

#End Region

#End Region

#Region " Details "

    Private Sub InitialiseDispatchStyle()
        With cboDispatchStyle
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .DisplayMember = "Text"

            Dim itm As ComboBoxItem

            itm = New ComboBoxItem(SytarelMain.oAgora.Translate("@FILEPATH"))
            itm.Tag = DispatchStyle.FilePath
            .Items.Add(itm)

            itm = New ComboBoxItem(SytarelMain.oAgora.Translate("@BGT_ZIP_NAME"))
            itm.Tag = DispatchStyle.Archive
            .Items.Add(itm)

            .SelectedIndex = 0

        End With
    End Sub

    Private Sub cboDispatchStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cboDispatchStyle.SelectedIndexChanged
        Try
            txtDispatchDetail.Text = _DefaultValues(CInt(DirectCast(cboDispatchStyle.SelectedItem, ComboBoxItem).Tag))
            SynchroniseDispatch()
            ValidateDispatch()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdAssistDispatchDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cmdAssistDispatchDetail.Click
        '
        ' enables and adapts to the currently selected dispatch style setting the
        ' directory for all files for Style = FilePath or the zip file
        ' for style = Archive
        '
        Select Case DirectCast(Me.cboDispatchStyle.SelectedItem, ComboBoxItem).Tag

            Case DispatchStyle.FilePath
                Dim fb As New FolderBrowserDialog
                fb.Description = SytarelMain.oAgora.Translate("@SELECT_PLS3%", "@FILEPATH")
                fb.ShowNewFolderButton = True
                fb.SelectedPath = txtDispatchDetail.Text
                If fb.ShowDialog <> DialogResult.OK Then Exit Sub
                txtDispatchDetail.Text = fb.SelectedPath

            Case DispatchStyle.Archive
                Dim fd As New OpenFileDialog
                fd.Filter = SytarelMain.oAgora.Translate("@FILE_FILTER1", "@BGT_ZIP_NAME", "zip")
                fd.Multiselect = False
                fd.RestoreDirectory = True
                ' CheckFileExists is off so a new archive name can be chosen. A name without a
                ' .zip extension is dropped and the previous text is kept.
                fd.CheckFileExists = False
                fd.AddExtension = True
                fd.FileName = txtDispatchDetail.Text
                If fd.ShowDialog = DialogResult.OK Then
                    If Not System.IO.Path.HasExtension(fd.FileName) Then
                        Exit Sub
                    End If
                    If System.IO.Path.GetExtension(fd.FileName).ToUpper <> ".ZIP" Then
                        Exit Sub
                    End If
                    txtDispatchDetail.Text = fd.FileName
                End If

        End Select

        ValidateForm()

        Exit Sub

    End Sub

    ''' <summary>
    ''' Loads data from a Tag Line from the Client object
    ''' </summary>        
    ''' <remarks>Empty string is returned when no file or no tagline is loaded. Each tag line contains 
    ''' two default values for each type of dispatch
    ''' </remarks>
    Private Sub RestoreDefaultValues()
        Dim result As String = SytarelMain.oAgora.Client.GetValue("SYTAREL", "wmDispatch2FSDefaults" & _ConnectionClone.AlchemyConnectionIndex.ToString)
        Dim lines() As String

        If result <> "" Then
            Try
                ' The stored value is three lines joined by LF: the style, the FilePath default
                ' and the Archive default. Example: '1' LF 'C:\Out' LF 'C:\Out\budgets.zip'. A
                ' malformed value stops parsing, and whatever was added so far is kept.
                lines = result.Split(New Char() {vbLf})
                ' The stored style is used directly as a combo index, so the items must stay in
                ' DispatchStyle order. This raises cboDispatchStyle_SelectedIndexChanged before
                ' the two values below are added. InitialiseForm sets the text box from
                ' _DefaultValues afterwards.
                cboDispatchStyle.SelectedIndex = CInt(lines(0))
                _DefaultValues.Add(lines(1))
                _DefaultValues.Add(lines(2))
            Catch
            End Try
        End If

        ' Pads the list to one entry per DispatchStyle, so that indexing by style in TextChanged
        ' and PersistDefaultValues is in range.
        While _DefaultValues.Count <> 2
            _DefaultValues.Add("")
        End While

    End Sub

    ''' <summary>
    ''' save defaults to registry
    ''' </summary>
    Private Sub PersistDefaultValues()
        Dim value As New System.Text.StringBuilder

        ' Writes the LF-separated format RestoreDefaultValues reads: the style number first, then
        ' the FilePath and Archive defaults.
        value.Append(CInt(DirectCast(Me.cboDispatchStyle.SelectedItem, ComboBoxItem).Tag).ToString)
        For i As Integer = 0 To 1
            value.Append(vbLf)
            value.Append(_DefaultValues(i))
        Next

        Try
            ' Catching exceptions are an ANTI-PATTERN, however in this case 
            ' the issue is outside our control and we don't want to interrupt
            ' the user in their workflow for something trivial.... so we catch
            ' it here....
            SytarelMain.oAgora.Client.SetValue("SYTAREL", "wmDispatch2FSDefaults" & _ConnectionClone.AlchemyConnectionIndex.ToString, value.ToString)
        Catch ex As Exception
            SytarelMain.oNeedle.Debug.Diagnostic(ex.Message)
        End Try


    End Sub

    Private Sub txtDispatchDetail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDispatchDetail.TextChanged
        Dim value As Integer = CInt(DirectCast(cboDispatchStyle.SelectedItem, ComboBoxItem).Tag)
        ' Each style keeps its own last-entered value, so switching style in the combo brings back
        ' the other text instead of losing it.
        _DefaultValues(value) = txtDispatchDetail.Text
        ValidateUnassignedFilePath()
        ValidateZipFileName(True)
    End Sub

#End Region

#Region " Help "

    Private Sub HelpClick(ByVal sender As Object, ByVal e As System.EventArgs)
        SytarelMain.oAgora.HelpDisplay("SYTAREL:DispatchFileSystem")
    End Sub

#End Region

#Region " Context Menu "

    Private Sub tvDispatchItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvDispatchItem.MouseDown

        Try
            If e.Button = MouseButtons.Right Then
                Dim n As NeedleTreeNode
                Dim tv As NeedleTreeView = DirectCast(sender, NeedleTreeView)
                ' A click on empty space yields no node, and the resulting exception is swallowed
                ' by the Catch.
                n = tv.HitTest(e.X, e.Y).Node
                ' Remove the standard shortcut menu from the tree node
                n.ContextMenuStrip = Nothing
            End If
        Catch ex As Exception
        End Try

    End Sub

#End Region

#Region " Public Properties "

    Private Enum FormStyle
        Normal
        PassedGuidMode
    End Enum

    Private _Style As FormStyle

    Private _PassedGuids As Generic.List(Of String)

    Private IsAdjustmentWorkbooksOptionYesToAll As Boolean
    Private IsAdjustmentWorkbooksOptionNoToAll As Boolean
    Private IsAdjustmentWorkbooksOptionCancelled As Boolean

    ''' <summary>
    ''' Accepts a list of guids which uniquely identify workbooks that are to be dispatched
    ''' the PassedGuidMode property used as constan, the constructor form load event will
    ''' check the type and presence of the Guids property to set this accordingly
    ''' </summary>
    ''' <value>list of guids that are to be set as checked when the value is non-null</value>
    ''' <remarks>whilst users should be able to change the checkbox selection as normal, the 
    ''' variable _Style will be PassedGuidMode only when this has been explicitly set as 
    ''' non-nothing</remarks>
    Public Property Guids() As Generic.List(Of String)
        Get
            Return _PassedGuids
        End Get
        Set(ByVal value As Generic.List(Of String))
            If value Is Nothing Then
                _PassedGuids = New Generic.List(Of String)
                _Style = FormStyle.Normal
            Else
                _PassedGuids = value
                _Style = FormStyle.PassedGuidMode
                If tvDispatchItem.Nodes.Count > 0 Then
                    SynchronisePassedGuids(tvDispatchItem.Nodes(0))
                    SynchroniseDispatch()
                End If
            End If
        End Set
    End Property

    Private Sub SynchronisePassedGuids(ByVal n As NeedleTreeNode)
        If n Is Nothing Then
            Exit Sub
        End If
        Dim i As Integer
        Dim m As TreeItemBase
        m = DirectCast(DirectCast(n, Console.TreeNodeExtender).ConsoleTreeItemGet(), TreeItemBase)
        For i = 0 To n.Nodes.Count - 1
            SynchronisePassedGuids(CType(n.Nodes(i), NeedleTreeNode))
        Next
        ' Children are visited first. Any node, container or workbook, whose Guid is in the list
        ' is checked.
        If _Style = FormStyle.PassedGuidMode AndAlso _PassedGuids.IndexOf(m.Guid) <> -1 Then
            n.CheckState = CheckState.Checked
        End If
    End Sub

#End Region

End Class
