' Lets the user pick budget workbooks, grouped under their contacts, and email them with optional
' extra attachments through SMTP or MAPI. On load the form reads the workbook file list and sorts
' it so that records of one contact sit together. It builds a tree of contact, budget, group path
' and workbook nodes, then pre-checks nodes from the console selection or from a passed GUID list.
' Validation keeps error icons on the sender, the tree and the attachment list; OK saves subject,
' message and attachment paths, then runs the dispatch. Dispatch walks each selected contact,
' applies existence, security and adjustment-group checks per workbook, decompresses each workbook
' to a temporary file (inside a per-contact zip when zipping is chosen), stamps it dispatched and
' sends one email per contact, tallying shared counters that end in a report.
#Region "Imports"
Imports Agora.Needle
Imports Agora.Engine
#End Region

''' <summary>
''' Besides being the dispatch form, the class is its own comparer: InitialiseDispatchItems passes
''' Me to List.Sort, so Compare decides the order in which workbook records reach the tree.
''' </summary>
Public Class DispatchViaEmail
    Implements System.Collections.Generic.IComparer(Of VbmBudgetFileItemHelperWorkbook)

#Region "Enumerators"
    ''' <summary>
    ''' Selects how SynchroniseNodes pre-checks the tree: Normal follows the node selected in the
    ''' console, PassedGuidMode follows the Guids list. The Guids setter switches between them, and
    ''' a form whose Guids was never set stays Normal because that is the zero value.
    ''' </summary>
    Private Enum FormStyle
        Normal = 0
        PassedGuidMode = 1
    End Enum
    ''' <summary>
    ''' Positions in the tree's icon list; they hold only because InitaliseIcons adds the four icons
    ''' in this same order, and BuildPathToItem writes the matching literals 0 to 3 rather than
    ''' these names.
    ''' </summary>
    Private Enum Images
        Contact = 0
        Budget = 1
        BudgetGroup = 2
        Workbook = 3
    End Enum
#End Region

#Region "Procedures"

#Region "Declarations"
    ''' <summary>
    ''' Index into SYTARELMain.ConnectionData; every database call goes through the Connection
    ''' property built from it, so the constructor sets it before Load runs.
    ''' </summary>
    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' Window placement record handed to LoadToForm when the form is prepared and to SaveFromForm
    ''' on OK and on closing.
    ''' </summary>
    Private _WindowMetrics As WindowMetricDetail
    Private myRootNode As Agora.Console.TreeNodeExtender
    Private StatusBarData As GenericStatusBarData
    Private frmStatus As GenericStatusBar
    Private EnumeratorGuid As String
    Private EnumeratorStatus As VbmBudgetFileProcessingStatus
    Private EnumeratorDateTransferred As Date
    Private ErrorProvider As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' The zip built from the extra attachments; each selected contact gets a copy of this file, so
    ''' it must exist before DataProcessDispatchUsingArchive starts.
    ''' </summary>
    Private _ZipFileAttachments As Xceed.FileSystem.DiskFile
    Private _ZipArchiveAttachments As Xceed.Zip.ZipArchive
    ''' <summary>
    ''' Workbook file records loaded once when the form is prepared and sorted so that equal contact
    ''' GUIDs are adjacent; SynchroniseNodes relies on that adjacency to make one node per contact.
    ''' </summary>
    Private DispatchItems As System.Collections.Generic.List(Of VbmBudgetFileItemHelperWorkbook)
    ''' <summary>
    ''' Renewed by each DataProcess run; DataProcessSendEmail stores an 'AlreadyReported-' key per
    ''' failing attachment path here so that a file failing for several contacts is reported and
    ''' counted once.
    ''' </summary>
    Private _ErrorMessageCollector As MessageCollector
    ''' <summary>
    ''' Last form handed out by GetForm; each call replaces it with a new form and Form_Closed
    ''' clears it.
    ''' </summary>
    Private Shared _Instance As DispatchViaEmail
    Private _IsAborting As Boolean
#End Region

#Region "Class Interface"
    ''' <summary>
    ''' Builds the designer controls and remembers the connection; no data is read until Form_Load,
    ''' so Guids can be set between construction and showing.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
    End Sub
    ''' <summary>
    ''' Always creates a fresh form rather than returning one already open, and records it in
    ''' _Instance.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As DispatchViaEmail
        _Instance = New DispatchViaEmail(ConnectionIndex)
        Return _Instance
    End Function
    ''' <summary>
    ''' Flags the abort and closes, which still runs the Closing and Closed handlers; cmdOk_Click
    ''' calls this when the connection display cannot be brought up to date.
    ''' </summary>
    Public Sub Abort()
        _IsAborting = True
        Me.Close()
    End Sub
    ''' <summary>
    ''' Runs once closing has finished: tells the connection's form controller this form is gone,
    ''' drops the shared reference and disposes the form, so nothing may use this instance
    ''' afterwards.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Connection.FormControllers.DispatchViaEmail.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub
#End Region

#Region "Declarations and Properties"
    ''' <summary>
    ''' Resolved from the shared connection table on every access rather than cached.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SYTARELMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property
#End Region

#End Region

#Region "Form Processing"
    ''' <summary>
    ''' Order matters: InitialiseForm loads DispatchItems and the saved defaults, Synchronise builds
    ''' the tree from them, and ValidateForm then sets the error icons against the restored
    ''' attachments and the pre-checked nodes.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialiseForm()
        Synchronise()
        ValidateForm()
    End Sub
    ''' <summary>
    ''' Prepares controls and data before the tree is built: the sender box, the delete button icon,
    ''' the dispatch item list, the error provider layout, the saved subject, message and
    ''' attachments, and the window placement.
    ''' </summary>
    Private Sub InitialiseForm()
        oAgora.FormTranslate(Me)

        'Default from
        Select Case oAgora.Direct.System.EmailSettingsGet.MailSystem
            Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_MAPI
                ' For MAPI the From box only shows the profile name in angle brackets, since MAPI
                ' sends under that profile. For SMTP the reply address becomes the sender that
                ' DataProcessSendEmail passes to MailMessage. Any other mail system leaves the box
                ' as it was.
                txtFrom.Text = "<" & oAgora.Direct.System.EmailSettingsGet.MAPI.ProfileName & ">"
            Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_SMTP
                txtFrom.Text = oAgora.Direct.System.EmailSettingsGet.ReplyAddress
        End Select

        InitaliseIcons()
        ' The delete button shows only an icon: its text is cleared and a one-image list supplies
        ' the picture at index 0.
        cmdAttachmentDelete.Text = ""
        Dim AttachmentDeleteIcons As New System.Windows.Forms.ImageList
        AttachmentDeleteIcons.Images.Add(oNeedle.ResourceManager.IconGet(IconHashTable, "Delete", IconManager.IconStyle.StandardSmall))
        cmdAttachmentDelete.ImageList = AttachmentDeleteIcons
        cmdAttachmentDelete.ImageIndex = 0

        ' DispatchItems must be filled here, before Synchronise runs in Form_Load, because
        ' SynchroniseNodes iterates it.
        InitialiseDispatchItems()
        InitialiseErrorProvider()
        ' Runs after InitialiseErrorProvider and before ValidateForm, so restored attachments are
        ' checked for duplicate names on first display.
        RestoreDefaultValues()

        ' Done last so the restored size and position apply to the fully prepared form.
        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
    End Sub
    ''' <summary>
    ''' The add order fixes the icon indices 0 Contact, 1 Budget, 2 Budget Group, 3 Workbook used in
    ''' BuildPathToItem; reordering these lines changes which picture each node shows.
    ''' </summary>
    Private Sub InitaliseIcons()
        tvDispatchItem.IconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Contact", IconManager.IconStyle.StandardSmall))
        tvDispatchItem.IconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Budget", IconManager.IconStyle.StandardSmall))
        tvDispatchItem.IconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Budget Group", IconManager.IconStyle.StandardSmall))
        tvDispatchItem.IconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Workbook", IconManager.IconStyle.StandardSmall))
    End Sub
    ''' <summary>
    ''' Sorts by contact GUID through Compare, then reverses, giving descending GUID order with
    ''' equal GUIDs still adjacent. For GUIDs a, b, a, c the sort gives a, a, b, c and the reverse
    ''' gives c, b, a, a. Reversing keeps the grouping, which is all SynchroniseNodes needs.
    ''' </summary>
    Private Sub InitialiseDispatchItems()
        DispatchItems = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindList
        DispatchItems.Sort(Me)
        DispatchItems.Reverse()
    End Sub
    ''' <summary>
    ''' Sets the icon and a title naming the connection, shows a status message while the tree is
    ''' rebuilt and closes that status afterwards.
    ''' </summary>
    Private Sub Synchronise()
        Me.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Dispatch via Email", IconManager.IconStyle.Form)

        Me.Text = oAgora.Translate("@BGT_EMDISPATCH") & " [" & Connection.Text & "]"
        SytarelMain.oConsole.StatusForm.Message = oAgora.Translate("@DISPLAY_UPDATE")
        SynchroniseNodes()
        SytarelMain.oConsole.StatusForm.Close()
    End Sub
    ''' <summary>
    ''' Rebuilds the tree from DispatchItems: one top-level node per run of equal contact GUIDs,
    ''' with each workbook placed under a budget and group path below its contact, then pre-checks
    ''' nodes according to _Style. Records with an empty contact GUID get no node and so can never
    ''' be dispatched.
    ''' </summary>
    Private Sub SynchroniseNodes()
        Dim Contact As VbmContact
        Dim ItemWorkbookFile As TreeItemFileWorkbook

        Dim CurrentContactGuid As String = ""
        Dim CurrentContactNode As NeedleTreeNode = Nothing

        Try
            tvDispatchItem.BeginUpdate()
            tvDispatchItem.Nodes.Clear()

            Dim i As Integer
            For i = 0 To DispatchItems.Count - 1
                Dim Item As VbmBudgetFileItemHelperWorkbook = DispatchItems(i)

                ' A workbook with no contact has no recipient, so it is left out of the tree.
                If Item.File.ContactGuid <> "" Then
                    ' A new contact node starts only when the GUID differs from the previous
                    ' record's, which is why the list must be grouped. The contact being finished
                    ' is expanded here, and the last one after the loop.
                    If Item.File.ContactGuid <> CurrentContactGuid Then
                        If CurrentContactNode IsNot Nothing Then
                            CurrentContactNode.ExpandAll()
                        End If
                        Contact = Connection.Database.TableHandlers.Contact.FindByGuid(Item.File.ContactGuid)
                        CurrentContactNode = New NeedleTreeNode(Contact.DisplayNameFull)
                        ' The contact's email address rides in the node Tag; both dispatch
                        ' routines read it back as the recipient for that contact.
                        CurrentContactNode.Tag = Contact.Email
                        CurrentContactNode.IsCheckBoxInteractive = True
                        Me.tvDispatchItem.Nodes.Add(CurrentContactNode)
                        CurrentContactGuid = Item.File.ContactGuid
                    End If

                    'Workbook Node
                    ItemWorkbookFile = New TreeItemFileWorkbook(Item.File.Guid, Connection.ConnectionIndex)
                    ' Resets the item's tree node before BuildPathToItem adds that node under this
                    ' contact's path.
                    ItemWorkbookFile.ResetExtender()
                    BuildPathToItem(CurrentContactNode, ItemWorkbookFile)
                    ' Once the leaf is placed its checkbox is made interactive, like the contact
                    ' and path nodes.
                    CType(ItemWorkbookFile.Extender, NeedleTreeNode).IsCheckBoxInteractive = True
                End If
            Next

            'If this methods is called with a nodes selected...
            Select Case _Style
                ' Normal mode: pre-check the workbook matching the node selected in the console
                ' tree, under every contact that has it.
                Case FormStyle.Normal
                    'state the the workbook of the current selected node should be checked
                    Try
                        'Select the the workbook in the project explorer to determine which node has caused this method to be called.
                        Dim CurrentNode As Agora.Console.TreeNodeExtender = SytarelMain.oConsole.GetSelectedNode()
                        ' Any failure while matching is swallowed by the empty Catch below,
                        ' leaving nothing pre-checked rather than stopping the load.
                        If CurrentNode IsNot Nothing Then

                            'The top level of the path represents the budget which we are not interested in
                            'We are simple working on the workbook name.
                            Dim FoundPath As String = CurrentNode.FullPath
                            ' The console path is rebuilt from segment 3 onward, dropping its last
                            ' segment and appending the node text. For 'R\S\T\Plan\Sales\Wb' that
                            ' gives 'Plan\Sales\Wb', the same budget, group and workbook shape
                            ' BuildPathToItem creates under each contact.
                            Dim Path() As String = FoundPath.Split(System.IO.Path.DirectorySeparatorChar)
                            Dim PathPart As String = ""
                            Dim i2 As Integer
                            For i2 = 3 To Path.Length - 2
                                PathPart += Path(i2) & System.IO.Path.DirectorySeparatorChar
                            Next
                            PathPart += CurrentNode.Text

                            Dim PathToMatch As String
                            Dim j As Integer
                            For j = 0 To Me.tvDispatchItem.Nodes.Count - 1

                                'should take the concequence a single budget workbook
                                If Path.Length = 3 Then
                                    Me.tvDispatchItem.Nodes(j).Checked = True
                                Else
                                    ' The contact's own text is prefixed because FindNode starts
                                    ' at that contact node with the full path below it, e.g.
                                    ' 'Contact\Plan\Sales\Wb'.
                                    PathToMatch = Me.tvDispatchItem.Nodes(j).Text & System.IO.Path.DirectorySeparatorChar & PathPart
                                    Dim TheNodeWeAreLookingFor As NeedleTreeNode
                                    TheNodeWeAreLookingFor = CType(oNeedle.FormsControlFunctions.FindNode(Me.tvDispatchItem.Nodes(j), PathToMatch), NeedleTreeNode)
                                    If TheNodeWeAreLookingFor IsNot Nothing Then
                                        TheNodeWeAreLookingFor.Checked = True
                                    End If
                                End If
                            Next
                        End If
                    Catch
                    End Try

                ' PassedGuidMode: every contact subtree is searched for items whose GUID is in
                ' _PassedGuids.
                Case Else
                    'state the the workbooks in the guid list shoudl be checked
                    Dim j As Integer
                    For j = 0 To Me.tvDispatchItem.Nodes.Count - 1
                        SynchronisePassedGuids(tvDispatchItem.Nodes(j))
                    Next
            End Select
            ' Expands the final contact, which the expansion inside the loop never reaches.
            If CurrentContactNode IsNot Nothing Then
                CurrentContactNode.ExpandAll()
            End If
        Finally
            ' EndUpdate sits in Finally so the tree resumes drawing even when building or
            ' pre-checking throws.
            tvDispatchItem.EndUpdate()
        End Try
    End Sub
    ''' <summary>
    ''' Hangs a workbook node under a contact by walking the 'Budget\Group\...' path from
    ''' PathToBudget, reusing existing children whose text matches and creating missing ones, so
    ''' workbooks of the same budget share one branch per contact. The contact gets icon 0, a
    ''' created first level icon 1, deeper levels icon 2 and the workbook leaf icon 3.
    ''' </summary>
    Private Sub BuildPathToItem(ByRef root As NeedleTreeNode, ByRef item As TreeItemFileWorkbook)
        Dim node As NeedleTreeNode = root
        root.IconIndexNoChildren = 0
        root.IconIndexExpanded = 0
        root.IconIndexExpandedNot = 0
        Try
            ' Missing budgets or groups come back as '???' segments rather than exceptions, so
            ' such workbooks still appear, under a '???' branch.
            Dim FoundPath As String = PathToBudget(item.Item.File.BudgetGroupGuid)
            Dim Path() As String = FoundPath.Split(System.IO.Path.DirectorySeparatorChar)
            Dim i As Integer
            For i = 0 To Path.Length - 1
                Dim bFoundNode As Boolean = False
                Dim j As Integer
                For j = 0 To node.Nodes.Count - 1
                    ' Matching is an exact, case-sensitive text comparison with the segment.
                    If node.Nodes(j).Text = Path(i) Then
                        node = CType(node.Nodes(j), NeedleTreeNode)
                        bFoundNode = True
                        Exit For
                    End If
                Next
                If Not bFoundNode Then
                    node = CType(node.Nodes(node.Nodes.Add(New NeedleTreeNode(Path(i)))), NeedleTreeNode)
                    If i = 0 Then
                        node.IconIndexNoChildren = 1
                        node.IconIndexExpandedNot = 1
                        node.IconIndexExpanded = 1
                    Else
                        node.IconIndexNoChildren = 2
                        node.IconIndexExpandedNot = 2
                        node.IconIndexExpanded = 2
                    End If
                    node.IsCheckBoxInteractive = True
                End If
            Next

            ' Nodes.Add returns the new index, which is used to fetch the node back and give it
            ' the workbook icon.
            node = CType(node.Nodes(node.Nodes.Add(item.Extender)), NeedleTreeNode)
            node.IconIndexNoChildren = 3
            node.IconIndexExpandedNot = 3
            node.IconIndexExpanded = 3
        Catch ex As Exception
            'If something went wrong, simple add a text field to the
            'item and place it in the contact node with a path error msg.
            item.Text = "??" & System.IO.Path.DirectorySeparatorChar & item.Text
            ' Fallback: the workbook goes straight under the contact with a '??' segment prefixed
            ' to its text, so a path failure never hides the workbook from selection.
            node = CType(root.Nodes(root.Nodes.Add(item.Extender)), NeedleTreeNode)
            node.IconIndexNoChildren = 3
            node.IconIndexExpandedNot = 3
            node.IconIndexExpanded = 3
            node.IsCheckBoxInteractive = True
        End Try
    End Sub
    ''' <summary>
    ''' Builds 'Budget\Group\...\Group' for a group GUID by walking group parents upward, prepending
    ''' each name, until reaching a group whose parent is a budget, then prepending that budget's
    ''' name. Example: group Q1 under group Sales under budget Plan gives 'Q1', then 'Sales\Q1',
    ''' then 'Plan\Sales\Q1'. A lookup that finds nothing puts '???' in place of the unresolved
    ''' part.
    ''' </summary>
    Private Function PathToBudget(ByVal GUID As String) As String
        Dim s_path As String
        Dim item As VbmBudgetGroupItem
        Dim item_budget As VbmBudgetItem

        item = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(GUID)
        ' An unknown starting group gives just '???', which BuildPathToItem turns into a single
        ' branch.
        If item Is Nothing Then Return "???"

        s_path = item.Name

        Dim iTestInfinateLoop As Integer
        Do While item.ParentType <> VbmBudgetGroupParentType.Budget
            item = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(item.ParentGuid)

            If item Is Nothing Then
                Return "???" & System.IO.Path.DirectorySeparatorChar & s_path
            Else
                s_path = item.Name & System.IO.Path.DirectorySeparatorChar & s_path
                iTestInfinateLoop += 1
                ' Caps the walk at 1001 parent hops so that parent links forming a cycle cannot
                ' loop forever; the capped case returns an empty path.
                If iTestInfinateLoop > 1000 Then
                    Return ""
                End If
            End If
        Loop

        If item Is Nothing Then
            Return "???" & System.IO.Path.DirectorySeparatorChar & s_path
        Else
            If item.ParentType = VbmBudgetGroupParentType.Budget Then
                ' The loop only ends on a group whose parent is a budget, so that budget is looked
                ' up here to supply the top segment.
                item_budget = Connection.Database.TableHandlers.Budget.FindByGuid(item.ParentGuid)
                If item_budget Is Nothing Then
                    Return "???" & System.IO.Path.DirectorySeparatorChar & s_path
                Else
                    Return item_budget.Name & System.IO.Path.DirectorySeparatorChar & s_path
                End If
            Else
                Return "???" & System.IO.Path.DirectorySeparatorChar & s_path
            End If
        End If
    End Function
#End Region

#Region "Data Processing"
#Region "Attempt Dispatch"
    ''' <summary>
    ''' Runs one dispatch: fresh shared counters, a count of checked workbooks, then the zipped or
    ''' unzipped routine, followed by a summary report. Returns False only when nothing is selected,
    ''' which keeps the form open; every other outcome, including every workbook failing, returns
    ''' True and the report shows the counts.
    ''' </summary>
    Private Function DataProcess() As Boolean
        ' A new shared collector per run, so counters and messages from an earlier OK press do not
        ' carry over; the dispatch routines look counters up by these exact names.
        SYTARELMain.MessageCollector = New Agora.Needle.MessageCollector
        SYTARELMain.MessageCollector.AddCounter("AttachmentSuccess")
        SYTARELMain.MessageCollector.AddCounter("AttachmentFailure")
        SYTARELMain.MessageCollector.AddCounter("WorkbookSuccess")
        SYTARELMain.MessageCollector.AddCounter("WorkbookFailure")
        SYTARELMain.MessageCollector.AddCounter("EmailSuccess")
        SYTARELMain.MessageCollector.AddCounter("EmailFailure")
        SYTARELMain.MessageCollector.AddCounter("WorkbookCount")
        SYTARELMain.MessageCollector.AddCounter("DispatchIgnoredSecurity")
        SYTARELMain.MessageCollector.AddCounter("DispatchAdjustmentWorkbookIgnored")

        _ErrorMessageCollector = New Agora.Needle.MessageCollector

        ' Counts checked leaves that yield a workbook item, the same leaf test the dispatch loops
        ' depend on.
        SYTARELMain.MessageCollector.FindCounter("WorkbookCount").Value = CountSelectedWorkbooks()

        'Make sure at least one workbook is selected to be dispatched.
        If SYTARELMain.MessageCollector.FindCounter("WorkbookCount").Value = 0 Then
            SYTARELMain.SafeMessage(SYTARELMain.oAgora.Translate("@DISPATCH_SELNO"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Nothing)
            Return False
        End If

        ' The adjustment prompt answers are reset per run, so a 'to all' or cancel given in an
        ' earlier run does not apply again.
        IsAdjustmentWorkbooksOptionYesToAll = False
        IsAdjustmentWorkbooksOptionNoToAll = False
        IsAdjustmentWorkbooksOptionCancelled = False
        ' Zipped: the extra attachments are packed once, then each contact gets a copy with its
        ' workbooks added. Unzipped: the attachment paths and the decompressed workbook files are
        ' attached directly.
        If Me.chkIsZipAttachments.Checked Then
            DataProcessCreateAttachmentFile()
            DataProcessDispatchUsingArchive()
        Else
            DataProcessDispatchUsingArchiveNot()
            ' In unzipped mode attachment failures are only counted while sending, once per path,
            ' so successes are derived. Example: 3 attachments with one missing for every contact
            ' leaves the failure count at 1, so success becomes 3 - 1 = 2.
            SYTARELMain.MessageCollector.FindCounter("AttachmentSuccess").Value = lvAttachments.Items.Count - SYTARELMain.MessageCollector.FindCounter("AttachmentFailure").Value
        End If

        ' The blank line separates the per-item messages above from the totals below.
        SYTARELMain.MessageCollector.AddMessage("")
        SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NUMSENT", SYTARELMain.MessageCollector.FindCounter("EmailSuccess").Value.ToString))
        SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NUMOATT", SYTARELMain.MessageCollector.FindCounter("AttachmentSuccess").Value.ToString))
        SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NUMOATTF", SYTARELMain.MessageCollector.FindCounter("AttachmentFailure").Value.ToString))

        SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@WB_NUMDISP", SYTARELMain.MessageCollector.FindCounter("WorkbookSuccess").Value.ToString))
        SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@WB_NUMDISPFAIL", SYTARELMain.MessageCollector.FindCounter("WorkbookFailure").Value.ToString))
        SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@WB_NUMIGNORSEC", SYTARELMain.MessageCollector.FindCounter("DispatchIgnoredSecurity").Value.ToString))
        ' The adjustment-ignored total appears only when something was skipped for that reason;
        ' the other totals always appear, even when zero.
        If SYTARELMain.MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value <> 0 Then
            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@WB_NUMIGNORADJ", SYTARELMain.MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value.ToString))
        End If
        If IsAdjustmentWorkbooksOptionCancelled Then
            SYTARELMain.MessageCollector.AddMessage("")
            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@OPERATION_ABRT"))
        End If

        ' Report placement is stored per connection under its own key, apart from this form's
        ' window metrics.
        Dim wmURC As New WindowMetricDetail("SYTAREL", "wmDispatchEmailReport" & Me.Connection.AlchemyConnectionIndex.ToString)
        SYTARELMain.MessageCollector.Report(oAgora.Translate("@DISPATCH_REPRT"), wmURC, AddressOf HelpClick)

        Return True
    End Function
#Region "Create Attachment File"
    ''' <summary>
    ''' Packs the extra attachments into one zip in the temp working folder. Existing files are
    ''' copied in and counted as successes; missing ones are reported and counted as failures. Any
    ''' exception ends the packing and is only logged, and the status window is closed either way.
    ''' </summary>
    Private Sub DataProcessCreateAttachmentFile()

        StatusBarData = New Agora.Needle.GenericStatusBarData(oAgora.Translate("@ATTACH_INPROG"))
        Dim DispatchItems As GenericStatusBarDataItem = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Text))
        Dim DispatchProgress As GenericStatusBarDataItem = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Progress))
        ' Progress advances once per attachment.
        DispatchProgress.Maximum = Me.lvAttachments.Items.Count

        frmStatus = New GenericStatusBar
        frmStatus.AddStatusBarData(StatusBarData)

        Try
            Dim SZAttachmentFolder As String
            Dim SZAttachmentFile As String

            'Get a reference to the location where we are storing the attachment files to be zipped...
            SZAttachmentFolder = System.IO.Path.GetTempPath & "Renverex\SYTAREL\"

            'Get a reference to the location where we are going to be storing the attachments in a zip file....
            SZAttachmentFile = SZAttachmentFolder & System.IO.Path.GetFileNameWithoutExtension(SZAttachmentFolder) & ".zip"

            'Make sure any previously created zip attachment file is deleted
            System.IO.Directory.CreateDirectory(SZAttachmentFolder)
            ' The folder is created first because File.Delete throws when the folder is missing,
            ' while it does nothing when only the file is absent; the delete clears a zip left by
            ' an earlier run.
            System.IO.File.Delete(SZAttachmentFile)

            'Grab a disk file reference to the location where we are going to store the attachment zip file...
            _ZipFileAttachments = New Xceed.FileSystem.DiskFile(SZAttachmentFile)
            ' Attachments are copied into this archive through the Xceed file system, and the
            ' archive writes to the disk file above.
            _ZipArchiveAttachments = New Xceed.Zip.ZipArchive(_ZipFileAttachments)

            For counter As Integer = 0 To Me.lvAttachments.Items.Count - 1
                DispatchItems.Text = lvAttachments.Items(counter).Text
                DispatchProgress.Value += 1
                frmStatus.Show()

                ' The list item Tag holds the full path; its Text is only the displayed file name.
                Dim oAttachmentFile As Xceed.FileSystem.DiskFile = New Xceed.FileSystem.DiskFile(CStr(Me.lvAttachments.Items(counter).Tag))
                If oAttachmentFile.Exists Then
                    ' True lets an entry of the same name already in the archive be replaced.
                    oAttachmentFile.CopyTo(_ZipArchiveAttachments, True)
                    SYTARELMain.MessageCollector.FindCounter("AttachmentSuccess").Value += 1
                Else
                    SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@ATTACH_ONOFIND", oAttachmentFile.FullName) & " (" & oAgora.Translate("@FILENOTFOUND") & ")")
                    SYTARELMain.MessageCollector.FindCounter("AttachmentFailure").Value += 1
                End If
            Next counter
        Catch ex As System.Exception
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

        frmStatus.Close()
        StatusBarData = Nothing

        ' When no zip file exists at this point, for example with no attachments listed, an empty
        ' one is created; DataProcessDispatchUsingArchive copies this file for every contact and
        ' needs it to exist.
        If Not _ZipFileAttachments.Exists Then _ZipFileAttachments.Create()

    End Sub
    ''' <summary>
    ''' Collects checked leaf nodes at and below root, depth first in tree order; nodes with
    ''' children are never returned, whatever their check state. A failure inside a call yields an
    ''' empty list for that call rather than an exception.
    ''' </summary>
    Private Function FindSelectedWorkbooksUnderNode(ByVal root As NeedleTreeNode) As ArrayList
        Try
            Dim aItems As New ArrayList
            If root.Nodes.Count = 0 And root.Checked = True Then
                aItems.Add(root)
            End If
            Dim i As Integer
            For i = 0 To root.Nodes.Count - 1
                aItems.AddRange(FindSelectedWorkbooksUnderNode(CType(root.Nodes(i), NeedleTreeNode)))
            Next
            Return aItems
        Catch ex As Exception
            Return New ArrayList
        End Try
    End Function
#End Region

#Region "Dispatch using a zip archive"
    'Processing for email attachment that are zipped.
    Private Sub DataProcessDispatchUsingArchive()

        ' Zipped dispatch. For each contact that is not unchecked: copy the attachment zip to
        ' Dispatch.zip, add each checked workbook that passes the existence, security and
        ' adjustment checks, email the zip if at least one workbook went in, then delete the copy.
        ' One file path serves every contact, so each contact's copy overwrites the previous one.
        StatusBarData = New Agora.Needle.GenericStatusBarData(oAgora.Translate("@DISPATCH_INPRO"))
        Dim DispatchItems As GenericStatusBarDataItem = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Text))
        Dim DispatchProgress As GenericStatusBarDataItem = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Progress))
        ' The progress maximum matches the contact test below: top-level nodes checked or partly
        ' checked.
        DispatchProgress.Maximum = CountSelectedEmailAddresses()

        frmStatus = New GenericStatusBar
        frmStatus.AddStatusBarData(StatusBarData)

        Try

            'Make sure the workbook is selected to be dispatched.

            Dim ListOfWorkbookFileName As ArrayList
            Dim FileNameCurrent As String

            ' Per-contact zip path, reused and overwritten at the start of each contact.
            Dim FileNameDispatch As String = System.IO.Path.GetTempPath & "Renverex\SYTAREL\Dispatch.zip"
            Dim oFileDispatch As Xceed.FileSystem.DiskFile
            Dim oContactNode As NeedleTreeNode
            Dim ArrayOfWorkbookNode As ArrayList
            Dim WorkbookNode As NeedleTreeNode
            Dim WorkbookItem As VbmBudgetFileItemHelperWorkbook
            Dim CountOfWorkbooksProcessedForContact As Integer


            'Enumerate through the contacts that have been option for dispatch
            For iContact As Integer = 0 To Me.tvDispatchItem.Nodes.Count - 1
                ' Indeterminate counts as selected, so a contact with only some workbooks checked
                ' is processed, and only its checked leaves are dispatched.
                If Me.tvDispatchItem.Nodes(iContact).CheckState <> CheckState.Unchecked Then
                    DispatchItems.Text = tvDispatchItem.Nodes(iContact).Text
                    DispatchProgress.Value += 1
                    frmStatus.Show()

                    'Create a decompressed version of the attachment that we want to dispatch
                    oFileDispatch = New Xceed.FileSystem.DiskFile(FileNameDispatch)
                    ' True overwrites the previous contact's copy, so each contact starts with
                    ' only the packed attachments.
                    _ZipFileAttachments.CopyTo(oFileDispatch, True)
                    ' The packed-attachment count is logged again for every contact processed.
                    If SYTARELMain.MessageCollector.FindCounter("AttachmentSuccess").Value > 0 Then
                        SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@ZIP_NUMOATTACH", SYTARELMain.MessageCollector.FindCounter("AttachmentSuccess").Value.ToString))
                    End If

                    Dim oZip As New Xceed.Zip.ZipArchive(oFileDispatch)

                    ListOfWorkbookFileName = New ArrayList
                    ' Only the zip is attached in this mode; the workbooks travel inside it.
                    ListOfWorkbookFileName.Add(oFileDispatch.FullName)

                    CountOfWorkbooksProcessedForContact = 0

                    ArrayOfWorkbookNode = FindSelectedWorkbooksUnderNode(Me.tvDispatchItem.Nodes(iContact))
                    For iNode As Integer = 0 To ArrayOfWorkbookNode.Count - 1
                        WorkbookNode = CType(ArrayOfWorkbookNode.Item(iNode), NeedleTreeNode)

                        If WorkbookNode.Checked = True Then
                            Try
                                WorkbookItem = CType(CType(WorkbookNode, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                                ' Re-reads the record by file GUID so a workbook deleted since the
                                ' tree was built is reported and skipped instead of sent.
                                If Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(WorkbookItem.File.FileGuid) Is Nothing Then
                                    'Found during dispatch that the record we are looking at no longer exists i.e. was deleted by another user prior to this users dispatch call
                                    SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@WB_ADDFAIL") & " (" & oAgora.Translate("@DELETE_BYOTHER") & ") - " & WorkbookNode.Text)
                                    SYTARELMain.MessageCollector.FindCounter("WorkbookFailure").Value += 1
                                Else
                                    Dim bIsSecurityOK As Boolean = True
                                    Dim bIsDispatchWorkbook As Boolean = False

                                    'Must determine
                                    Dim CurrentUser As VbmUser = Me.Connection.Filter.CurrentUser
                                    ' Permission row looked up by user id and the file's GUID; it
                                    ' matters only when the user's profile is not the generic
                                    ' super user, who bypasses both checks below.
                                    Dim CurrentUserPermissions As VbmBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(CurrentUser.UserId, WorkbookItem.File.Guid)
                                    ' A user without that profile needs a permission row with the
                                    ' WorkbookDispatch bit set in its Permissions mask; missing
                                    ' either skips the workbook and counts it as ignored for
                                    ' security.
                                    If Not oAgora.User.ProfileGrantsAccessTo(CurrentUser.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                                        If CurrentUserPermissions Is Nothing Then
                                            SYTARELMain.MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@USER_NOACBUD") & ")")
                                            SYTARELMain.MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                                            bIsSecurityOK = False
                                        ElseIf (CurrentUserPermissions.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDispatch) = 0 Then
                                            SYTARELMain.MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@SEC_PERM_NOPRC") & ")")
                                            SYTARELMain.MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                                            bIsSecurityOK = False
                                        End If
                                    End If

                                    If bIsSecurityOK Then
                                        'Determine if the parent of the parent is set to is_adjustment
                                        Dim budget_item_group As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(WorkbookItem.File.BudgetGroupGuid)

                                        ' If the group record is gone, reading IsAdjustmentGroup
                                        ' throws and the Catch below counts a workbook failure.
                                        If budget_item_group.IsAdjustmentGroup Then
                                            ' A 'Yes to all' or 'No to all' answer given earlier
                                            ' in this run, for any contact, decides without asking
                                            ' again.
                                            If Me.IsAdjustmentWorkbooksOptionNoToAll Or Me.IsAdjustmentWorkbooksOptionYesToAll Then
                                                'Do not ask use, user has previous said to all
                                                bIsDispatchWorkbook = Me.IsAdjustmentWorkbooksOptionYesToAll
                                            Else
                                                ' The prompt returns 0 Yes, 1 No, 2 Yes to all, 3 No
                                                ' to all, 4 Cancel; the 'to all' answers set the
                                                ' flags that later workbooks read.
                                                Select Case SYTARELMain.SafeMessageYesNoBothAllCancel(oAgora.Translate("@WB_PROC_ADJ?", WorkbookItem.File.Name), "", System.Drawing.SystemIcons.Question)
                                                    Case 0
                                                        'Yes
                                                        bIsDispatchWorkbook = True
                                                    Case 1
                                                        'No
                                                        bIsDispatchWorkbook = False
                                                    Case 2
                                                        'Yes to all
                                                        bIsDispatchWorkbook = True
                                                        Me.IsAdjustmentWorkbooksOptionYesToAll = True
                                                    Case 3
                                                        'No to all
                                                        bIsDispatchWorkbook = False
                                                        Me.IsAdjustmentWorkbooksOptionNoToAll = True
                                                    Case 4
                                                        'Cancel
                                                        Me.IsAdjustmentWorkbooksOptionCancelled = True
                                                        ' Exit For leaves the workbook loop only. Workbooks
                                                        ' already added for this contact are still emailed
                                                        ' below, and the contact loop then stops on the
                                                        ' cancelled flag. Example: cancelling at a contact's
                                                        ' third workbook after two were added sends that
                                                        ' email with two workbooks and processes no further
                                                        ' contacts.
                                                        Exit For
                                                End Select
                                            End If

                                            If bIsDispatchWorkbook = False Then
                                                SYTARELMain.MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@WB_ADJ") & ")")
                                                SYTARELMain.MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value += 1
                                            End If
                                        Else
                                            bIsDispatchWorkbook = True
                                        End If
                                        If bIsDispatchWorkbook = True Then
                                            ' A stored dispatch path means an earlier dispatch
                                            ' left a copy on disk; it is deleted here, and a
                                            ' failed delete is ignored so it never blocks this
                                            ' dispatch.
                                            If WorkbookItem.File.DispatchPath <> "" Then
                                                'Deleted existing workbook hanging around since the last dispatch
                                                Try
                                                    Dim DispatchFileName As String = WorkbookItem.File.DispatchPath
                                                    If Not DispatchFileName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then DispatchFileName += System.IO.Path.DirectorySeparatorChar
                                                    DispatchFileName += WorkbookItem.File.Name
                                                    System.IO.File.Delete(DispatchFileName)
                                                Catch
                                                    'Do nothing. Ignore if we can;t delete the existing file
                                                End Try
                                            End If

                                            ' Workbooks are decompressed into their own subfolder
                                            ' under their file names; ValidateDispatch rejects two
                                            ' checked workbooks of the same name under one
                                            ' contact, which would collide here and inside the
                                            ' zip.
                                            Dim DispatchFolder As String = System.IO.Path.GetTempPath & "Renverex\SYTAREL\SytarelDispatchViaEmail"
                                            System.IO.Directory.CreateDirectory(DispatchFolder)
                                            FileNameCurrent = DispatchFolder & System.IO.Path.DirectorySeparatorChar & WorkbookItem.File.Name
                                            ' The stored image is compressed with Xceed
                                            ' QuickCompression, so it is expanded before being
                                            ' written out as the workbook file.
                                            oNeedle.ByteArrayToFile(Xceed.Compression.QuickCompression.Decompress(WorkbookItem.Workbook.FileImage), FileNameCurrent)

                                            Dim oFileCurrent As New Xceed.FileSystem.DiskFile(FileNameCurrent)
                                            ' MoveTo puts the file into this contact's zip and
                                            ' removes the temporary copy; False means an existing
                                            ' entry of the same name is not replaced.
                                            oFileCurrent.MoveTo(oZip, False)
                                            ' The record is stamped and saved with a Dispatched
                                            ' audit entry here, before the email is attempted, so
                                            ' a later send failure leaves it marked as dispatched.
                                            WorkbookItem.File.DateDispatched = Connection.GetDateTime
                                            Connection.Database.TableHandlers.BudgetFileWorkbookFile.Update(WorkbookItem, VbmAuditMessageStyle.Dispatched, False, Nothing)

                                            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@ZIP_NUMOATTAC3", WorkbookNode.Text))
                                            SYTARELMain.MessageCollector.FindCounter("WorkbookSuccess").Value += 1
                                            CountOfWorkbooksProcessedForContact += 1
                                        End If
                                    End If
                                End If
                                WorkbookItem = Nothing
                                ' Releases the item and forces a collection before the next
                                ' workbook image is loaded.
                                System.GC.Collect()
                            Catch caught As Exception
                                ' An error for one workbook is logged and counted as a failure,
                                ' and the loop moves on to the next workbook.
                                SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@WB_ADDFAIL") & " (" & oAgora.Translate("@MISC_ERROR") & ") - " & WorkbookNode.Text)
                                SYTARELMain.MessageCollector.FindCounter("WorkbookFailure").Value += 1
                            End Try
                        End If

                    Next
                    ' No email goes out for a contact whose workbooks were all skipped or failed;
                    ' the attachments alone are never sent.
                    If CountOfWorkbooksProcessedForContact > 0 Then
                        Dim bIsSent As Boolean = False
                        Try
                            ' DataProcessSendEmail either returns True or throws; a throw is
                            ' logged and counted below as an email failure, so one contact's send
                            ' error does not stop the others.
                            bIsSent = DataProcessSendEmail(CStr(Me.tvDispatchItem.Nodes(iContact).Tag), ListOfWorkbookFileName)
                        Catch ex As System.Exception
                            oNeedle.Debug.Diagnostic(ex.Message)
                        End Try
                        If bIsSent Then
                            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@EMAIL_SENT") & " (" & CStr(Me.tvDispatchItem.Nodes(iContact).Tag) & ")")
                            SYTARELMain.MessageCollector.FindCounter("EmailSuccess").Value += 1
                        Else
                            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NO_SEND") & " (" & CStr(Me.tvDispatchItem.Nodes(iContact).Tag) & ")")
                            SYTARELMain.MessageCollector.FindCounter("EmailFailure").Value += 1
                        End If
                    End If
                    Try
                        ' Removes this contact's copy; a failure here is only logged, and the next
                        ' contact's CopyTo overwrites the file anyway.
                        oFileDispatch.Delete()
                    Catch ex As System.Exception
                        oNeedle.Debug.Diagnostic(ex.Message)
                    End Try
                End If
                ' Checked after every contact, so a cancel from the adjustment prompt stops the
                ' whole run.
                If IsAdjustmentWorkbooksOptionCancelled Then
                    Exit For
                End If
            Next iContact
        Catch caught As System.Exception
            ' Any other error ends the run here. The remaining contacts are then not
            ' processed and only the message text is logged. The report still shows the
            ' counters reached so far.
            oNeedle.Debug.Diagnostic(caught.Message)
        End Try
        ' Closes the status window whether the loop finished or an exception ended it early.
        frmStatus.Close()
        StatusBarData = Nothing

    End Sub
#End Region

#Region "Dispatch not using a zip archive"
    'Processing for email attachment that are NOT zipped.
    Private IsAdjustmentWorkbooksOptionYesToAll As Boolean
    ''' <summary>
    ''' Answers to the adjustment-group prompt, shared by both dispatch routines across all contacts
    ''' of one run; DataProcess resets them before each run.
    ''' </summary>
    Private IsAdjustmentWorkbooksOptionNoToAll As Boolean
    Private IsAdjustmentWorkbooksOptionCancelled As Boolean
    ''' <summary>
    ''' Unzipped dispatch: the same selection, existence, security and adjustment rules as the
    ''' zipped routine, but each contact's email carries the extra attachment paths plus one
    ''' decompressed file per dispatched workbook.
    ''' </summary>
    Private Sub DataProcessDispatchUsingArchiveNot()
        StatusBarData = New Agora.Needle.GenericStatusBarData(oAgora.Translate("@DISPATCH_INPRO"))
        Dim DispatchItems As GenericStatusBarDataItem = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Text))
        Dim DispatchProgress As GenericStatusBarDataItem = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Progress))
        DispatchProgress.Maximum = CountSelectedEmailAddresses()

        frmStatus = New GenericStatusBar
        frmStatus.AddStatusBarData(StatusBarData)

        Try

            'Make sure the workbook is selected to be dispatched.
            Dim ListOfAttachmentFileName As ArrayList
            Dim ListOfWorkbookFileName As ArrayList
            Dim FileNameCurrent As String

            ' Built once for the run from the list item Tags, which hold the full paths.
            ListOfAttachmentFileName = New ArrayList
            Dim i_ As Integer
            For i_ = 0 To Me.lvAttachments.Items.Count - 1
                ListOfAttachmentFileName.Add(CStr(Me.lvAttachments.Items(i_).Tag))
            Next

            'Enumerate through the contacts that have been option for dispatch
            For i As Integer = 0 To Me.tvDispatchItem.Nodes.Count - 1
                If Me.tvDispatchItem.Nodes(i).CheckState <> CheckState.Unchecked Then

                    DispatchItems.Text = tvDispatchItem.Nodes(i).Text
                    DispatchProgress.Value += 1
                    frmStatus.Show()

                    ' A fresh copy per contact, so workbook files added for one contact are not
                    ' attached to the next contact's email.
                    ListOfWorkbookFileName = CType(ListOfAttachmentFileName.Clone, ArrayList)

                    Dim CountOfWorkbooksProcessedForContact As Integer = 0

                    Dim ArrayOfWorkbookNode As ArrayList = FindSelectedWorkbooksUnderNode(Me.tvDispatchItem.Nodes(i))
                    For iNode As Integer = 0 To ArrayOfWorkbookNode.Count - 1
                        Dim WorkbookNode As NeedleTreeNode = CType(ArrayOfWorkbookNode(iNode), NeedleTreeNode)
                        If WorkbookNode.Checked Then
                            Try
                                Dim WorkbookItem As VbmBudgetFileItemHelperWorkbook = CType(CType(WorkbookNode, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                                If Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(WorkbookItem.File.FileGuid) Is Nothing Then
                                    'Found during dispatch that the record we are looking at no longer exists i.e. was deleted by another user prior to this users dispatch call
                                    SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@WB_ADDFAIL") & " (" & oAgora.Translate("@DELETE_BYOTHER") & ") - " & WorkbookNode.Text)
                                    SYTARELMain.MessageCollector.FindCounter("WorkbookFailure").Value += 1
                                Else
                                    Dim bIsSecurityOK As Boolean = True
                                    Dim bIsDispatchWorkbook As Boolean = False

                                    'Must determine
                                    Dim CurrentUser As VbmUser = Me.Connection.Filter.CurrentUser
                                    Dim CurrentUserPermissions As VbmBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(CurrentUser.UserId, WorkbookItem.File.Guid)
                                    If Not oAgora.User.ProfileGrantsAccessTo(CurrentUser.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                                        If CurrentUserPermissions Is Nothing Then
                                            SYTARELMain.MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@USER_NOACBUD") & ")")
                                            SYTARELMain.MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                                            bIsSecurityOK = False
                                        ElseIf (CurrentUserPermissions.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDispatch) = 0 Then
                                            SYTARELMain.MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@SEC_PERM_NOPRC") & ")")
                                            SYTARELMain.MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                                            bIsSecurityOK = False
                                        End If
                                    End If

                                    If bIsSecurityOK Then
                                        'Determine if the parent of the parent is set to is_adjustment
                                        Dim budget_item_group As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(WorkbookItem.File.BudgetGroupGuid)

                                        If budget_item_group.IsAdjustmentGroup Then
                                            If Me.IsAdjustmentWorkbooksOptionNoToAll Or Me.IsAdjustmentWorkbooksOptionYesToAll Then
                                                'Do not ask use, user has previous said to all
                                                bIsDispatchWorkbook = Me.IsAdjustmentWorkbooksOptionYesToAll
                                            Else
                                                Select Case SYTARELMain.SafeMessageYesNoBothAllCancel(oAgora.Translate("@WB_PROC_ADJ?", WorkbookItem.File.Name), "", System.Drawing.SystemIcons.Question)
                                                    Case 0
                                                        'Yes
                                                        bIsDispatchWorkbook = True
                                                    Case 1
                                                        'No
                                                        bIsDispatchWorkbook = False
                                                    Case 2
                                                        'Yes to all
                                                        bIsDispatchWorkbook = True
                                                        Me.IsAdjustmentWorkbooksOptionYesToAll = True
                                                    Case 3
                                                        'No to all
                                                        bIsDispatchWorkbook = False
                                                        Me.IsAdjustmentWorkbooksOptionNoToAll = True
                                                    Case 4
                                                        'Cancel
                                                        Me.IsAdjustmentWorkbooksOptionCancelled = True
                                                        Exit For
                                                End Select
                                            End If

                                            If bIsDispatchWorkbook = False Then
                                                SYTARELMain.MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@WB_ADJ") & ")")
                                                SYTARELMain.MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value += 1
                                            End If
                                        Else
                                            bIsDispatchWorkbook = True
                                        End If
                                        If bIsDispatchWorkbook = True Then
                                            If WorkbookItem.File.DispatchPath <> "" Then
                                                'Deleted existing workbook hanging around since the last dispatch
                                                Try
                                                    Dim DispatchFileName As String = WorkbookItem.File.DispatchPath
                                                    If Not DispatchFileName.EndsWith(System.IO.Path.DirectorySeparatorChar) Then DispatchFileName += System.IO.Path.DirectorySeparatorChar
                                                    DispatchFileName += WorkbookItem.File.Name
                                                    System.IO.File.Delete(DispatchFileName)
                                                Catch
                                                    'Do nothing. Ignorre if we can;t delete the existing file
                                                End Try
                                            End If

                                            ' Decompressed workbooks are written straight into the
                                            ' temp working folder under their file names and are
                                            ' not removed by this routine; a later workbook with
                                            ' the same name overwrites the file.
                                            FileNameCurrent = System.IO.Path.GetTempPath & "Renverex\SYTAREL\" & WorkbookItem.File.Name
                                            oNeedle.ByteArrayToFile(Xceed.Compression.QuickCompression.Decompress(WorkbookItem.Workbook.FileImage), FileNameCurrent)
                                            ' Added to this contact's list only, after the shared
                                            ' attachment paths.
                                            ListOfWorkbookFileName.Add(FileNameCurrent)
                                            ' As in the zipped routine, the record is stamped and
                                            ' saved before the email is attempted.
                                            WorkbookItem.File.DateDispatched = Connection.GetDateTime
                                            Connection.Database.TableHandlers.BudgetFileWorkbookFile.Update(WorkbookItem, VbmAuditMessageStyle.Dispatched, False, Nothing)

                                            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@EMAIL_ADDED%", WorkbookNode.Text))
                                            SYTARELMain.MessageCollector.FindCounter("WorkbookSuccess").Value += 1
                                            CountOfWorkbooksProcessedForContact += 1
                                        End If
                                    End If
                                End If
                                WorkbookItem = Nothing
                                System.GC.Collect()
                            Catch caught As Exception
                                ' The logged text differs from the zipped routine, but the same
                                ' failure counter rises.
                                SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@WB_NOPROC") & " - " & WorkbookNode.Text)
                                SYTARELMain.MessageCollector.FindCounter("WorkbookFailure").Value += 1
                            End Try

                        End If
                    Next
                    ' Same rule as the zipped routine: no dispatched workbook for this contact
                    ' means no email.
                    If (CountOfWorkbooksProcessedForContact > 0) Then
                        Dim bIsSent As Boolean = False
                        Try
                            bIsSent = DataProcessSendEmail(CStr(Me.tvDispatchItem.Nodes(i).Tag), ListOfWorkbookFileName)
                        Catch ex As System.Exception
                            oNeedle.Debug.Diagnostic(ex.Message)
                        End Try
                        If bIsSent = True Then
                            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@EMAIL_SENT") & " (" & CStr(Me.tvDispatchItem.Nodes(i).Tag) & ")")
                            SYTARELMain.MessageCollector.FindCounter("EmailSuccess").Value += 1
                        Else
                            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NO_SEND") & " (" & CStr(Me.tvDispatchItem.Nodes(i).Tag) & ")")
                            SYTARELMain.MessageCollector.FindCounter("EmailFailure").Value += 1
                        End If
                    End If
                End If
                ' Stops the contact loop after a cancel, once the interrupted contact's email has
                ' been handled.
                If IsAdjustmentWorkbooksOptionCancelled Then
                    Exit For
                End If
            Next i

        Catch caught As System.Exception
            oNeedle.Debug.Diagnostic(caught.Message)
        End Try
        frmStatus.Close()
        StatusBarData = Nothing
    End Sub
#End Region

    ''' <summary>
    ''' Counts contact nodes that are checked or partly checked, matching the contact test in both
    ''' dispatch loops; both use it as the progress maximum.
    ''' </summary>
    Private Function CountSelectedEmailAddresses() As Integer
        Dim iCount As Integer = 0
        For i As Integer = 0 To Me.tvDispatchItem.Nodes.Count - 1
            If Me.tvDispatchItem.Nodes(i).CheckState <> CheckState.Unchecked Then iCount += 1
        Next
        Return iCount
    End Function
    ''' <summary>
    ''' Totals checked workbook leaves across all contacts; DataProcess stops with a message when
    ''' this is zero.
    ''' </summary>
    Private Function CountSelectedWorkbooks() As Integer
        Dim iCount As Integer = 0
        For i As Integer = 0 To Me.tvDispatchItem.Nodes.Count - 1
            iCount += CountSelectedWorkbooks(Me.tvDispatchItem.Nodes(i))
        Next
        Return iCount
    End Function
    ''' <summary>
    ''' A leaf counts 1 when it is checked and its node yields a workbook tree item, and 0 when that
    ''' cast throws; a node with children sums its children, so its own check state is never
    ''' counted.
    ''' </summary>
    Private Function CountSelectedWorkbooks(ByVal n As NeedleTreeNode) As Integer
        If n.Nodes.Count = 0 Then
            If n.Checked Then
                Try
                    Dim WorkbookItem As VbmBudgetFileItemHelperWorkbook = CType(CType(n, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                    Return 1
                Catch caught As Exception
                    'Do Nothing
                End Try
            End If
        Else
            Dim iCount As Integer = 0
            For i As Integer = 0 To n.Nodes.Count - 1
                iCount += CountSelectedWorkbooks(CType(n.Nodes(i), NeedleTreeNode))
            Next
            Return iCount
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Sends one email to AddressTo with the given files attached, through the mail system set in
    ''' the application's email settings. Returns True on success; every failure to send surfaces as
    ''' an exception, which both callers catch and count.
    ''' </summary>
    Private Function DataProcessSendEmail(ByVal AddressTo As String, ByVal AttachmentFileNames As ArrayList) As Boolean
        Select Case oAgora.Direct.System.EmailSettingsGet.MailSystem
            Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_SMTP
                ' The From text becomes the sender, so in SMTP mode it must be an address
                ' MailMessage accepts.
                Dim oEmailMessage As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage(txtFrom.Text, AddressTo)

                oEmailMessage.Subject = txtSubject.Text
                oEmailMessage.Body = txtMessage.Text

                Dim FileName As String = ""
                ' A file that cannot be attached is skipped and the email is still sent without
                ' it.
                For itemp As Integer = 0 To AttachmentFileNames.Count - 1
                    Try
                        FileName = CStr(AttachmentFileNames(itemp))
                        oEmailMessage.Attachments.Add(New System.Net.Mail.Attachment(FileName))
                    Catch caught As System.Exception
                        ' Reports and counts a failing path only the first time in the run; with
                        ' three contacts sharing one missing attachment the failure counter rises
                        ' by 1, not 3.
                        If _ErrorMessageCollector.FindMessage("AlreadyReported-" & FileName) Is Nothing Then
                            SYTARELMain.MessageCollector.AddMessage(oAgora.Translate("@ATTACH_ONOFIND", FileName) & " (" & oAgora.Translate("@FILENOTFOUND") & ")")
                            SYTARELMain.MessageCollector.FindCounter("AttachmentFailure").Value += 1
                            _ErrorMessageCollector.AddMessage("AlreadyReported-" & FileName)
                        End If
                    End Try
                Next itemp

                Dim oSmtp As New System.Net.Mail.SmtpClient
                oSmtp.Host = oAgora.Direct.System.EmailSettingsGet.SMTP.ServerName
                ' Authenticates to the configured server with the credentials of the current
                ' security context.
                oSmtp.UseDefaultCredentials = True
                Try
                    oSmtp.Send(oEmailMessage)
                    oSmtp = Nothing
                Catch ex As Exception
                    ' Folds the send error and its whole inner-exception chain, between 40-dash
                    ' rules, into one new exception message for the caller's diagnostic log.
                    Dim i_ As New System.Text.StringBuilder
                    i_.Append(New String("-"c, 40))
                    i_.Append("SMTP Send email exception occurred <" + ex.Message + ">")
                    i_.Append(ControlChars.NewLine)
                    Do While Not ex.InnerException Is Nothing
                        i_.Append("<" + ex.InnerException.ToString + ">")
                        i_.Append(ControlChars.NewLine)
                        ex = ex.InnerException
                    Loop
                    i_.Append(New String("-"c, 40))
                    Throw New Exception(i_.ToString)
                Finally
                    ' Disposing the message closes its attachment streams, which lets the caller
                    ' delete or overwrite those files afterwards.
                    oEmailMessage.Dispose()
                End Try
                Return True

            Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_MAPI
                Try
                    'MAPI
                    Dim oMapi As New MapiHandler(AddressTo, txtSubject.Text, txtMessage.Text, AttachmentFileNames)
                    oMapi.Send()
                    Return True
                Catch ex As System.Exception
                    Throw New System.Exception("An error occurred while dispatching." & ControlChars.CrLf & ex.Message() & ControlChars.CrLf & "You must have Microsoft Collaborative Objects Version 1.21 or greater installed.")
                End Try
            ' Any other configured mail system fails every send, so each contact with workbooks is
            ' counted as an email failure.
            Case Else
                Throw New System.Exception("Unsupported email client")
        End Select
    End Function

#End Region

#End Region

#Region "Control Processing"
    ''' <summary>
    ''' Closes without dispatching or saving the defaults.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Saves defaults and placement first, even when validation then stops the dispatch; then
    ''' checks the dispatch error, the whole form and, in unzipped mode, a confirmation before
    ''' running DataProcess.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click

        'Should the entries be restored again
        PersistDefaultValues()

        'Save the location of this form
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        'Because validate workbook cannot validate on the gui level,
        'the at least one message tend to appear in the wrong order
        If ErrorProvider.GetError(lblDispatchItems) <> "" Then
            ' The dispatch error is shown as a message box and the dispatch stops here, before the
            ' form-wide check.
            SYTARELMain.SafeMessage(ErrorProvider.GetError(lblDispatchItems), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
            Return
        End If

        ' Revalidates every field so the provider reflects current values before it is consulted.
        ValidateForm()

        'If there are any errors on the form then do not go any further
        If Not oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider, SYTARELMain.ProjectDisplayName, False, True) Then
            Exit Sub
        End If
        ' Unzipped dispatch needs an explicit Yes; any other answer cancels.
        If Not chkIsZipAttachments.Checked Then
            If SYTARELMain.SafeMessage(oAgora.Translate("@ZIP_ATTPROCEED"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) <> DialogResult.Yes Then
                Exit Sub
            End If
        End If
        ' The form stays open when DataProcess returns False.
        Dim bIsSuccessfula As Boolean = DataProcess()

        ' Refreshes the connection display after records were stamped; if that fails the form
        ' aborts regardless of the dispatch result.
        If Not Connection.EnsureDisplayIsUpToDate() Then
            Me.Abort()
            Exit Sub
        End If

        'just leave dispatch with out notifying the user if an error occurs
        If bIsSuccessfula = False Then Exit Sub

        ' A successful run closes the form, which triggers the Closing and Closed handlers.
        Me.Close()

    End Sub

    ''' <summary>
    ''' Revalidates on every check change so the dispatch error icon tracks the selection.
    ''' </summary>
    Private Sub tvDispatchItem_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvDispatchItem.AfterCheck
        ValidateDispatch()
    End Sub

    'Initialise the error provider properties
    Private Sub InitialiseErrorProvider()
        ' Icons stay steady, sit at the right middle of the text boxes and the bottom right of the
        ' labels, and the negative padding pulls them over the control itself.
        With ErrorProvider
            .BlinkStyle = ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(txtFrom, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtFrom, -18)
            .SetIconAlignment(txtSubject, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtSubject, -18)
            .SetIconAlignment(lblAttachments, ErrorIconAlignment.BottomRight)
            .SetIconPadding(lblAttachments, -15)
            .SetIconAlignment(lblDispatchItems, ErrorIconAlignment.BottomRight)
            .SetIconPadding(lblDispatchItems, -15)
        End With
    End Sub

#Region "TextControls"
    ''' <summary>
    ''' Leaving the From box rechecks that it is filled.
    ''' </summary>
    Private Sub txtFrom_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFrom.Validating
        ValidateFrom()
    End Sub
    Private Sub tvDispatchItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvDispatchItem.MouseDown
        'Resolves conflict whereby conext menu was displayed when user clicked on the checkbox to check/uncheck a node.
        If e.Button = MouseButtons.Right Then
            Try
                Dim node As NeedleTreeNode
                ' HitTest finds the node under the pointer and its context menu is removed; with
                ' no node there, the null reference is swallowed.
                node = CType(CType(sender, Agora.Needle.NeedleTreeView).HitTest(e.X, e.Y).Node, NeedleTreeNode)
                node.ContextMenuStrip = Nothing
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Leaving the tree rechecks the selection rules.
    ''' </summary>
    Private Sub tvDispatchItem_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tvDispatchItem.Validating
        ValidateDispatch()
    End Sub
    ''' <summary>
    ''' Leaving the attachment list rechecks it for duplicate names.
    ''' </summary>
    Private Sub lvAttachments_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles lvAttachments.Validating
        ValidateAttachments()
    End Sub
#End Region
#End Region

#Region "Control Validation"
    ''' <summary>
    ''' Runs all three field checks; each sets or clears its own error on the provider.
    ''' </summary>
    Private Sub ValidateForm()
        ValidateFrom()
        ValidateDispatch()
        ValidateAttachments()
    End Sub
    ''' <summary>
    ''' When ValidateMandatory reports failure the provider is left as that call set it; otherwise
    ''' the From error is cleared.
    ''' </summary>
    Private Sub ValidateFrom()
        If Not oNeedle.FormValidation.ValidateMandatory(txtFrom, lblFrom.Text, ErrorProvider) Then
            Exit Sub
        End If
        ErrorProvider.SetError(txtFrom, "")
    End Sub
    ''' <summary>
    ''' Sets an error on the dispatch label when no workbook is checked, or when one selected
    ''' contact has two checked workbooks with the same node text, and clears it otherwise; only the
    ''' first problem found is reported.
    ''' </summary>
    Private Sub ValidateDispatch()
        If Not IsAtLeastOneWorkbookSelected() Then
            ErrorProvider.SetError(lblDispatchItems, oAgora.Translate("@ONE_MUST_GEN", "@WORKBOOK"))
            Exit Sub
        End If

        'Rely on a subroutine to see working book has already been added for this contact
        Dim ListOfWorkbookPath As New ArrayList
        Dim ListOfWorkbookPathForContact As ArrayList
        Dim NodeWorkbook As String

        For iNodeContact As Integer = 0 To Me.tvDispatchItem.Nodes.Count - 1
            If Me.tvDispatchItem.Nodes(iNodeContact).CheckState <> CheckState.Unchecked Then
                ListOfWorkbookPathForContact = FindSelectedWorkbooksUnderNode(Me.tvDispatchItem.Nodes(iNodeContact))
                ' Cleared per contact: the same workbook name under different contacts is allowed,
                ' since each contact receives its own email.
                ListOfWorkbookPath.Clear()
                For iNodeWorkbook As Integer = 0 To ListOfWorkbookPathForContact.Count - 1
                    NodeWorkbook = CType(ListOfWorkbookPathForContact(iNodeWorkbook), NeedleTreeNode).Text
                    ' Compared by node text, case-sensitively. Example: a contact with 'Sales.xls'
                    ' checked under both Plan\East and Plan\West is rejected, since both files
                    ' would be written under one name.
                    If ListOfWorkbookPath.Contains(NodeWorkbook) Then
                        ErrorProvider.SetError(lblDispatchItems, oAgora.Translate("@DISPATCH_SAME", NodeWorkbook))
                        Exit Sub
                    Else
                        ListOfWorkbookPath.Add(NodeWorkbook)
                    End If
                Next
            End If
        Next
        ErrorProvider.SetError(lblDispatchItems, "")
    End Sub
    ''' <summary>
    ''' Flags two attachments whose displayed file names match when case is ignored, even from
    ''' different folders, since both would carry the same name in the email or the zip.
    ''' </summary>
    Private Sub ValidateAttachments()
        For i1 As Integer = 0 To Me.lvAttachments.Items.Count - 1
            For i2 As Integer = i1 + 1 To Me.lvAttachments.Items.Count - 1
                ' Example: C:\a\Notes.pdf and D:\b\NOTES.PDF conflict.
                If Me.lvAttachments.Items(i1).Text.ToUpper = Me.lvAttachments.Items(i2).Text.ToUpper Then
                    ErrorProvider.SetError(lblAttachments, oAgora.Translate("@FILE_DUPDETECT"))
                    Exit Sub
                End If
            Next
        Next
        ErrorProvider.SetError(lblAttachments, "")
    End Sub
    ''' <summary>
    ''' True as soon as any contact subtree holds a checked workbook leaf; the same leaf test as
    ''' CountSelectedWorkbooks, but it stops at the first hit.
    ''' </summary>
    Private Function IsAtLeastOneWorkbookSelected() As Boolean
        For i As Integer = 0 To Me.tvDispatchItem.Nodes.Count - 1
            If IsAtLeastOneWorkbookSelected(Me.tvDispatchItem.Nodes(i)) Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' Leaves pass when checked and their node yields a workbook tree item; a node with children
    ''' passes when any descendant does.
    ''' </summary>
    Private Function IsAtLeastOneWorkbookSelected(ByVal n As NeedleTreeNode) As Boolean
        If n.Nodes.Count = 0 Then
            If n.Checked Then
                Try
                    Dim WorkbookItem As VbmBudgetFileItemHelperWorkbook = CType(CType(n, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                    Return True
                Catch caught As Exception
                    'Do Nothing
                End Try
            End If
        Else
            For i As Integer = 0 To n.Nodes.Count - 1
                If IsAtLeastOneWorkbookSelected(CType(n.Nodes(i), NeedleTreeNode)) Then Return True
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Orders by contact GUID only, so records of one contact compare equal and end up adjacent
    ''' after sorting; their order among themselves is not set by this comparer.
    ''' </summary>
    Public Function Compare(ByVal x As VbmBudgetFileItemHelperWorkbook, ByVal y As VbmBudgetFileItemHelperWorkbook) As Integer Implements System.Collections.Generic.IComparer(Of VbmBudgetFileItemHelperWorkbook).Compare
        'When Dispatching, need to group workbooks together based on the contact guid of the workbook item. 
        If x.File.ContactGuid = y.File.ContactGuid Then
            Return 0
        ElseIf x.File.ContactGuid < y.File.ContactGuid Then
            Return -1
        ElseIf x.File.ContactGuid > y.File.ContactGuid Then
            Return 1
        End If
    End Function
#End Region

#Region "Attachment Processing"
    ''' <summary>
    ''' Adds files chosen in a multi-select open dialog. Paths already listed are skipped; other
    ''' files with a name already shown are added and then flagged by ValidateAttachments.
    ''' </summary>
    Private Sub cmdAssistAttachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistAttachments.Click
        Dim oDialog As New OpenFileDialog
        ' The translated filter uses commas, which become the '|' separators OpenFileDialog
        ' expects.
        oDialog.Filter = Replace(oAgora.Translate("@FILE_F_CONS2"), ",", "|")
        oDialog.Multiselect = True
        oDialog.RestoreDirectory = True
        oDialog.CheckFileExists = True
        oDialog.AddExtension = True
        If oDialog.ShowDialog = DialogResult.OK Then
            Dim lvItem As ListViewItem
            For i As Integer = 0 To oDialog.FileNames.Length - 1
                If Not IsAttachmentExists(oDialog.FileNames(i)) Then
                    lvItem = Me.lvAttachments.Items.Add(System.IO.Path.GetFileName(oDialog.FileNames(i)))
                    lvItem.Tag = oDialog.FileNames(i)
                End If
            Next
        End If
        ValidateAttachments()
    End Sub
    ''' <summary>
    ''' Exact, case-sensitive comparison of full paths against the item Tags; with no match the
    ''' function ends without a Return and yields False.
    ''' </summary>
    Private Function IsAttachmentExists(ByVal FilePath As String) As Boolean
        For i As Integer = 0 To Me.lvAttachments.Items.Count - 1
            If CStr(Me.lvAttachments.Items(i).Tag) = FilePath Then
                Return True
            End If
        Next
    End Function
    ''' <summary>
    ''' Removes every selected attachment, then rechecks duplicates because a removal can clear the
    ''' error.
    ''' </summary>
    Private Sub AttachmentDelete()
        If lvAttachments.SelectedItems.Count = 0 Then Exit Sub
        Dim lvItem As ListViewItem
        For Each lvItem In lvAttachments.SelectedItems
            lvItem.Remove()
        Next
        ValidateAttachments()
    End Sub
    Private Sub cmdAttachmentDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAttachmentDelete.Click
        AttachmentDelete()
    End Sub
    ''' <summary>
    ''' The Delete key does the same as the delete button.
    ''' </summary>
    Private Sub lvAttachments_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvAttachments.KeyUp
        If e.KeyCode = Keys.Delete Then
            AttachmentDelete()
        End If
    End Sub
    Private Sub lvAttachments_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvAttachments.Resize
        ' Keeps the single column as wide as the list less 25 pixels.
        Me.lvAttachments.Columns(0).Width = Me.lvAttachments.Width - 25
    End Sub
#End Region

#Region "Default Handling"
    ''' <summary>
    ''' Refills subject, message and attachments from the client setting saved per connection by
    ''' PersistDefaultValues. Example: 'Report' LF 'Hi{CrLf}Bye' LF 'C:\x\a.pdf' restores subject
    ''' Report, a two-line message and one attachment shown as a.pdf. A malformed value stops the
    ''' restore silently, keeping whatever was already filled.
    ''' </summary>
    Private Sub RestoreDefaultValues()
        Dim DefaultSettings As String = oAgora.Client.GetValue("SYTAREL", "wmDispatchEmailDefaults" & Me.Connection.AlchemyConnectionIndex.ToString)
        'Expected DefaultSettings = "<Subject>"&chr(10)&"<Message>"&chr(10)&"<Attachments>"&chr(10)&"<Attachments>"
        If DefaultSettings <> "" Then
            Try
                Dim DefaultSettings1 As String() = DefaultSettings.Split(ControlChars.Lf)
                txtSubject.Text = DefaultSettings1(0)
                txtMessage.Text = Replace(DefaultSettings1(1), "{CrLf}", ControlChars.CrLf)
                ' Restored paths are not checked for existence; missing files show up as
                ' attachment failures at dispatch time.
                For ifile As Integer = 2 To DefaultSettings1.Length - 1
                    Dim lvItem As ListViewItem = Me.lvAttachments.Items.Add(System.IO.Path.GetFileName(DefaultSettings1(ifile)))
                    lvItem.Tag = DefaultSettings1(ifile)
                Next
            Catch
            End Try
        End If
    End Sub
    Private Sub PersistDefaultValues()
        Dim DefaultSettings As New System.Text.StringBuilder
        'Expected DefaultSettings = "<Subject>"&chr(10)&"<Message>"&chr(10)&"<Attachments>";chr(10)&"<Attachments>"
        DefaultSettings.Append(txtSubject.Text)
        DefaultSettings.Append(ControlChars.Lf)
        ' Line breaks in the message are encoded as '{CrLf}' so that LF stays only a field
        ' separator; RestoreDefaultValues decodes them.
        DefaultSettings.Append(Replace(txtMessage.Text, ControlChars.CrLf, "{CrLf}"))

        ' Each attachment is stored by its full path, one per LF-separated field after the
        ' message.
        For ifile As Integer = 0 To Me.lvAttachments.Items.Count - 1
            DefaultSettings.Append(ControlChars.Lf)
            DefaultSettings.Append(CStr(Me.lvAttachments.Items(ifile).Tag))
        Next
        Try
            ' A write failure is only logged, and the dispatch goes ahead without saved defaults.
            oAgora.Client.SetValue("SYTAREL", "wmDispatchEmailDefaults" & Me.Connection.AlchemyConnectionIndex.ToString, DefaultSettings.ToString)
        Catch ex As System.Exception
            'Is OK to ignore - just don't set the default
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try
    End Sub
#End Region

#Region "Form Closing"
    ''' <summary>
    ''' Help callback handed to the report window by DataProcess.
    ''' </summary>
    Private Sub HelpClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        oAgora.HelpDisplay("SYTAREL:DispatchEmail")
    End Sub
    ''' <summary>
    ''' Saves placement on every close, including Cancel and Abort.
    ''' </summary>
    Private Sub DispatchViaEmail_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
    End Sub
#End Region

#Region "Dispatch via Guid passing"
    ''' <summary>
    ''' GUIDs to pre-check, compared with each tree item's Guid; workbook nodes are built from the
    ''' file record Guid.
    ''' </summary>
    Private _PassedGuids As List(Of String)
    ''' <summary>
    ''' Read by SynchroniseNodes and SynchronisePassedGuids and set only by the Guids setter.
    ''' </summary>
    Private _Style As FormStyle
    ''' <summary>
    ''' Setting a list switches to PassedGuidMode, and Nothing resets to an empty list and Normal
    ''' mode. A list set before Load is applied to every contact when the tree is built.
    ''' </summary>
    Public Property Guids() As List(Of String)
        Get
            Return _PassedGuids
        End Get
        Set(ByVal value As List(Of String))
            If value Is Nothing Then
                _PassedGuids = New List(Of String)
                _Style = FormStyle.Normal
            Else
                _PassedGuids = value
                _Style = FormStyle.PassedGuidMode
                ' Once the tree exists the list is applied at once, starting from the first
                ' top-level node, and the dispatch error is rechecked.
                If tvDispatchItem.Nodes.Count > 0 Then
                    SynchronisePassedGuids(tvDispatchItem.Nodes(0))
                    ValidateDispatch()
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Walks children before the node itself and checks any node whose tree item GUID is in
    ''' _PassedGuids, only in PassedGuidMode; a node that cannot be read as a tree item throws and
    ''' is skipped by the empty Catch.
    ''' </summary>
    Private Sub SynchronisePassedGuids(ByVal n As NeedleTreeNode)
        If n Is Nothing Then Exit Sub
        Dim i As Integer
        For i = 0 To n.Nodes.Count - 1
            SynchronisePassedGuids(CType(n.Nodes(i), NeedleTreeNode))
        Next
        Dim TreeItem As TreeItemBase
        Try
            TreeItem = CType(CType(n, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemBase)
            If _Style = FormStyle.PassedGuidMode AndAlso _PassedGuids.IndexOf(TreeItem.Guid) <> -1 Then
                n.CheckState = CheckState.Checked
            End If
        Catch
        End Try
    End Sub
#End Region

End Class
