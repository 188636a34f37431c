' Lets the user send reminder mails for budget workbooks that already have a dispatch date. The
' workbooks are grouped by contact in a tree of contact, budget, group chain and workbook. On
' load, every workbook with a dispatch date is read and sorted by contact Guid, the tree is built,
' and boxes are pre-checked either from the console selection or from Guids passed in. OK
' validates the form and runs DataProcess, which sends one mail per checked contact over SMTP or
' MAPI and writes new dispatch and due dates to each sent workbook. Each mail carries either one
' zip (the user's attachments plus that contact's workbooks) or the files attached separately.
' MessageCollector counters filled during the run feed a final report, and the adjustment-group
' answer flags shared by both dispatch routines are reset for each run. Subject, message and
' attachment paths are stored per connection and restored on the next opening.
Option Explicit On
Imports System.Text
Imports System.ComponentModel

Imports Agora.Console
Imports Agora.Engine
Imports Agora.Engine.csEngineConstants
Imports Agora.Common.XLSharp
Imports Agora.Needle

''' <summary>
''' The form is its own workbook comparer, so InitialiseDispatchItems can sort with Sort(Me). Each
''' instance serves the one connection chosen by the index passed to the constructor.
''' </summary>
Public Class Reminder
  Implements System.Collections.Generic.IComparer(Of VbmBudgetFileItemHelperWorkbook)

  ''' <summary>
  ''' The dialog for one product connection of the tree.
  ''' </summary>
  Public Sub New(ByVal ConnectionIndex As Integer)
      InitializeComponent()
      _ConnectionIndex = ConnectionIndex
  End Sub

  ''' <summary>
  ''' Index into SytarelMain.ConnectionData; every database lookup goes through the Connection
  ''' property built from it.
  ''' </summary>
  Private _ConnectionIndex As Integer
  Private _WindowMetrics As WindowMetricDetail
  Private myRootNode As Agora.Console.TreeNodeExtender

  ''' <summary>
  ''' Status window state reused by the three routines that show progress; each builds its own and
  ''' clears it at the end.
  ''' </summary>
  Private StatusBarData As GenericStatusBarData
  Private frmStatus As GenericStatusBar
  'update database filed as the dispatch message are being processed
  Private EnumeratorGuid As String
  Private EnumeratorStatus As VbmBudgetFileProcessingStatus
  Private EnumeratorDateTransferred As Date
  Private ErrorProvider As ErrorProvider

  ''' <summary>
  ''' Archive of the user's extra attachments, built once per run by
  ''' DataProcessCreateAttachmentFile. DataProcessDispatchUsingArchive copies this file for each
  ''' contact, so it must exist before that routine starts.
  ''' </summary>
  Private _ZipFileAttachments As Xceed.FileSystem.DiskFile
  Private _ZipArchiveAttachments As Xceed.Zip.ZipArchive

  ''' <summary>
  ''' Workbooks that already carry a dispatch date, sorted by contact Guid. SynchroniseNodes relies
  ''' on that order to create one contact node per run of equal Guids.
  ''' </summary>
  Private DispatchItems As List(Of VbmBudgetFileItemHelperWorkbook)
  ''' <summary>
  ''' Used only by DataProcessSendEmail as a set of keys, so an attachment path that fails is
  ''' reported and counted once per run rather than once per contact.
  ''' </summary>
  Private _ErrorMessageCollector As MessageCollector


  ''' <summary>
  ''' Normal pre-checks nodes from the console selection; PassedGuidMode checks the workbooks named
  ''' in Guids. Normal is the first member, so an unset _Style is Normal.
  ''' </summary>
  Private Enum FormStyle
    Normal
    PassedGuidMode
  End Enum

  ''' <summary>
  ''' Values are image indexes and follow the order in which InitaliseIcons adds icons, so both must
  ''' change together.
  ''' </summary>
  Private Enum Images
    Contact
    Budget
    BudgetGroup
    Workbook
  End Enum

  ''' <summary>
  ''' Last form made by GetForm, cleared in Form_Closed.
  ''' </summary>
  Private Shared _Instance As Reminder
  ''' <summary>
  ''' Set by Abort; Form_Load and InitialiseForm check it so the remaining setup is skipped once the
  ''' form is closing.
  ''' </summary>
  Private _IsAborting As Boolean
  ''' <summary>
  ''' Answer state for adjustment-group workbooks, shared by both dispatch routines and reset at the
  ''' start of each DataProcess. Yes to all and No to all stop further prompts for the rest of the
  ''' run; Cancelled stops the contact loop.
  ''' </summary>
  Private IsAdjustmentWorkbooksOptionYesToAll As Boolean
  Private IsAdjustmentWorkbooksOptionNoToAll As Boolean
  Private IsAdjustmentWorkbooksOptionCancelled As Boolean

  ''' <summary>
  ''' Each call builds a new form and replaces the shared reference; an earlier instance is not
  ''' closed here.
  ''' </summary>
  Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As Reminder
    _Instance = New Reminder(ConnectionIndex)
    Return _Instance
  End Function

  ''' <summary>
  ''' The flag is set before Close so the load sequence can see that it must not go on
  ''' synchronising.
  ''' </summary>
  Public Sub Abort()
    _IsAborting = True
    Close()
  End Sub

  ''' <summary>
  ''' Tells the connection's reminder controller the form is gone, drops the shared reference and
  ''' disposes the form.
  ''' </summary>
  Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
    Connection.FormControllers.Reminders.FormClosed()
    _Instance = Nothing
    Me.Dispose()
  End Sub

  ''' <summary>
  ''' Looked up on every access, so it always reflects the current entry for _ConnectionIndex.
  ''' </summary>
  Private ReadOnly Property Connection() As TreeItemConnection
    Get
      Return SytarelMain.ConnectionData(_ConnectionIndex)
    End Get
  End Property

#Region " Form Initialisation "
  ''' <summary>
  ''' InitialiseForm calls Abort when no workbook qualifies; this check stops the tree from being
  ''' built on a form that is closing.
  ''' </summary>
  Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs)
    InitialiseForm()
    If _IsAborting Then Return
    Synchronise()
  End Sub

  Private Sub InitialiseForm()
    oAgora.FormTranslate(Me)

    ' The From box shows the MAPI profile name in angle brackets or the SMTP reply address. Only
    ' the SMTP branch of DataProcessSendEmail uses it as the sender.
    Select Case oAgora.Direct.System.EmailSettingsGet.MailSystem
      Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_MAPI
        txtFrom.Text = "<" & oAgora.Direct.System.EmailSettingsGet.MAPI.ProfileName & ">"

      Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_SMTP
        txtFrom.Text = oAgora.Direct.System.EmailSettingsGet.ReplyAddress

    End Select

    InitaliseIcons()

    ' The delete button shows only the icon, taken from a one-image list.
    cmdAttachmentDelete.Text = ""
    Dim oImageList As New ImageList
    oImageList.Images.Add(oNeedle.ResourceManager.IconGet(IconHashTable, "Delete"))
    cmdAttachmentDelete.ImageList = oImageList
    cmdAttachmentDelete.ImageIndex = 0

    ' Returns early after Abort so the error provider, saved defaults and window metrics are not
    ' applied to a closing form.
    InitialiseDispatchItems()
    If _IsAborting Then Return

    InitialiseErrorProvider()

    ' Fills subject, message and attachment list from the values stored by PersistDefaultValues
    ' for this connection.
    RestoreDefaultValues()

    oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
  End Sub

  ''' <summary>
  ''' Adds four icons in the order of the Images enum: contact 0, budget 1, budget group 2, workbook
  ''' 3.
  ''' </summary>
  Private Sub InitaliseIcons()
    tvDispatchItem.IconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Contact"))
    tvDispatchItem.IconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Budget"))
    tvDispatchItem.IconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Budget Group"))
    tvDispatchItem.IconAdd(oNeedle.ResourceManager.IconGet(IconHashTable, "Workbook"))
  End Sub

  ''' <summary>
  ''' Keeps only workbooks whose DateDispatched is later than DateTimeDefault, that is, ones
  ''' dispatched before, and sorts them by contact. When none remain, a message is shown and the
  ''' form aborts.
  ''' </summary>
  Private Sub InitialiseDispatchItems()
    'get all workbooks
    DispatchItems.Clear()
    Dim bdWorkbooks As List(Of VbmBudgetFileItemHelperWorkbook)
    bdWorkbooks = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindList
    Dim k As Integer
    For k = 0 To bdWorkbooks.Count - 1 Step 1
      If bdWorkbooks(k).File.DateDispatched > DateTimeDefault Then DispatchItems.Add(bdWorkbooks(k))
    Next
    ' Sort(Me) uses Compare below, which looks only at the contact; workbooks of one contact may
    ' end up in any order among themselves.
    DispatchItems.Sort(Me)

    If DispatchItems.Count = 0 Then
      SafeMessage(oAgora.Translate("@REMIND_NONE"), "", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
      Abort()
    End If
  End Sub
#End Region

#Region " Synchronisation "
  ''' <summary>
  ''' Sets the caption with the connection text, then rebuilds the tree while the console status
  ''' form shows an update message.
  ''' </summary>
  Private Sub Synchronise()

    'client area synchronisation
    Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Reminders", IconManager.IconStyle.S16X16)
    Text = oAgora.Translate("@BGT_REMCAPTION") & " [" & Connection.Text & "]"

    oConsole.StatusForm.Message = oAgora.Translate("@DISPLAY_UPDATE")
    SynchroniseNodes()
    oConsole.StatusForm.Close()

  End Sub

  ''' <summary>
  ''' Builds one top-level node per contact, with the contact's email in Tag, and hangs each
  ''' workbook below its budget and group path. It then sets the check boxes and validates. Example:
  ''' sorted contact Guids A, A, B give nodes A and B, and A's two workbooks share any common path
  ''' nodes.
  ''' </summary>
  Private Sub SynchroniseNodes()
    'we have all the workbooks for those that have been selected and a set of nodes rooted accordingly.....
    Dim LastContactGuid As String = ""
    Dim NodeForContact As Needle.NeedleTreeNode = Nothing
    Try
      tvDispatchItem.BeginUpdate()
      tvDispatchItem.Nodes.Clear()

      Dim i As Integer
      For i = 0 To DispatchItems.Count - 1 Step 1
        Dim bdWorkbook As VbmBudgetFileItemHelperWorkbook
        bdWorkbook = DispatchItems.Item(i)
        'for this workbook find the rooting node by building a tree of group nodes....
        If bdWorkbook.File.ContactGuid <> "" Then

          'if the contact heading is not already created in the tree control add it
          If bdWorkbook.File.ContactGuid <> LastContactGuid Then
            If Not NodeForContact Is Nothing Then NodeForContact.ExpandAll()
            Dim Contact As VbmContact
            ' The contact's email stored in Tag is the address that both dispatch routines send
            ' to.
            Contact = Connection.Database.TableHandlers.Contact.FindByGuid(bdWorkbook.File.ContactGuid)

            NodeForContact = New Needle.NeedleTreeNode(Contact.DisplayNameFull)
            NodeForContact.Tag = Contact.Email
            NodeForContact.IsCheckBoxInteractive = True
            tvDispatchItem.Nodes.Add(NodeForContact)
            LastContactGuid = bdWorkbook.File.ContactGuid
          End If

          ' A fresh tree item is made for each workbook. Its Extender is the node placed in the
          ' tree, and the dispatch code later reaches the workbook item from that node through
          ' ConsoleTreeItemGet.
          Dim TreeItem As New TreeItemFileWorkbook(bdWorkbook.File.Guid, Connection.ConnectionIndex)
          TreeItem.ResetExtender()
          BuildPathToItem(NodeForContact, TreeItem)
          CType(TreeItem.Extender, Needle.NeedleTreeNode).IsCheckBoxInteractive = True
        End If
      Next

      'now set the default check box state to the current treeview selection
      If _Style = FormStyle.Normal Then
        Try
          Dim SelectedNode As Agora.Console.TreeNodeExtender = oConsole.GetSelectedNode
          If Not SelectedNode Is Nothing Then
            Dim ParentPart As String
            Dim PathToMatch As String
            Dim SearchPath() As String = SelectedNode.FullPath.Split("\"c)
            ParentPart = ""
            Dim j As Integer
            For j = 3 To SearchPath.Length - 2
              ParentPart = ParentPart & SearchPath(j) & "\"
            Next
            ParentPart = ParentPart & SelectedNode.Text
            For j = 0 To tvDispatchItem.Nodes.Count - 1
              If SearchPath.Length = 3 Then
                tvDispatchItem.Nodes(j).Checked = True
              Else
                PathToMatch = tvDispatchItem.Nodes(j).Text & "\" & ParentPart
                Dim Node As Needle.NeedleTreeNode = CType(oNeedle.FormsControlFunctions.FindNode(tvDispatchItem.Nodes(j), PathToMatch), Needle.NeedleTreeNode)
                If Not Node Is Nothing Then
                  Node.Checked = True
                End If
              End If
            Next
          End If

        Catch ex As Exception
          ' in case of error simply dont set the default checked item
        End Try
      Else
        'in passed GUID mode select the required workbooks
        Dim k As Integer
        For k = 0 To tvDispatchItem.Nodes.Count - 1
          SynchronisePassedGuids(tvDispatchItem.Nodes(k))
        Next
      End If

      ' Sets or clears the dispatch error from the checks just made, so the OK button sees the
      ' current state.
      ValidateDispatch()

      ' Expands the last contact; inside the loop a contact is only expanded when the next one
      ' starts.
      If Not NodeForContact Is Nothing Then NodeForContact.ExpandAll()

    Finally
      ' EndUpdate sits in Finally so the tree repaints even if building fails.
      tvDispatchItem.EndUpdate()
    End Try

  End Sub

  ''' <summary>
  ''' Walks down from the contact node along the segments of PathToBudget, reusing a child whose
  ''' Text matches and creating one otherwise, then adds the workbook's node. The first segment gets
  ''' the budget icon and deeper ones the group icon. Example: "B1\G1\G2" reuses B1 if present,
  ''' creates G1 and G2 if missing, and puts the workbook under G2.
  ''' </summary>
  Private Sub BuildPathToItem(ByRef root As Needle.NeedleTreeNode, ByRef item As TreeItemFileWorkbook)
    Dim Parent As Needle.NeedleTreeNode
    Dim WasFound As Boolean
    Parent = root
    root.IconIndexNoChildren = Images.Contact
    root.IconIndexExpanded = Images.Contact
    root.IconIndexExpandedNot = Images.Contact
    Try
      Dim PathToItem As String = PathToBudget(item.Item.File.BudgetGroupGuid)
      Dim Path() As String = PathToItem.Split("\"c)
      Dim i As Integer
      For i = 0 To Path.Length - 1
        WasFound = False
        Dim j As Integer
        For j = 0 To Parent.Nodes.Count - 1
          If Parent.Nodes.Item(j).Text = Path(i) Then
            Parent = CType(Parent.Nodes.Item(j), Needle.NeedleTreeNode)
            WasFound = True
            Exit For
          End If
        Next
        If Not WasFound Then
          ' Add returns the new node's index, which is used at once to fetch that node.
          Parent = CType(Parent.Nodes.Item(Parent.Nodes.Add(New Needle.NeedleTreeNode(Path(i)))), Needle.NeedleTreeNode)
          If i = 0 Then
            Parent.IconIndexNoChildren = Images.Budget
            Parent.IconIndexExpandedNot = Images.Budget
            Parent.IconIndexExpanded = Images.Budget
          Else
            Parent.IconIndexNoChildren = Images.BudgetGroup
            Parent.IconIndexExpandedNot = Images.BudgetGroup
            Parent.IconIndexExpanded = Images.BudgetGroup
          End If
          Parent.IsCheckBoxInteractive = True
        End If
      Next
      Parent = CType(Parent.Nodes.Item(Parent.Nodes.Add(item.Extender)), Needle.NeedleTreeNode)
      Parent.IconIndexNoChildren = Images.Workbook
      Parent.IconIndexExpandedNot = Images.Workbook
      Parent.IconIndexExpanded = Images.Workbook
    Catch ex As System.Exception
      'if the lookup fails we get a brand new path
      item.Text = "???\" & item.Text
      ' On any failure the workbook goes straight under the contact, with ??? prefixed to its
      ' text, so it still appears and can be checked.
      Parent = CType(root.Nodes.Item(root.Nodes.Add(item.Extender)), Needle.NeedleTreeNode)
      Parent.IconIndexNoChildren = Images.Workbook
      Parent.IconIndexExpandedNot = Images.Workbook
      Parent.IconIndexExpanded = Images.Workbook
      Parent.IsCheckBoxInteractive = True
    End Try
  End Sub

  ''' <summary>
  ''' Climbs from the workbook's group through parent groups to the budget, building
  ''' "Budget\Group\...\Group". A missing group or budget puts ??? in its place. More than 1000
  ''' steps returns an empty path, which BuildPathToItem splits into one empty-named node. Example:
  ''' group G2 with parent G1, whose parent is budget B, gives "B\G1\G2".
  ''' </summary>
  Private Function PathToBudget(ByVal GUID As String) As String
    'take a lookup instead
    Dim Path As String
    Dim DeadEndCheck As Integer
    Dim Budget As VbmBudgetItem
    Dim BudgetGroup As VbmBudgetGroupItem

    BudgetGroup = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(GUID)
    ' An unknown starting group returns ??? alone, so the workbook sits under a single ??? node.
    If BudgetGroup Is Nothing Then Return "???"
    Path = BudgetGroup.Name

    While BudgetGroup.ParentType <> VbmBudgetGroupParentType.Budget
      ' while (not find parent budget ) GUID = parent group
      BudgetGroup = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(BudgetGroup.ParentGuid)
      If BudgetGroup Is Nothing Then Return "???\" & Path
      Path = BudgetGroup.Name & "\" & Path
      DeadEndCheck += 1
      ' Stops a parent chain that loops back on itself.
      If DeadEndCheck > 1000 Then Return ""
    End While

    If BudgetGroup Is Nothing Then Return "???\" & Path
    If BudgetGroup.ParentType = VbmBudgetGroupParentType.Budget Then
      Budget = Connection.Database.TableHandlers.Budget.FindByGuid(BudgetGroup.ParentGuid)
      If Budget Is Nothing Then Return "???\" & Path
      Return Budget.Name & "\" & Path
    Else
      Return "???\" & Path
    End If
  End Function

#End Region

#Region " Data Processing "
  ''' <summary>
  ''' Sets up counters, refuses to run when no workbook is checked, resets the adjustment answers,
  ''' runs one dispatch route and shows the report. It returns False only when nothing was selected,
  ''' which keeps the form open; otherwise it returns True after the report.
  ''' </summary>
  Private Function DataProcess() As Boolean

    MessageCollector = New MessageCollector
    MessageCollector.AddCounter("AttachmentSuccess")
    MessageCollector.AddCounter("AttachmentFailure")

    MessageCollector.AddCounter("WorkbookSuccess")
    MessageCollector.AddCounter("WorkbookFailure")

    MessageCollector.AddCounter("EmailSuccess")
    MessageCollector.AddCounter("EmailFailure")

    MessageCollector.AddCounter("WorkbookCount")
    MessageCollector.AddCounter("DispatchIgnoredSecurity")
    MessageCollector.AddCounter("DispatchAdjustmentWorkbookIgnored")

    _ErrorMessageCollector = New MessageCollector

    ' Counts checked workbook leaves across all contacts.
    MessageCollector.FindCounter("WorkbookCount").Value = CountSelectedWorkbooks()

    If MessageCollector.FindCounter("WorkbookCount").Value = 0 Then
      SafeMessage(oAgora.Translate("@DISPATCH_SELNO"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
      Return False
    End If

    ' These flags are reset for every run, so the first workbook in an adjustment group asks.
    IsAdjustmentWorkbooksOptionYesToAll = False
    IsAdjustmentWorkbooksOptionNoToAll = False
    IsAdjustmentWorkbooksOptionCancelled = False

    ' The zip route builds the shared attachment archive first, because each contact's dispatch
    ' copies it.
    If chkIsZipAttachments.Checked Then
      DataProcessCreateAttachmentFile()
      DataProcessDispatchUsingArchive()
    Else
      DataProcessDispatchUsingArchiveNot()
      ' In this route, attachment failures are counted by DataProcessSendEmail once per path, so
      ' successes are the listed attachments minus failures. Example: 3 listed and 1 missing gives
      ' 2, however many contacts were mailed. The failure count also includes workbook files that
      ' could not be attached.
      MessageCollector.FindCounter("AttachmentSuccess").Value = lvAttachments.Items.Count - MessageCollector.FindCounter("AttachmentFailure").Value
    End If

    MessageCollector.AddMessage("")
    MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NUMSENT", MessageCollector.FindCounter("EmailSuccess").Value.ToString))
    MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NUMOATT", MessageCollector.FindCounter("AttachmentSuccess").Value.ToString))
    MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NUMOATTF", MessageCollector.FindCounter("AttachmentFailure").Value.ToString))
    MessageCollector.AddMessage(oAgora.Translate("@WB_NUMDISP", MessageCollector.FindCounter("WorkbookSuccess").Value.ToString))
    MessageCollector.AddMessage(oAgora.Translate("@WB_NUMDISPFAIL", MessageCollector.FindCounter("WorkbookFailure").Value.ToString))
    MessageCollector.AddMessage(oAgora.Translate("@WB_NUMIGNORSEC", MessageCollector.FindCounter("DispatchIgnoredSecurity").Value.ToString))
    ' The adjustment line appears only when something was skipped for that reason, and the abort
    ' note only when the user chose Cancel.
    If MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value <> 0 Then
      MessageCollector.AddMessage(oAgora.Translate("@WB_NUMIGNORADJ", MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value.ToString))
    End If
    If IsAdjustmentWorkbooksOptionCancelled Then
      MessageCollector.AddMessage("")
      MessageCollector.AddMessage(oAgora.Translate("@OPERATION_ABRT"))
    End If

    ' The report's window metric key includes the connection index.
    Dim WindowMetric As New WindowMetricDetail("SYTAREL", "wmDispatchRemindersReport" & Connection.AlchemyConnectionIndex.ToString)
    MessageCollector.Report(oAgora.Translate("@REMIND_REPORT"), WindowMetric, AddressOf HelpClick)

    Return True

  End Function

  ''' <summary>
  ''' Builds the attachment archive in a temp folder from the attachment list, whose item Tags hold
  ''' full paths. The old archive file is deleted first so files from an earlier run are not carried
  ''' over. Present files are copied in and counted as successes; missing ones are reported and
  ''' counted as failures.
  ''' </summary>
  Private Sub DataProcessCreateAttachmentFile()
    StatusBarData = New GenericStatusBarData(oAgora.Translate("@ATTACH_INPROG"))
    Dim StatusBarDataOperation As GenericStatusBarDataItem
    StatusBarDataOperation = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Normal))

    Dim StatusBarDataProgress As GenericStatusBarDataItem
    StatusBarDataProgress = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.ProgressBar))
    StatusBarDataProgress.Maximum = lvAttachments.Items.Count
    frmStatus = New GenericStatusBar
    frmStatus.AddStatusBarData(StatusBarData)

    Try
      Dim AttachmentPathFolder As String
      Dim AttachmentPathFile As String
      ' CreateDirectory does nothing when the folder exists, and File.Delete does nothing when the
      ' file is missing, so both are safe to run on every pass.
      AttachmentPathFolder = IO.Path.GetTempPath & "Renverex\SYTAREL\"
      AttachmentPathFile = AttachmentPathFolder & IO.Path.GetFileNameWithoutExtension(AttachmentPathFolder) & ".zip"
      IO.Directory.CreateDirectory(AttachmentPathFolder)
      IO.File.Delete(AttachmentPathFile)
      _ZipFileAttachments = New Xceed.FileSystem.DiskFile(AttachmentPathFile)
      _ZipArchiveAttachments = New Xceed.Zip.ZipArchive(_ZipFileAttachments)

      Dim oDiskFileAttachment As Xceed.FileSystem.DiskFile

      Dim j As Integer
      For j = 0 To lvAttachments.Items.Count - 1 Step 1
        StatusBarDataOperation.Text = lvAttachments.Items(j).Text
        StatusBarDataProgress.Value += 1
        frmStatus.Show()

        oDiskFileAttachment = New Xceed.FileSystem.DiskFile(CStr(lvAttachments.Items(j).Tag))
        If oDiskFileAttachment.Exists Then
          oDiskFileAttachment.CopyTo(_ZipArchiveAttachments, True)
          MessageCollector.FindCounter("AttachmentSuccess").Value += 1
        Else
          MessageCollector.AddMessage(oAgora.Translate("@ATTACH_ONOFIND", oDiskFileAttachment.FullName) & " (" & oAgora.Translate("@FILENOTFOUND") & ")")
          MessageCollector.FindCounter("AttachmentFailure").Value += 1
        End If
      Next

    Catch ex As Exception
      oNeedle.Debug.Diagnostic(ex.Message)
    End Try

    ' The status window closes before the final check. Creating an empty archive when nothing was
    ' added keeps the per-contact copy in DataProcessDispatchUsingArchive from failing on a
    ' missing file.
    frmStatus.Close()
    StatusBarData = Nothing
    'finally check that the zip file has been created
    If Not _ZipFileAttachments.Exists Then _ZipFileAttachments.Create()

  End Sub

  ''' <summary>
  ''' Returns every checked leaf under root, searching depth first, and includes root itself when it
  ''' is a checked leaf. Group nodes are never returned, even when checked. An error anywhere gives
  ''' an empty list for that call.
  ''' </summary>
  Private Function FindSelectedWorkbooksUnderNode(ByVal root As Needle.NeedleTreeNode) As System.Collections.ArrayList
    Dim i As Integer
    Try
      FindSelectedWorkbooksUnderNode = New System.Collections.ArrayList
      If root.Nodes.Count = 0 And root.Checked Then
        FindSelectedWorkbooksUnderNode.Add(root)
      End If
      For i = 0 To root.Nodes.Count - 1
        FindSelectedWorkbooksUnderNode.AddRange(FindSelectedWorkbooksUnderNode(CType(root.Nodes(i), Needle.NeedleTreeNode)))
      Next
    Catch
      Return New System.Collections.ArrayList
    End Try
  End Function

  ''' <summary>
  ''' For each contact that is not unchecked, copies the attachment archive to one working zip,
  ''' moves each permitted workbook into it and mails only that zip. A contact is mailed only when
  ''' at least one workbook was added, so attachments alone never go out.
  ''' </summary>
  Private Sub DataProcessDispatchUsingArchive()

    'for each checked contact
    'for each file under each group of a budget
    ' if exists, create an attachment and add to zip 
    ' if not exists, write error message to dispatch summary
    'dispatch the message

    StatusBarData = New GenericStatusBarData(oAgora.Translate("@DISPATCH_INPRO"))
    Dim StatusBarDataOperation As GenericStatusBarDataItem
    StatusBarDataOperation = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Normal))

    Dim StatusBarDataProgress As GenericStatusBarDataItem
    StatusBarDataProgress = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.ProgressBar))
    ' The progress maximum counts contacts, matching one progress step per contact below.
    StatusBarDataProgress.Maximum = CountSelectedEmailAddresses()

    frmStatus = New GenericStatusBar
    frmStatus.AddStatusBarData(StatusBarData)

    Try
      'create a zip file that will be used to attach each workbook
      Dim WorkbookAttachmentPathFile As String
      WorkbookAttachmentPathFile = IO.Path.GetTempPath & "Renverex\SYTAREL\Reminder.zip"
      Dim DestinationFile As Xceed.FileSystem.DiskFile
      Dim WorkbookAttachmentFileName As String
      Dim oWorkbookItem As VbmBudgetFileItemHelperWorkbook
      Dim j As Integer
      For j = 0 To tvDispatchItem.Nodes.Count - 1 Step 1
        ' for each address
        If tvDispatchItem.Nodes(j).CheckState <> CheckState.Unchecked Then
          StatusBarDataOperation.Text = tvDispatchItem.Nodes(j).Text
          StatusBarDataProgress.Value += 1
          frmStatus.Show()

          DestinationFile = New Xceed.FileSystem.DiskFile(WorkbookAttachmentPathFile)
          _ZipFileAttachments.CopyTo(DestinationFile, True)

          ' Adds one message per contact stating how many attachments are already in the archive.
          If MessageCollector.FindCounter("AttachmentSuccess").Value > 0 Then
            MessageCollector.AddMessage(oAgora.Translate("@ZIP_NUMOATTACH", MessageCollector.FindCounter("AttachmentSuccess").Value.ToString))
          End If

          Dim Archive As Xceed.Zip.ZipArchive
          Archive = New Xceed.Zip.ZipArchive(DestinationFile)
          'copy all the attachments to the new zip archive....
          Dim AttachmentFilePaths As New System.Collections.ArrayList
          ' Only the working zip is attached; the workbooks travel inside it.
          AttachmentFilePaths.Add(DestinationFile.FullName)

          Dim AttachmentCount As Integer = 0
          Dim WorkbookNode As Needle.NeedleTreeNode, WorkbookNodes As ArrayList
          WorkbookNodes = FindSelectedWorkbooksUnderNode(tvDispatchItem.Nodes(j))
          Dim k As Integer
          For k = 0 To WorkbookNodes.Count - 1 Step 1
            WorkbookNode = CType(WorkbookNodes.Item(k), Needle.NeedleTreeNode)
            If WorkbookNode.Checked Then
              Try
                ' The cast fails for leaves that are not workbook items, and the Catch below
                ' counts those as failures.
                oWorkbookItem = CType(CType(WorkbookNode, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item

                ' Re-reads the record by file Guid, so a workbook deleted elsewhere since the tree
                ' was built is reported rather than sent.
                If Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(oWorkbookItem.File.FileGuid) Is Nothing Then

                  MessageCollector.AddMessage(oAgora.Translate("@WB_ADDFAIL") & " (" & oAgora.Translate("@DELETE_BYOTHER") & ") - " & WorkbookNode.Text)
                  MessageCollector.FindCounter("WorkbookFailure").Value += 1
                Else
                  'the workbook exists
                  'see if user has rights to process
                  Dim IsOKtoCopy As Boolean = False
                  Dim IsOKtoProcess As Boolean = True
                  Dim oUser As VbmUser = Connection.Filter.CurrentUser
                  Dim oBudgetUser As VbmBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(oUser.UserId, oWorkbookItem.File.Guid)
                  ' Super users skip this check. Other users need a budget user row for this
                  ' workbook and the WorkbookDispatch bit in its Permissions. Example: Permissions
                  ' without that bit give 0 after And, so the workbook is skipped and counted as
                  ' ignored for security.
                  If Not oAgora.User.ProfileGrantsAccessTo(oUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                    If oBudgetUser Is Nothing Then
                      MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@USER_NOACBUD") & ")")
                      MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                      IsOKtoProcess = False
                    Else
                      If (oBudgetUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDispatch) = 0 Then
                        MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@SEC_PERM_NOPRC") & ")")
                        MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                        IsOKtoProcess = False
                      End If
                    End If
                  End If

                  If IsOKtoProcess Then
                    Dim IsDispatchAllowed As Boolean
                    ' IsDispatchAllowed is True for workbooks in an adjustment group. Only those
                    ' go through the prompt; all other workbooks are copied without asking.
                    IsDispatchAllowed = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oWorkbookItem.File.BudgetGroupGuid).IsAdjustmentGroup
                    If IsDispatchAllowed Then
                      ' After Yes to all or No to all, the stored answer decides without a prompt
                      ' for the rest of the run, across contacts.
                      If IsAdjustmentWorkbooksOptionNoToAll Or IsAdjustmentWorkbooksOptionYesToAll Then
                        IsOKtoCopy = IsAdjustmentWorkbooksOptionYesToAll
                      Else
                        ' The dialog returns 0 to 4 as the case comments show. Cancel jumps to
                        ' Cancelled, so this contact is still mailed what was added so far, and
                        ' then the outer loop stops.
                        Select Case SafeMessageYesNoBothAllCancel(oAgora.Translate("@WB_PROC_ADJ?", oWorkbookItem.File.Name), "", System.Drawing.SystemIcons.Question)
                          Case 0 'Yes
                            IsOKtoCopy = True
                          Case 1 'No
                            IsOKtoCopy = False
                          Case 2 'Yes to all
                            IsOKtoCopy = True
                            IsAdjustmentWorkbooksOptionYesToAll = True
                          Case 3 'No to all
                            IsOKtoCopy = False
                            IsAdjustmentWorkbooksOptionNoToAll = True
                          Case 4 'Cancel
                            IsAdjustmentWorkbooksOptionCancelled = True
                            GoTo Cancelled
                        End Select
                      End If
                      If IsOKtoCopy = False Then
                        MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@WB_ADJ") & ")")
                        MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value += 1
                      End If
                    Else
                      IsOKtoCopy = True
                    End If

                    If IsOKtoCopy Then
                      Dim WorkbookPath As String
                      ' Each workbook is decompressed to its own name in a temp subfolder and then
                      ' moved into the archive, which takes the file out of that folder.
                      WorkbookPath = IO.Path.GetTempPath & "Renverex\SYTAREL\SytarelReminders"
                      IO.Directory.CreateDirectory(WorkbookPath)
                      WorkbookAttachmentFileName = WorkbookPath & IO.Path.DirectorySeparatorChar & oWorkbookItem.File.Name
                      Dim SourceFile As Xceed.FileSystem.DiskFile
                      oNeedle.ByteArrayToFile(Xceed.Compression.QuickCompression.Decompress(oWorkbookItem.Workbook.FileImage), WorkbookAttachmentFileName)
                      SourceFile = New Xceed.FileSystem.DiskFile(WorkbookAttachmentFileName)
                      SourceFile.MoveTo(Archive, False)
                      ' The record gets a new dispatch date and the form's due date and is written
                      ' with a Dispatched audit entry before any mail is sent, so a later send
                      ' failure leaves it updated.
                      oWorkbookItem.File.DateDispatched = Connection.GetDateTime
                      oWorkbookItem.File.DateDue = dtpDateDue.Value
                      Connection.Database.TableHandlers.BudgetFileWorkbookFile.Update(oWorkbookItem, VbmAuditMessageStyle.Dispatched, False, Nothing)
                      MessageCollector.AddMessage(oAgora.Translate("@ZIP_NUMOATTAC2", WorkbookNode.Text))
                      MessageCollector.FindCounter("WorkbookSuccess").Value += 1
                      AttachmentCount += 1
                    End If
                  End If
                End If

                oWorkbookItem = Nothing
                System.GC.Collect()

              Catch ex As Exception
                ' A failure on one workbook is counted, and the loop moves on to the next.
                MessageCollector.AddMessage(oAgora.Translate("@WB_ADDFAIL") & " (" & oAgora.Translate("@MISC_ERROR") & ") - " & WorkbookNode.Text)
                MessageCollector.FindCounter("WorkbookFailure").Value += 1
              End Try
            End If
          Next

' Reached normally after the workbook loop, or by the jump from the Cancel answer.
Cancelled:    'Just fall through here
          If AttachmentCount > 0 Then
            'send the email with popular attachment
            Dim IsSent As Boolean = False
            Try
              ' The address comes from the contact node's Tag. Exceptions from sending are logged
              ' and treated as not sent.
              IsSent = DataProcessSendEmail(CStr(tvDispatchItem.Nodes(j).Tag), AttachmentFilePaths)
            Catch ex As Exception
              oNeedle.Debug.Diagnostic(ex.Message)
            End Try
            If IsSent Then
              MessageCollector.AddMessage(oAgora.Translate("@EMAIL_SENT") & " (" & CStr(tvDispatchItem.Nodes(j).Tag) & ")")
              MessageCollector.FindCounter("EmailSuccess").Value += 1
            Else
              MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NO_SEND") & " (" & CStr(tvDispatchItem.Nodes(j).Tag) & ")")
              MessageCollector.FindCounter("EmailFailure").Value += 1
            End If
          End If
          'delete the copy of the zip otherwise the zip grows and grows....
          Try
            ' A failed delete is only logged; the next contact's CopyTo overwrites the file
            ' anyway.
            DestinationFile.Delete()
          Catch ex As Exception
            oNeedle.Debug.Diagnostic(ex.Message)
          End Try
        End If
        ' Checked after each contact, so Cancel stops all remaining contacts.
        If IsAdjustmentWorkbooksOptionCancelled Then GoTo CancelFinished
      Next

    Catch ex As Exception
      ' An error outside the per-workbook handling ends the whole loop and is only logged.
      oNeedle.Debug.Diagnostic(ex.Message)
    End Try

CancelFinished:
    ' Closes the status window on both the normal and the cancelled path.
    frmStatus.Close()
    StatusBarData = Nothing

  End Sub

  ''' <summary>
  ''' Applies the same selection, security and adjustment rules as the archive route, but attaches
  ''' files one by one. Each contact gets the user's attachments plus its own decompressed
  ''' workbooks. Mail goes out only when at least one workbook was added.
  ''' </summary>
  Private Sub DataProcessDispatchUsingArchiveNot()
    'for each checked contact
    'for each file under each group of a budget
    ' if exists, create an attachment and add to zip 
    ' if not exists, write error message to dispatch summary
    'dispatch the message

    StatusBarData = New GenericStatusBarData(oAgora.Translate("@DISPATCH_INPRO"))
    Dim StatusBarDataOperation As GenericStatusBarDataItem
    StatusBarDataOperation = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.Normal))

    Dim StatusBarDataProgress As GenericStatusBarDataItem
    StatusBarDataProgress = StatusBarData.AddItem(New GenericStatusBarDataItem(GenericStatusBarDataItemStyle.ProgressBar))
    StatusBarDataProgress.Maximum = CountSelectedEmailAddresses()
    frmStatus = New GenericStatusBar
    frmStatus.AddStatusBarData(StatusBarData)

    Dim WorkbookAttachmentFileName As String
    Dim oWorkbookItem As VbmBudgetFileItemHelperWorkbook
    Dim WorkbookAttachmentFileList As System.Collections.ArrayList

    Try

      ' Paths come from item Tags, which hold the full paths set when attachments were added or
      ' restored.
      WorkbookAttachmentFileList = New System.Collections.ArrayList
      Dim j As Integer
      For j = 0 To lvAttachments.Items.Count - 1 Step 1
        WorkbookAttachmentFileList.Add(CStr(lvAttachments.Items(j).Tag))
      Next

      For j = 0 To tvDispatchItem.Nodes.Count - 1 Step 1
        ' for each address
        If tvDispatchItem.Nodes(j).CheckState <> CheckState.Unchecked Then
          StatusBarDataOperation.Text = tvDispatchItem.Nodes(j).Text
          StatusBarDataProgress.Value += 1
          frmStatus.Show()

          Dim AttachmentFilePaths As System.Collections.ArrayList
          ' Each contact starts from a copy of the shared list, so workbook paths added for one
          ' contact do not carry over to the next.
          AttachmentFilePaths = CType(WorkbookAttachmentFileList.Clone, System.Collections.ArrayList)
          Dim AttachmentCount As Integer = 0
          Dim WorkbookNode As Needle.NeedleTreeNode, WorkbookNodes As ArrayList
          WorkbookNodes = FindSelectedWorkbooksUnderNode(tvDispatchItem.Nodes(j))
          Dim k As Integer
          For k = 0 To WorkbookNodes.Count - 1 Step 1
            WorkbookNode = CType(WorkbookNodes.Item(k), Needle.NeedleTreeNode)
            If WorkbookNode.Checked Then
              Try
                'check that the underlying item is still valid

                oWorkbookItem = CType(CType(WorkbookNode, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
                If Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByFileGuid(oWorkbookItem.File.FileGuid) Is Nothing Then
                  MessageCollector.AddMessage(oAgora.Translate("@WB_ADDFAIL") & " (" & oAgora.Translate("@DELETE_BYOTHER") & ") - " & WorkbookNode.Text)
                  MessageCollector.FindCounter("WorkbookFailure").Value += 1
                Else
                  'the workbook exists, see if user has rights to process
                  Dim IsOKtoCopy As Boolean = False
                  Dim IsOKtoProcess As Boolean = True
                  Dim oUser As VbmUser = Connection.Filter.CurrentUser
                  Dim oBudgetUser As VbmBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(oUser.UserId, oWorkbookItem.File.Guid)
                  If Not oAgora.User.ProfileGrantsAccessTo(oUser.UserName, LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                    If oBudgetUser Is Nothing Then
                      MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@USER_NOACBUD") & ")")
                      MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                      IsOKtoProcess = False
                    Else
                      If (oBudgetUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDispatch) = 0 Then
                        MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@SEC_PERM_NOPRC") & ")")
                        MessageCollector.FindCounter("DispatchIgnoredSecurity").Value += 1
                        IsOKtoProcess = False
                      End If
                    End If
                  End If

                  If IsOKtoProcess Then
                    Dim IsDispatchAllowed As Boolean
                    IsDispatchAllowed = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(oWorkbookItem.File.BudgetGroupGuid).IsAdjustmentGroup
                    If IsDispatchAllowed Then
                      If IsAdjustmentWorkbooksOptionNoToAll Or IsAdjustmentWorkbooksOptionYesToAll Then
                        IsOKtoCopy = IsAdjustmentWorkbooksOptionYesToAll
                      Else
                        Select Case SafeMessageYesNoBothAllCancel(oAgora.Translate("@WB_PROC_ADJ?", oWorkbookItem.File.Name), "", System.Drawing.SystemIcons.Question)
                          Case 0 'Yes
                            IsOKtoCopy = True
                          Case 1 'No
                            IsOKtoCopy = False
                          Case 2 'Yes to all
                            IsOKtoCopy = True
                            IsAdjustmentWorkbooksOptionYesToAll = True
                          Case 3 'No to all
                            IsOKtoCopy = False
                            IsAdjustmentWorkbooksOptionNoToAll = True
                          Case 4 'Cancel
                            IsAdjustmentWorkbooksOptionCancelled = True
                            GoTo Cancelled
                        End Select
                      End If
                      If Not IsOKtoCopy Then
                        MessageCollector.AddMessage(WorkbookNode.FullPath & " " & oAgora.Translate("@DISPATCH_IGNOR") & " (" & oAgora.Translate("@WB_ADJ") & ")")
                        MessageCollector.FindCounter("DispatchAdjustmentWorkbookIgnored").Value += 1
                      End If
                    Else
                      IsOKtoCopy = True
                    End If

                    If IsOKtoCopy Then
                      'Add to the attachment list
                      WorkbookAttachmentFileName = IO.Path.GetTempPath & "Renverex\SYTAREL\" & oWorkbookItem.File.Name
                      oNeedle.ByteArrayToFile(Xceed.Compression.QuickCompression.Decompress(oWorkbookItem.Workbook.FileImage), WorkbookAttachmentFileName)
                      AttachmentFilePaths.Add(WorkbookAttachmentFileName)

                      oWorkbookItem.File.DateDispatched = Connection.GetDateTime
                      oWorkbookItem.File.DateDue = dtpDateDue.Value
                      Connection.Database.TableHandlers.BudgetFileWorkbookFile.Update(oWorkbookItem, VbmAuditMessageStyle.Dispatched, False, Nothing)
                      MessageCollector.AddMessage(oAgora.Translate("@EMAIL_ADDED%", WorkbookNode.Text))
                      MessageCollector.FindCounter("WorkbookSuccess").Value += 1
                      AttachmentCount += 1
                    End If
                  End If
                End If

                oWorkbookItem = Nothing
                System.GC.Collect()

              Catch ex As Exception
                ' A failure on one workbook is counted, and the loop goes on with the next
                ' workbook of this contact.
                MessageCollector.AddMessage(oAgora.Translate("@WB_PROCFAIL") & " (" & oAgora.Translate("@ERR_CRITCL_MSG") & ") - " & WorkbookNode.Text)
                MessageCollector.FindCounter("WorkbookFailure").Value += 1
              End Try
            End If
          Next

Cancelled:    'Just fall through here
          If AttachmentCount > 0 Then
            'send the email with popular attachment
            Dim IsSent As Boolean = False
            Try
              IsSent = DataProcessSendEmail(CStr(tvDispatchItem.Nodes(j).Tag), AttachmentFilePaths)
            Catch ex As Exception
              oNeedle.Debug.Diagnostic(ex.Message)
            End Try
            If IsSent Then
              MessageCollector.AddMessage(oAgora.Translate("@EMAIL_SENT") & " (" & CStr(tvDispatchItem.Nodes(j).Tag) & ")")
              MessageCollector.FindCounter("EmailSuccess").Value += 1
            Else
              MessageCollector.AddMessage(oAgora.Translate("@EMAIL_NO_SEND") & " (" & CStr(tvDispatchItem.Nodes(j).Tag) & ")")
              MessageCollector.FindCounter("EmailFailure").Value += 1
            End If
          End If
        End If
        If IsAdjustmentWorkbooksOptionCancelled Then GoTo CancelFinished
      Next

    Catch ex As Exception
      oNeedle.Debug.Diagnostic(ex.Message)
    End Try

CancelFinished:
    frmStatus.Close()
    StatusBarData = Nothing
  End Sub

  ''' <summary>
  ''' Counts top-level contact nodes that are checked or partly checked; the result is used as the
  ''' progress maximum.
  ''' </summary>
  Private Function CountSelectedEmailAddresses() As Integer
    'In email mode, just count the number of nodes checked
    Dim j As Integer
    For j = 0 To tvDispatchItem.Nodes.Count - 1 Step 1
      If tvDispatchItem.Nodes(j).CheckState <> CheckState.Unchecked Then
        CountSelectedEmailAddresses += 1
      End If
    Next
  End Function

  ''' <summary>
  ''' Sums checked workbook leaves over all contact nodes.
  ''' </summary>
  Private Function CountSelectedWorkbooks() As Integer
    'Count number of workbooks to be dispatched
    Dim j As Integer
    For j = 0 To tvDispatchItem.Nodes.Count - 1 Step 1
      CountSelectedWorkbooks += CountSelectedWorkbooks(tvDispatchItem.Nodes(j))
    Next
  End Function

  ''' <summary>
  ''' Recurses down to the leaves. A checked leaf counts 1 only if its tree item casts to a workbook
  ''' item, otherwise 0, and an unchecked leaf returns the default 0. Example: a contact with two
  ''' checked workbooks and one unchecked gives 2.
  ''' </summary>
  Private Function CountSelectedWorkbooks(ByVal n As Needle.NeedleTreeNode) As Integer
    Dim k As Integer
    If n.Nodes.Count = 0 Then
      If n.Checked Then
        Try
          Dim res As VbmBudgetFileItemHelperWorkbook = CType(CType(n, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
          Return 1
        Catch ex As Exception
          Return 0
        End Try
      End If
    Else
      For k = 0 To n.Nodes.Count - 1
        CountSelectedWorkbooks += CountSelectedWorkbooks(CType(n.Nodes.Item(k), Needle.NeedleTreeNode))
      Next
    End If
  End Function

  ''' <summary>
  ''' Sends one mail to AddressTo with the form's subject, message and listed files, using the
  ''' configured mail system. Returns True when sent. Send failures are rethrown with a fuller
  ''' message, and any other mail system throws.
  ''' </summary>
  Private Function DataProcessSendEmail(ByVal AddressTo As String, ByVal AttachmentFileNames As System.Collections.ArrayList) As Boolean
    Select Case oAgora.Direct.System.EmailSettingsGet.MailSystem
      Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_SMTP
        Dim MailMessage As New System.Net.Mail.MailMessage(txtFrom.Text, AddressTo)
        MailMessage.Subject = txtSubject.Text
        MailMessage.Body = txtMessage.Text
        Dim AttachmentPathFile As String = ""
        Dim i As Integer
        For i = 0 To AttachmentFileNames.Count - 1
          Try
            AttachmentPathFile = CStr(AttachmentFileNames.Item(i))
            ' An attachment that cannot be opened is skipped. Its path is recorded in
            ' _ErrorMessageCollector so it is reported and counted once per run, even when several
            ' contacts use it.
            MailMessage.Attachments.Add(New System.Net.Mail.Attachment(AttachmentPathFile))
          Catch ex As Exception
            If _ErrorMessageCollector.FindMessage("AlreadyReported-" & AttachmentPathFile) Is Nothing Then
              MessageCollector.AddMessage(oAgora.Translate("@ATTACH_ONOFIND", AttachmentPathFile) & " (" & oAgora.Translate("@FILENOTFOUND") & ")")
              MessageCollector.FindCounter("AttachmentFailure").Value += 1
              _ErrorMessageCollector.AddMessage("AlreadyReported-" & AttachmentPathFile)
            End If
          End Try
        Next

        'Send the smtp message
        Dim Client As System.Net.Mail.SmtpClient
        Client = New System.Net.Mail.SmtpClient
        Client.Host = oAgora.Direct.System.EmailSettingsGet.SMTP.ServerName
        ' Uses the SMTP server name from the email settings and the current user's default
        ' credentials.
        Client.UseDefaultCredentials = True

        Try
          Client.Send(MailMessage)
          Client = Nothing
          Return True

        Catch ex As Exception
          'Send failed, throw a descriptive message
          Dim ErrText As New StringBuilder
          ErrText.Append(New String("-"c, 40))
          ErrText.Append("SMTP Send email exception occurred <" & ex.Message & ">")
          ErrText.Append(ControlChars.CrLf)
          While Not ex.InnerException Is Nothing
            ErrText.Append("<" & ex.InnerException.ToString & ">")
            ErrText.Append(ControlChars.CrLf)
            ex = ex.InnerException
          End While
          ErrText.Append(New String("-"c, 40))
          ' The rethrown message holds the send error and every inner exception. The dispatch
          ' loops catch it per contact, count that mail as not sent and go on with the next.
          Throw New Exception(ErrText.ToString)
        Finally
          ' Disposing the message also releases the attachment files it opened, which lets the
          ' archive route delete its working zip afterwards.
          MailMessage.Dispose()
        End Try

      Case csDtoSystemEmail.LS_EMAIL_SYSTEM.IS_MAPI
        Try
          ' MAPI takes the recipient, subject, message and file list; the From box is not used
          ' here.
          Dim MapiMail As New MapiHandler(AddressTo, txtSubject.Text, txtMessage.Text, AttachmentFileNames)
          MapiMail.Send()
          Return True

        Catch ex As Exception
          Throw New Exception("An error occurred while dispatching." & ControlChars.CrLf & ex.Message & ControlChars.CrLf & "You must have Microsoft Collaborative Objects Version 1.21 or greater installed.")

        End Try

      Case Else
        Throw New Exception("Unsupported email client")
    End Select
  End Function

#End Region

#Region " Event Handlers "
  Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Saves subject, message, attachments and window metrics before any check, so they persist even
  ''' if dispatch is refused. A dispatch error already set blocks the run. Then all fields are
  ''' validated, and without zipping the user must confirm sending files separately.
  ''' </summary>
  Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
    PersistDefaultValues()
    oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

    If ErrorProvider.GetError(Me.lblDispatchItems) <> "" Then
      SafeMessage(ErrorProvider.GetError(Me.lblDispatchItems), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
      Exit Sub
    End If

    ValidateForm()

    If Not oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider, ProjectDisplayName) Then Exit Sub

    If Not chkIsZipAttachments.Checked Then
      If SafeMessage(oAgora.Translate("@ZIP_ATTPROCEED"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
    End If

    Dim IsDataProcessed As Boolean = DataProcess()

    'check for update after processing because we want the user to see what is going on
    If Not Connection.EnsureDisplayIsUpToDate Then Abort() : Exit Sub

    ' The form stays open only when DataProcess found nothing selected; otherwise it closes after
    ' the report.
    If IsDataProcessed = False Then Exit Sub
    Me.Close()
  End Sub

  ''' <summary>
  ''' Re-runs dispatch validation on every check change, so the error icon follows the selection.
  ''' </summary>
  Private Sub tvDispatchItem_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvDispatchItem.AfterCheck
    ValidateDispatch()
  End Sub

#End Region

#Region " Validation "
  ''' <summary>
  ''' Error icons never blink. Negative padding places them inside the right edge of the text and
  ''' date controls, and the two list labels get bottom-right icons.
  ''' </summary>
  Private Sub InitialiseErrorProvider()
    With ErrorProvider
      .BlinkStyle = ErrorBlinkStyle.NeverBlink

      .SetIconAlignment(txtFrom, ErrorIconAlignment.MiddleRight)
      .SetIconPadding(txtFrom, -18)
      .SetIconAlignment(dtpDateDue, ErrorIconAlignment.MiddleRight)
      .SetIconPadding(dtpDateDue, -50)
      .SetIconAlignment(txtSubject, ErrorIconAlignment.MiddleRight)
      .SetIconPadding(txtSubject, -18)

      .SetIconAlignment(lblAttachments, ErrorIconAlignment.BottomRight)
      .SetIconPadding(lblAttachments, -15)

      .SetIconAlignment(lblDispatchItems, ErrorIconAlignment.BottomRight)
      .SetIconPadding(lblDispatchItems, -15)
    End With
  End Sub

  Private Sub dtpDateDue_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles dtpDateDue.Validating
    ValidateDueDate()
  End Sub

  Private Sub txtFrom_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtFrom.Validating
    ValidateFrom()
  End Sub

  ''' <summary>
  ''' A right-click removes the context menu of the node under the pointer. A click on empty space
  ''' yields no node, and the resulting error is ignored.
  ''' </summary>
  Private Sub tvDispatchItem_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvDispatchItem.MouseDown
    Try
      If e.Button = MouseButtons.Right Then
        Dim CurrentNode As Needle.NeedleTreeNode = CType(CType(sender, Needle.NeedleTreeView).HitTest(e.X, e.Y).Node, Needle.NeedleTreeNode)
        CurrentNode.ContextMenuStrip = Nothing
      End If
    Catch
    End Try
  End Sub

  Private Sub tvDispatchItem_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles tvDispatchItem.Validating
    ValidateDispatch()
  End Sub

  Private Sub lvAttachments_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles lvAttachments.Validating
    ValidateAttachments()
  End Sub

  ''' <summary>
  ''' Runs all four checks so every error icon is current before ValidateFormForContinue reads them.
  ''' </summary>
  Private Sub ValidateForm()
    ValidateFrom()
    ValidateDueDate()
    ValidateDispatch()
    ValidateAttachments()
  End Sub

  ''' <summary>
  ''' An unset value counts as missing, and any value earlier than now is rejected. Example: a due
  ''' time of midnight today, checked at 10:00, gives about 0.42 days and fails; only the present
  ''' moment or later passes.
  ''' </summary>
  Private Sub ValidateDueDate()
    'validate the due date...
    If dtpDateDue.Value = DateTimeDefault Then
      ErrorProvider.SetError(dtpDateDue, oAgora.Translate("@MANDATORY_FLD", lblDateDue.Text))
    Else
      If Now.Subtract(dtpDateDue.Value).TotalDays > 0 Then
        ErrorProvider.SetError(dtpDateDue, oAgora.Translate("@DATE_TODAYAFT"))
      Else
        ErrorProvider.SetError(dtpDateDue, "")
      End If
    End If
  End Sub

  Private Sub ValidateFrom()
    'validate the from email address
    If Not oNeedle.FormValidation.ValidateMandatory(txtFrom, lblFrom.Text, ErrorProvider) Then Return
    ErrorProvider.SetError(txtFrom, "")
  End Sub

  ''' <summary>
  ''' Requires at least one checked workbook, and no two checked workbooks with the same node text
  ''' under one contact. Names may repeat across contacts, because the name list is cleared for each
  ''' contact.
  ''' </summary>
  Private Sub ValidateDispatch()
    'Need to check that
    'a) at least one node is ticked
    'b) workbooks are not duplicated
    If Not IsAtLeastOneWorkbookSelected() Then
      ErrorProvider.SetError(lblDispatchItems, oAgora.Translate("@ONE_MUST_GEN", "@WORKBOOK"))
      Exit Sub
    End If

    'Check for duplicates
    Dim WorkbookNameList As ArrayList = New ArrayList
    Dim WorkbookName As String
    Dim i As Integer
    For i = 0 To tvDispatchItem.Nodes.Count - 1
      If tvDispatchItem.Nodes(i).CheckState <> CheckState.Unchecked Then
        Dim ListOfWorkbookNodes As System.Collections.ArrayList
        ListOfWorkbookNodes = FindSelectedWorkbooksUnderNode(tvDispatchItem.Nodes(i))
        WorkbookNameList.Clear()
        Dim j As Integer
        For j = 0 To ListOfWorkbookNodes.Count - 1
          WorkbookName = CType(ListOfWorkbookNodes.Item(j), Needle.NeedleTreeNode).Text
          If WorkbookNameList.Contains(WorkbookName) Then
            ErrorProvider.SetError(lblDispatchItems, oAgora.Translate("@DISPATCH_SAME", WorkbookName))
            Exit Sub
          Else
            WorkbookNameList.Add(WorkbookName)
          End If
        Next
      End If
    Next
    ErrorProvider.SetError(lblDispatchItems, "")
  End Sub

  ''' <summary>
  ''' Compares displayed file names pair by pair, ignoring case, so two files of the same name from
  ''' different folders are flagged. Example: a\Report.xls and b\REPORT.XLS conflict.
  ''' </summary>
  Private Sub ValidateAttachments()
    Dim i As Integer, j As Integer
    For i = 0 To lvAttachments.Items.Count - 1
      For j = i + 1 To lvAttachments.Items.Count - 1
        If lvAttachments.Items(i).Text.ToUpper = lvAttachments.Items(j).Text.ToUpper Then
          ErrorProvider.SetError(lblAttachments, oAgora.Translate("@FILE_DUPDETECT"))
          Exit Sub
        End If
      Next
    Next
    ErrorProvider.SetError(lblAttachments, "")
  End Sub

  ''' <summary>
  ''' Stops at the first contact holding a checked workbook leaf; when there is none, the function's
  ''' default False is returned.
  ''' </summary>
  Private Function IsAtLeastOneWorkbookSelected() As Boolean
    Dim i As Integer
    For i = 0 To tvDispatchItem.Nodes.Count - 1
      If IsAtLeastOneWorkbookSelected(tvDispatchItem.Nodes(i)) Then
        Return True
      End If
    Next
  End Function

  ''' <summary>
  ''' A checked leaf counts only when its tree item casts to a workbook item; branches return True
  ''' as soon as any child does.
  ''' </summary>
  Private Function IsAtLeastOneWorkbookSelected(ByVal n As Needle.NeedleTreeNode) As Boolean
    Dim k As Integer
    If n.Nodes.Count = 0 Then
      If n.Checked Then
        Try
          Dim res As VbmBudgetFileItemHelperWorkbook = CType(CType(n, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemFileWorkbook).Item
          Return True
        Catch ex As Exception
          Return False
        End Try
      End If
    Else
      For k = 0 To n.Nodes.Count - 1
        If IsAtLeastOneWorkbookSelected(CType(n.Nodes.Item(k), Needle.NeedleTreeNode)) Then Return True
      Next
    End If
  End Function

#End Region

#Region " IComparer "
  ''' <summary>
  ''' Orders by contact Guid only, using VB string comparison. Workbooks of the same contact compare
  ''' equal, which is all the grouping in SynchroniseNodes needs.
  ''' </summary>
  Public Overloads Function Compare(ByVal x As VbmBudgetFileItemHelperWorkbook, ByVal y As VbmBudgetFileItemHelperWorkbook) As Integer Implements System.Collections.Generic.IComparer(Of VbmBudgetFileItemHelperWorkbook).Compare
    If x.File.ContactGuid = y.File.ContactGuid Then Return 0
    If x.File.ContactGuid < y.File.ContactGuid Then Return -1
    If x.File.ContactGuid > y.File.ContactGuid Then Return 1
  End Function


#End Region

#Region " Attachment Handling "
  ''' <summary>
  ''' Adds each chosen file unless its full path is already listed, shows the file name and keeps
  ''' the full path in Tag. The filter text comes from a translation whose commas become the
  ''' dialog's pipe separators.
  ''' </summary>
  Private Sub cmdAssistAttachments_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistAttachments.Click
    Dim DlgAssistAttachmentsOpen As New OpenFileDialog
    DlgAssistAttachmentsOpen.Filter = Replace(oAgora.Translate("@FILE_F_CONS2"), ",", "|")
    DlgAssistAttachmentsOpen.Multiselect = True
    DlgAssistAttachmentsOpen.RestoreDirectory = True
    DlgAssistAttachmentsOpen.CheckFileExists = True
    DlgAssistAttachmentsOpen.AddExtension = True

    Dim lvLine As ListViewItem
    If DlgAssistAttachmentsOpen.ShowDialog = DialogResult.OK Then
      Dim i As Integer
      For i = 0 To DlgAssistAttachmentsOpen.FileNames.Length - 1
        If Not IsAttachmentExists(DlgAssistAttachmentsOpen.FileNames(i)) Then
          lvLine = lvAttachments.Items.Add(IO.Path.GetFileName(DlgAssistAttachmentsOpen.FileNames(i)))
          lvLine.Tag = DlgAssistAttachmentsOpen.FileNames(i)
        End If
      Next
    End If
    ValidateAttachments()
  End Sub

  ''' <summary>
  ''' Matches the full path exactly, case included; ValidateAttachments catches the looser same-name
  ''' case.
  ''' </summary>
  Private Function IsAttachmentExists(ByVal FilePath As String) As Boolean
    'check whether the document already exists
    Dim i As Integer
    For i = 0 To lvAttachments.Items.Count - 1
      If CStr(lvAttachments.Items(i).Tag) = FilePath Then Return True
    Next
  End Function

  ''' <summary>
  ''' Removes every selected item and then revalidates for duplicates.
  ''' </summary>
  Private Sub AttachmentDelete()
    'delete the selected documents if there are more than one selected
    If lvAttachments.SelectedItems.Count = 0 Then Exit Sub

    'get all the selected items
    Dim oDeleteDocuments As ListViewItem
    For Each oDeleteDocuments In lvAttachments.SelectedItems
      oDeleteDocuments.Remove()
    Next
    ValidateAttachments()
  End Sub

  Private Sub cmdAttachmentDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAttachmentDelete.Click
    AttachmentDelete()
  End Sub

  Private Sub lvAttachments_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvAttachments.KeyUp
    'Remove the selected items
    If e.KeyCode = Keys.Delete Then AttachmentDelete()
  End Sub

  Private Sub lvAttachments_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvAttachments.Resize
    'Need to manually set the width of the column to
    'avoid the horizontal scroll bar that would normally appear
    lvAttachments.Columns(0).Width = lvAttachments.Width - 25
  End Sub
#End Region

#Region " Persistent Value Handling "
  ''' <summary>
  ''' Reads the string written by PersistDefaultValues: subject, a line feed, the message with line
  ''' breaks stored as {CrLf}, then one path per further line. Example: "Hi", LF, "A{CrLf}B", LF,
  ''' "x.txt" restores subject Hi, a two-line message and one attachment. On any error, whatever was
  ''' filled so far stays.
  ''' </summary>
  Private Sub RestoreDefaultValues()
    'Subject
    'Text
    'file, file, file
    Dim ValueString As String
    ValueString = oAgora.Client.GetValue("SYTAREL", "wmDispatchRemindersDefaults" & Connection.AlchemyConnectionIndex.ToString)
    If ValueString <> "" Then
      Try
        'if the length is wrong or any error, the message will fail....
        Dim Values() As String = ValueString.Split(ControlChars.Lf)
        txtSubject.Text = Values(0)
        txtMessage.Text = Replace(Values(1), "{CrLf}", ControlChars.CrLf)
        Dim i As Integer
        For i = 2 To Values.Length - 1
          Dim oAttachmentNode As ListViewItem
          oAttachmentNode = lvAttachments.Items.Add(IO.Path.GetFileName(Values(i)))
          oAttachmentNode.Tag = Values(i)
        Next
      Catch
      End Try
    End If
  End Sub

  ''' <summary>
  ''' Writes the format that RestoreDefaultValues reads. A line feed typed in the subject, or a bare
  ''' line feed in the message, would split fields on reload. Storage errors are only logged.
  ''' </summary>
  Private Sub PersistDefaultValues()
    Dim ValueString As New System.Text.StringBuilder
    ValueString.Append(txtSubject.Text)
    ValueString.Append(ControlChars.Lf)
    ValueString.Append(Replace(txtMessage.Text, ControlChars.CrLf, "{CrLf}"))
    Dim i As Integer
    For i = 0 To lvAttachments.Items.Count - 1
      ValueString.Append(ControlChars.Lf)
      ValueString.Append(CStr(lvAttachments.Items(i).Tag))
    Next
    Try
      oAgora.Client.SetValue("SYTAREL", "wmDispatchRemindersDefaults" & Connection.AlchemyConnectionIndex.ToString, ValueString.ToString)
    Catch ex As Exception
      oNeedle.Debug.Diagnostic(ex.Message)
    End Try

  End Sub
#End Region

#Region " Disposal "
  ''' <summary>
  ''' Passed to the report as its help handler; opens the reminders help topic.
  ''' </summary>
  Private Sub HelpClick(ByVal sender As Object, ByVal e As System.EventArgs)
    oAgora.HelpDisplay("SYTAREL:Reminders")
  End Sub

  ''' <summary>
  ''' Saves the window metrics when the form closes.
  ''' </summary>
  Private Sub DispatchViaEmail_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
    oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
  End Sub
#End Region

#Region " Passed Guid Mode"
  Private _PassedGuids As List(Of String)
  Private _Style As FormStyle
  ''' <summary>
  ''' Setting Nothing selects normal mode with an empty list; any list selects passed mode. If the
  ''' tree is already built, only the first contact node is rescanned and validation rerun. If the
  ''' list is set before loading, SynchroniseNodes applies it to every contact.
  ''' </summary>
  Public Property Guids() As List(Of String)
    Get
      Return _PassedGuids
    End Get
    Set(ByVal Value As List(Of String))
      If Value Is Nothing Then
        'normal operational mode
        _PassedGuids = New List(Of String)
        _Style = FormStyle.Normal
      Else
        'passed guid mode
        _PassedGuids = Value
        _Style = FormStyle.PassedGuidMode
        If tvDispatchItem.Nodes.Count > 0 Then
          SynchronisePassedGuids(tvDispatchItem.Nodes(0))
          ValidateDispatch()
        End If
      End If
    End Set
  End Property

  ''' <summary>
  ''' Visits the children first, then checks this node when its tree item's Guid is in _PassedGuids.
  ''' Nodes whose tree item cannot be cast are skipped by the empty Catch. It only ever checks nodes
  ''' and never unchecks them.
  ''' </summary>
  Private Sub SynchronisePassedGuids(ByVal n As Needle.NeedleTreeNode)
    If n Is Nothing Then
      Return
    End If
    Dim i As Integer
    For i = 0 To n.Nodes.Count - 1
      SynchronisePassedGuids(CType(n.Nodes(i), Needle.NeedleTreeNode))
    Next
    Try
      Dim tiWorkbook As TreeItemBase
      tiWorkbook = CType(CType(n, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet, TreeItemBase)
      If _Style = FormStyle.PassedGuidMode Then
        If _PassedGuids.IndexOf(tiWorkbook.Guid) <> -1 Then
          n.CheckState = CheckState.Checked
        End If
      End If
    Catch
    End Try
  End Sub

#End Region

End Class
