' A Windows Forms dialog for browsing, creating, editing, saving and deleting workbook records of
' one connection. It can also attach an Excel file to a record, storing a compressed copy in the
' record. SynchroniseItems loads the records into _Item, and RecordCurrentChange puts the chosen
' one, or a blank one, into EditItem. SynchroniseFormFromEditItem then fills the controls and
' caches the display text and guid of each related record in the Last* fields. The *Change methods
' turn typed text back into those guids, and SynchroniseEditItemFromForm copies the controls into
' EditItem. SaveCurrentRecord compares EditItem with the stored record through IsEdited, then
' prompts, validates or saves, and SaveCurrentRecordHelperSave writes inside a transaction. The
' _IsIgnoreEvents flag stops record-selector and command handlers from re-entering while a save,
' delete or refresh is running.
Imports System.ComponentModel
Imports Agora.SYTAREL.SytarelMain
Imports Agora.Needle
Imports Agora.Fenteno.Interface
Imports vb = Microsoft.VisualBasic
Imports VbCollection = System.Collections.Generic.List(Of Agora.SYTAREL.VbmBudgetFileItemHelperWorkbook)
Imports Agora.Needle.Utility
Imports Agora.Console
Imports Agora.SYTAREL.VbmBudgetWorksheet
Imports Agora.Console.ConsoleTreeItem
Imports Agora.SYTAREL.VbmBudgetFileItem
Imports Agora.SYTAREL.VbmUser
Imports Agora.SYTAREL.VbmBudgetFileItemHelperDumpTruck
Imports Agora.SYTAREL.VbmBudgetFileItemHelperWorkbook
Imports Agora.Needle.AgoraFacade
Imports Agora.SYTAREL.SytarelBudgetItemValue
Imports Agora.Engine
Imports Agora.SYTAREL.VbmStatusCodeItem
Imports System.IO
Imports Agora.SYTAREL.VbmWorksheetAction
Imports Agora.Needle.Lookup
Imports Agora.Needle.RecordSelector
Imports Agora.SYTAREL.SytarelExtensionModuleProfileDetail
Imports Agora.SYTAREL.VbmSystemMessageStyle
Imports Agora.SYTAREL.VbmSystemMessageItem
Imports Xceed.Zip
Imports Xceed.FileSystem
Imports Xceed.Compression

Partial Public Class WorkbookManager

    ''' <summary>
    ''' Baseline copy captured by IsEdited: the stored record, or a blank one for a new record.
    ''' SaveCurrentRecordHelperSave compares its old profile and budget group with EditItem to
    ''' decide on ledger deletion, re-sequencing and moving values, so IsEdited must run before any
    ''' save.
    ''' </summary>
    Private CheckItemForReorderBeforeSave As VbmBudgetFileItemHelperWorkbook
    ''' <summary>
    ''' Path picked through cmdAssistName_Click. A successful save of a new record deletes the file
    ''' at this path (unless suppressed in development mode) and then empties the field.
    ''' </summary>
    Private _NewWorkbookFilename As String
    ''' <summary>
    ''' Set by txtName_Leave and cleared by txtName_TextChanged, so txtName_Validating runs the
    ''' Leave logic only when the text changed after the last Leave.
    ''' </summary>
    Private _IsLeaveEventHandled As Boolean

#Region " Instancing "

    ''' <summary>
    ''' Each call builds a fresh form and overwrites the shared _Instance, and Form_Closed sets it
    ''' back to Nothing.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Int32) As WorkbookManager
        ' Note: you would NEVER want this form to open more than once
        ' a virtually globa form really
        _Instance = New WorkbookManager(ConnectionIndex)
        Return _Instance
    End Function

    ''' <summary>
    ''' With _IsAborting set, Finish returns True at once, so Close skips the window-metrics save
    ''' and the save prompt. BeforeCurrentRecordChange also cancels record moves while it is set.
    ''' </summary>
    Public Sub Abort()

        _IsAborting = True
        Close()

    End Sub

    ''' <summary>
    ''' Finish may ask whether to save, and a Cancel answer or failed validation keeps the form
    ''' open.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As CancelEventArgs)

        e.Cancel = Not Finish()

    End Sub

    ''' <summary>
    ''' Tells the connection's form controller the dialog is gone, then clears the shared instance
    ''' so the next GetForm call starts over.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)

        Connection.FormControllers.WorkbookManager.FormClosed()
        _Instance = Nothing
        Dispose()

    End Sub

    ''' <summary>
    ''' Looked up on every access through _ConnectionIndex, so each call reads whatever
    ''' ConnectionData holds for that index at the time.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return ConnectionData(_ConnectionIndex)
        End Get
    End Property

#End Region

#Region " Form Loading Event "

    ''' <summary>
    ''' InitialiseForm picks the starting record and Synchronise displays it. Only then does
    ''' DefaultValueSet apply the IsNew, Guids and BudgetGroupGuid values set before loading, which
    ''' their setters deferred while EditItem was still Nothing.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Initialise data & populate form 
        InitialiseForm()
        Synchronise()
        DefaultValueSet()

    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Save metrics as necessary
        If Me.WindowState = FormWindowState.Minimized Then
            Return
        End If

    End Sub

#End Region

#Region     "Form Initialisation"
    ' Initialise popup action menu
    Private Sub InitialiseForm()

        ' Translate Form
        oAgora.FormTranslate(Me)

        lblDispatchFilePath.Text = oAgora.Translate("@DISPATCH%", "@FILEPATH")
        Me.cmdAction.Text = oAgora.Translate("@ACTION_APPLY &A")

        ' Must precede RecordCurrentChange below, which assigns udfValues.Object.
        udfValues.Initialise(_ConnectionIndex)

        ' Loads _Item and sets the selector's record count, which is set again on the next line.
        SynchroniseItems()

        rcsRecordIndex.RecordCount = _Item.Count
        If _Item.Count = 0 Then
            RecordCurrentChange(0)
        Else
            ' Opens on the workbook selected in the console tree when there is one, otherwise on
            ' record 1, and with no records on a new blank record.
            Dim CandidateItem As ConsoleTreeItem
            Dim TargetIndex As Int32
            Try
                CandidateItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
                If TypeOf CandidateItem Is TreeItemFileWorkbook Then
                    ' FindIndexByFileGuid gives a 0-based position and the selector is 1-based: a
                    ' result of 2 opens record 3. A result of -1 gives 0, which
                    ' RecordCurrentChange treats as a new record. When the node is not a workbook,
                    ' TargetIndex stays 0 and record 1 opens.
                    TargetIndex = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindIndexByFileGuid(_Item, CType(CandidateItem, TreeItemFileWorkbook).Item.File.FileGuid)
                End If
                RecordCurrentChange(TargetIndex + 1)
            Catch
                ' Any failure reading the tree selection, such as no selected node, falls back to
                ' the first record.
                RecordCurrentChange(1)
            End Try
        End If

        Dim pUser As VbmUser = Connection.Filter.CurrentUser
        With rcsRecordIndex
            ' Each permission is a bit flag: a non-zero result of And with the flag grants the
            ' command. For example, Permissions holding WorkbookAdd but not WorkbookEdit enables
            ' New and disables Save.
            .IsAllowCommandNew = Not ((pUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookAdd) = 0)
            .IsAllowCommandSave = Not ((pUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) = 0)
            ' Delete also needs at least one stored record to act on.
            .IsAllowCommandDelete = Not ((pUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDelete) = 0) And (_Item.Count <> 0)
            .Refresh()
        End With

        ' Restores the saved size and position into _WindowMetrics, which Finish writes back on
        ' close.
        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

        InitialisePopupAction()

        ' EditCurrent reads this flag to tell whether a record is already on screen and must be
        ' offered for saving first.
        _IsInitialised = True

    End Sub


    ''' <summary>
    ''' A 1-based position in _Item. 0 means a new record that is not yet in the list.
    ''' </summary>
    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
    End Sub

    ''' <summary>
    ''' Index into ConnectionData, fixed for the form's lifetime and also passed to the worksheet
    ''' lookup handler.
    ''' </summary>
    Private _ConnectionIndex As Int32
    ''' <summary>
    ''' Assigned in RecordCurrentChange and in the save and delete handlers; Synchronise copies it
    ''' to rcsRecordIndex.RecordCurrent, and _RecordCurrent - 1 indexes _Item.
    ''' </summary>
    Private _RecordCurrent As Int32
    Private _SuperFieldIndex As Int32
    ''' <summary>
    ''' The record being edited: a new object for a new record, or the Clone of an _Item entry.
    ''' IsEdited compares it with the stored entry to detect changes.
    ''' </summary>
    Private EditItem As VbmBudgetFileItemHelperWorkbook

    ' Keep Last information with item guids 
    Private LastProfileText As String
    ''' <summary>
    ''' Each Text/Guid pair caches a lookup field's last resolved display text and record guid. The
    ''' *Change methods act only when the box text differs from the cached text, and
    ''' SynchroniseEditItemFromForm writes the guids, not the texts, into EditItem.
    ''' </summary>
    Private LastProfileGuid As String
    Private LastBudgetGroupText As String
    Private LastBudgetGroupGuid As String
    Private LastStatusText As String
    Private LastStatusGuid As String
    Private LastContactText As String
    Private LastContactGuid As String
    Private IsIgnoreEvents As Boolean
    Private _WindowMetrics As WindowMetricDetail
    Private _LookupWindowMetrics As WindowMetricDetail
    Private _ParentBarContextMenu As ContextMenuStrip
    Private _ParentBarContextMenuImages As ImageList
    Private BarItemClose As ToolStripMenuItem
    Private WithEvents BarItemHelp As ToolStripMenuItem
    Private _IsInitialised As Boolean
    ''' <summary>
    ''' Re-entrance guard read by the record-selector handlers, SaveCurrentRecord, cmdClose_Click,
    ''' cmdAction_Click and RefreshData; set around saves, deletes and forced New clicks.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean
    ''' <summary>
    ''' True only while the form is redisplayed after saving a new record.
    ''' SynchroniseFormFromEditItem then applies real permissions instead of the always-editable
    ''' state of new mode.
    ''' </summary>
    Private _IsSaveInProgressNewRecord As Boolean

#End Region

#Region "Form Populate"

    ''' <summary>
    ''' Refreshes the title, icon and selector position, then redisplays EditItem with editing
    ''' allowed, subject to the permission checks inside SynchroniseFormFromEditItem.
    ''' </summary>
    Private Sub Synchronise()
        Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Manage Workbooks", IconManager.IconStyle.Form)

        ' Title is the translated heading followed by the connection text in square brackets.
        Text = oAgora.Translate("@WB_MANAGE") & " [" & Connection.Text & "]"
        rcsRecordIndex.RecordCurrent = _RecordCurrent
        ' Record 0 is the blank new record, so the selector switches to new-record display.
        If _RecordCurrent = 0 Then
            rcsRecordIndex.DisplayMode = DisplayModes.IsNew
        End If

        SynchroniseFormFromEditItem(True)

    End Sub

    ''' <summary>
    ''' The Enabled argument can only narrow editing. A True value is re-checked against the user's
    ''' WorkbookEdit permission on this workbook, except for an unsaved new record, which stays
    ''' editable.
    ''' </summary>
    Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)

        ' Fill Form from EditItem Values
        Dim pPermission As Int32
        IsIgnoreEvents = True
        Dim pBudgetUser As VbmBudgetUser
        Dim pEnabled As Boolean
        Dim pUser As VbmUser = Connection.Filter.CurrentUser

        ' Permissions come from the budget-user row matching the current user and this workbook's
        ' file guid. With no row, pPermission stays 0 and every permission check below fails.
        pBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(pUser.UserId, EditItem.File.Guid)
        If Not pBudgetUser Is Nothing Then
            pPermission = pBudgetUser.Permissions
        End If

        ' User Profile Grants Access
        If oAgora.User.ProfileGrantsAccessTo(pUser.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
            ' A super-user profile grants every permission bit whatever the budget-user row holds.
            pPermission = SecuritySettings.VbmSecuritySettingsStyle.All
        End If

        'updated to stop edits once we have a new state of closed
        If Enabled Then
            ' A new record that is not mid-save stays editable; otherwise True survives only if
            ' the WorkbookEdit bit is set. A False argument is never turned into True.
            If rcsRecordIndex.DisplayMode = DisplayModes.IsNew And Not _IsSaveInProgressNewRecord Then
                Enabled = True
            Else
                Enabled = Not ((pPermission And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) = 0)
            End If
        End If

        Try

            ' Set Recordset behaviour via record selector
            ' Enable/Disable keys
            ' Workbook Manager does not have research
            With rcsRecordIndex

                ' With passed guids the dialog shows one workbook only, so navigation, New, Delete
                ' and the record-number display are all turned off.
                If _Style = FormStyle.PassedGuidMode Then

                    .IsAllowCommandFirst = False
                    .IsAllowCommandPrevious = False
                    .IsAllowCommandNext = False
                    .IsAllowCommandLast = False
                    .IsAllowCommandGoto = False
                    .IsAllowCommandDelete = False
                    .IsAllowCommandNew = False
                    .IsShowTextBoxRecord = False
                    .IsShowLabelRecord = False
                    .IsShowLabelRecordCount = False

                Else

                    ' In demo mode New is refused once three or more workbook records exist; with
                    ' 2 records New is still allowed.
                    If IsDemoMode = True And _Item.Count >= 3 Then
                        .IsAllowCommandNew = False
                    Else
                        .IsAllowCommandNew = True
                    End If

                    ' Delete needs the WorkbookDelete bit of this workbook's permission and a
                    ' non-empty list.
                    .IsAllowCommandDelete = (((pPermission And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDelete) <> 0) And _Item.Count <> 0)
                End If

                .IsAllowCommandSave = Enabled

            End With

            ' Name
            txtName.Text = EditItem.File.Name
            txtName.Enabled = Enabled
            ' Choosing a file through the assist button is allowed only while creating a record; a
            ' saved record keeps its attached file.
            If rcsRecordIndex.DisplayMode = DisplayModes.IsNew Then
                cmdAssistName.Enabled = Enabled
            Else
                cmdAssistName.Enabled = False
            End If

            Dim pBudgetGroupItem As VbmBudgetGroupItem

            ' Budget Group
            pBudgetGroupItem = Nothing
            ' A failed lookup is treated like a missing record, leaving the box and its cached
            ' text and guid empty.
            Try
                pBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(EditItem.File.BudgetGroupGuid)
            Catch ex As Exception
            End Try

            ' Caching the shown name with the guid lets BudgetGroupChange and ValidateBudgetGroup
            ' tell an untouched box from a retyped one.
            If pBudgetGroupItem Is Nothing Then
                txtBudgetGroup.Text = ""
                LastBudgetGroupText = ""
                LastBudgetGroupGuid = ""
            Else
                txtBudgetGroup.Text = pBudgetGroupItem.Name
                LastBudgetGroupText = pBudgetGroupItem.Name
                LastBudgetGroupGuid = pBudgetGroupItem.Guid
            End If
            ' In passed-guid mode the budget group is fixed, so its box and assist button stay
            ' disabled even when the rest is editable.
            pEnabled = Enabled
            If _Style = FormStyle.PassedGuidMode Then
                pEnabled = False
            End If
            txtBudgetGroup.Enabled = pEnabled
            cmdAssistBudgetGroup.Enabled = pEnabled

            ' Profile
            Dim pProfileItem As VbmProfileItem

            pProfileItem = Nothing
            Try
                pProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(EditItem.File.ProfileGuid)
            Catch ex As Exception
            End Try

            If pProfileItem Is Nothing Then
                txtProfile.Text = ""
                LastProfileText = ""
                LastProfileGuid = ""
            Else
                txtProfile.Text = pProfileItem.Name
                LastProfileText = pProfileItem.Name
                LastProfileGuid = pProfileItem.Guid
            End If
            txtProfile.Enabled = Enabled
            cmdAssistProfile.Enabled = Enabled

            ' Status
            Dim pFileStatusItem As VbmStatusCodeItem

            ' File Status
            pFileStatusItem = Nothing
            Try
                pFileStatusItem = Connection.Database.TableHandlers.FileStatus.FindByGuid(EditItem.File.FileStatusGuid)
            Catch ex As Exception
            End Try

            If pFileStatusItem Is Nothing Then
                txtFileStatus.Text = ""
                LastStatusText = ""
                LastStatusGuid = ""
            Else
                ' Status names go through translation both for display and for the cached text, so
                ' StatusChange compares against the translated form.
                txtFileStatus.Text = oAgora.Translate(pFileStatusItem.Name)
                LastStatusText = oAgora.Translate(pFileStatusItem.Name)
                LastStatusGuid = pFileStatusItem.Guid
            End If

            ' updated to stop edits once we have a new state that is editable
            If rcsRecordIndex.DisplayMode = DisplayModes.IsNew And Not _IsSaveInProgressNewRecord Then
                pEnabled = True
            Else
                If Enabled Then
                    pEnabled = Not ((pPermission And SecuritySettings.VbmSecuritySettingsStyle.WorkbookStatusChange) = 0)
                End If
            End If

            txtFileStatus.Enabled = pEnabled
            cmdAssistFileStatus.Enabled = pEnabled

            ' Notes Worksheet
            _NotesSheet = Connection.Database.TableHandlers.BudgetWorksheet.FindByCodeName(WorksheetsAll, EditItem.Workbook.NotesWorksheet)
            If _NotesSheet Is Nothing Then
                txtNotesWorksheet.Text = ""
            Else
                _NotesSheet = _NotesSheet.Clone
                txtNotesWorksheet.Text = _NotesSheet.SheetName
            End If

            lblNotesWorksheet.Enabled = Enabled
            txtNotesWorksheet.Enabled = Enabled
            cmdAssistNotesWorksheet.Enabled = Enabled

            ' Contact
            Dim pContactItem As VbmContact
            pContactItem = Nothing

            Try
                pContactItem = Connection.Database.TableHandlers.Contact.FindByGuid(EditItem.File.ContactGuid)
            Catch ex As Exception
            End Try

            If pContactItem Is Nothing Then
                txtContact.Text = ""
                LastContactText = ""
                LastContactGuid = ""
            Else
                txtContact.Text = pContactItem.DisplayName
                LastContactText = pContactItem.DisplayName
                LastContactGuid = pContactItem.Guid
            End If
            txtContact.Enabled = Enabled
            cmdAssistContact.Enabled = Enabled

            txtComments.Text = EditItem.File.Comments
            txtComments.Enabled = Enabled
            txtProcessingStatus.Text = EditItem.File.ProcessingStatusName

            ' Rebuilds the transfer-worksheet list with colours matching the enabled state.
            SynchroniseFormFromEditItemTransfer(Enabled)
            lvTransferWorksheets.Enabled = Enabled
            cmdAssistTransferWorksheets.Enabled = Enabled

            ' Paths
            lblDispatchFilePath.Enabled = Enabled
            txtDispatchFilePath.Enabled = Enabled
            txtDispatchFilePath.Text = EditItem.File.DispatchPath
            cmdAssistDispatchFilePath.Enabled = Enabled

            ' Dates
            lblDateDispatched.Enabled = False
            dtpDateDispatched.Enabled = False
            dtpDateDispatched.Value = EditItem.File.DateDispatched

            lblDateDue.Enabled = True
            dtpDateDue.Enabled = True
            dtpDateDue.Value = EditItem.File.DateDue

            lblDateReceived.Enabled = False
            dtpDateReceived.Enabled = False
            dtpDateReceived.Value = EditItem.File.DateReceived

            lblLastValidated.Enabled = False
            dtpLastValidated.Enabled = False
            dtpLastValidated.Value = EditItem.File.DateValidated

            lblLastTransfer.Enabled = False
            dtpLastTransfer.Enabled = False
            dtpLastTransfer.Value = EditItem.File.DateTransferred

            ' Add options tab if its an adjustment group
            Dim pEditable As Boolean = False
            ' The options tab appears only for an editable workbook whose budget group is an
            ' adjustment group.
            If Not pBudgetGroupItem Is Nothing AndAlso pBudgetGroupItem.IsAdjustmentGroup Then
                pEditable = Enabled
            End If

            If pEditable Then
                ' The Contains checks keep the tab from being added twice or removed when absent,
                ' since this method runs on every redisplay.
                If Not tbcMain.TabPages.Contains(tbpOptions) Then
                    tbcMain.TabPages.Add(tbpOptions)
                End If
            Else
                If tbcMain.TabPages.Contains(tbpOptions) Then
                    tbcMain.TabPages.Remove(tbpOptions)
                End If
            End If
            chkIsRoughBook.Checked = EditItem.Workbook.IsRoughBook
            ' A value matching neither case leaves the radio buttons as they were from the
            ' previous record.
            Select Case EditItem.Workbook.TransferAsStyle
                Case VbmWorkbookTransferAsStyle.ComputeMovement
                    rdoTransferStyleComputeMovement.Checked = True
                Case VbmWorkbookTransferAsStyle.WriteAsTransactions
                    rdoTransferStyleWriteAsTransactions.Checked = True
            End Select
            Select Case EditItem.Workbook.DeleteAction
                Case VbmWorkbookDeleteAction.DeleteLedgerData
                    rdoDeleteActionDeleteLedgerData.Checked = True
                Case VbmWorkbookDeleteAction.PreserveLedgerData
                    rdoDeleteActionPreserveLedgerData.Checked = True
            End Select


        Catch ex As Exception
            ' Trap errors
            oNeedle.Debug.Diagnostic(ex.Message)
        End Try

        ' Enable change events again
        IsIgnoreEvents = False


    End Sub

    ''' <summary>
    ''' One list row per transfer worksheet of EditItem, holding sheet name and transfer file name.
    ''' Disabled rows are drawn in grey because the list is disabled separately by the caller.
    ''' </summary>
    Private Sub SynchroniseFormFromEditItemTransfer(ByVal Enabled As Boolean)

        lvTransferWorksheets.Items.Clear()

        Dim pItem As ListViewItem
        Dim pBudgetWorksheet As VbmBudgetWorksheet

        Dim i As Int32 = 0
        ' An empty Worksheets list leaves the list view empty, as the loop runs from 0 to -1.
        For i = 0 To EditItem.Workbook.Worksheets.Count - 1
            pBudgetWorksheet = EditItem.Workbook.Worksheets(i)
            pItem = lvTransferWorksheets.Items.Add(pBudgetWorksheet.SheetName)
            pItem.SubItems.Add(pBudgetWorksheet.TransferFileName)
            If Enabled Then
                pItem.ForeColor = SystemColors.ControlText
                pItem.BackColor = SystemColors.Window
            Else
                pItem.ForeColor = SystemColors.GrayText
                pItem.BackColor = SystemColors.Control
            End If

        Next

    End Sub

#End Region

#Region "Form Edit Item Features"

    ''' <summary>
    ''' Lookup fields are written from the cached Last*Guid values, so ProfileChange,
    ''' BudgetGroupChange, StatusChange and ContactChange must run first for a retyped box to count;
    ''' IsEdited calls them before this.
    ''' </summary>
    Private Sub SynchroniseEditItemFromForm()

        ' Set new EditItem from Form Values

        EditItem.File.Name = txtName.Text
        EditItem.File.BudgetGroupGuid = LastBudgetGroupGuid
        EditItem.File.ProfileGuid = LastProfileGuid
        EditItem.File.FileStatusGuid = LastStatusGuid
        EditItem.File.Comments = txtComments.Text
        EditItem.File.ContactGuid = LastContactGuid
        EditItem.File.DispatchPath = txtDispatchFilePath.Text

        ' Dates
        EditItem.File.DateDue = dtpDateDue.Value
        EditItem.File.DateDispatched = dtpDateDispatched.Value
        EditItem.File.DateReceived = dtpDateReceived.Value
        EditItem.File.DateTransferred = dtpLastTransfer.Value

        ' Check Notes sheet
        If _NotesSheet Is Nothing Then
            ' Without a chosen notes sheet the workbook records an empty code name.
            EditItem.Workbook.NotesWorksheet = ""
        Else
            EditItem.Workbook.NotesWorksheet = _NotesSheet.CodeName
        End If
        EditItem.Workbook.IsRoughBook = chkIsRoughBook.Checked
        ' When neither radio of a pair is checked, the workbook keeps its existing setting.
        If rdoTransferStyleComputeMovement.Checked Then
            EditItem.Workbook.TransferAsStyle = VbmWorkbookTransferAsStyle.ComputeMovement
        End If
        If rdoTransferStyleWriteAsTransactions.Checked Then
            EditItem.Workbook.TransferAsStyle = VbmWorkbookTransferAsStyle.WriteAsTransactions
        End If
        If rdoDeleteActionDeleteLedgerData.Checked Then
            EditItem.Workbook.DeleteAction = VbmWorkbookDeleteAction.DeleteLedgerData
        End If
        If rdoDeleteActionPreserveLedgerData.Checked Then
            EditItem.Workbook.DeleteAction = VbmWorkbookDeleteAction.PreserveLedgerData
        End If

    End Sub

    ''' <summary>
    ''' Value is 1-based, and 0 means a new record. The form controls are not repainted here, so
    ''' callers follow with Synchronise or SynchroniseFormFromEditItem.
    ''' </summary>
    Private Sub RecordCurrentChange(ByVal Value As Int32)

        '  Set new EditItem and Current Record Index
        '  and populate form

        _RecordCurrent = Value
        ' A new record starts with no worksheets and a user-defined-field object built from
        ' Nothing.
        If Value = 0 Then
            ' Create new item
            EditItem = New VbmBudgetFileItemHelperWorkbook
            WorksheetsAll = New List(Of VbmBudgetWorksheet)
            udfValues.Object = New SytarelBudgetObject(Nothing)
        Else
            ' For stored records, WorksheetsAll is rebuilt from the workbook itself so the notes
            ' and transfer sheet lookups can offer its sheets.
            EditItem = _Item(_RecordCurrent - 1).Clone
            SynchroniseWorksheetsForEditItem()
            udfValues.Object = New SytarelBudgetObject(EditItem)
        End If

        ' Clear errors
        oNeedle.FormValidation.ClearErrors(Controls, ErrorProvider1)

    End Sub

#End Region

#Region "Record Selector Handlers"

    ''' <summary>
    ''' Runs before every selector command. When the connection's display cannot be brought up to
    ''' date, the command is cancelled and the dialog aborts.
    ''' </summary>
    Private Sub rcsRecordIndex_BeforeAnything(ByRef e As RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeAnything

        If _IsIgnoreEvents Then
            Return
        End If

        If Not Connection.EnsureDisplayIsUpToDate() Then
            e.Cancel = True
            Abort()
            Return
        End If

        Activate()

    End Sub

    ''' <summary>
    ''' SaveCurrentRecord may prompt, validate and save, and sets e.Cancel to keep the current
    ''' record when the user cancels or validation fails.
    ''' </summary>
    Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeCurrentRecordChange

        ' While aborting, every record move is cancelled. While events are ignored, the move goes
        ' ahead without a save check.
        If _IsIgnoreEvents Or _IsAborting Then
            e.Cancel = _IsAborting
            Return
        End If

        SaveCurrentRecord(e)

    End Sub

    ''' <summary>
    ''' The selector has already moved, so the new position is loaded into EditItem and then
    ''' displayed.
    ''' </summary>
    Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange

        If _IsIgnoreEvents Then
            Return
        End If

        RecordCurrentChange(rcsRecordIndex.RecordCurrent)
        ' Depend on SelectorControl to sort out errors etc...
        Synchronise()

    End Sub

    ''' <summary>
    ''' Starts a blank record like RecordCurrentChange(0) but leaves _RecordCurrent unchanged, and
    ''' moves focus to the name box.
    ''' </summary>
    Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick

        If _IsIgnoreEvents Then
            Return
        End If

        ' Update display
        EditItem = New VbmBudgetFileItemHelperWorkbook
        WorksheetsAll = New List(Of VbmBudgetWorksheet)
        udfValues.Object = New SytarelBudgetObject(Nothing)
        SynchroniseFormFromEditItem(True)
        txtName.Focus()
        ' Clear errors
        oNeedle.FormValidation.ClearErrors(Controls, ErrorProvider1)

    End Sub

    ''' <summary>
    ''' Copies unsaved edits into EditItem and keeps a clone, then reloads the stored record so the
    ''' delete works from saved values. If the delete fails, the clone is put back and the user's
    ''' edits reappear.
    ''' </summary>
    Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick

        SynchroniseEditItemFromForm()
        Dim pUndoItem As VbmBudgetFileItemHelperWorkbook = EditItem.Clone

        RecordCurrentChange(_RecordCurrent)

        Synchronise()

        Try
            _IsIgnoreEvents = True
            ' Events are ignored during the delete so the selector changes it triggers do not
            ' start a save prompt.
            If WorkbookHelper.Delete(Connection, EditItem.File.Guid, True) Then
                SynchroniseItems()
                ' After reloading, the position comes from the selector rather than the old index,
                ' since the deleted record no longer exists.
                _RecordCurrent = rcsRecordIndex.RecordCurrent
                RecordCurrentChange(_RecordCurrent)
                Synchronise()
            Else
                EditItem = pUndoItem
                Synchronise()
            End If
        Finally
            _IsIgnoreEvents = False
        End Try

        Activate()

    End Sub

    ''' <summary>
    ''' Resolves typed profile and budget group text into guids before the save compares and writes
    ''' them.
    ''' </summary>
    Private Sub rcsRecordIndex_SaveClick(ByRef e As RecordSelector.EventArgs) Handles rcsRecordIndex.SaveClick

        ProfileChange()
        BudgetGroupChange()
        ' Validate and Save record

        SaveCurrentRecord(e)
        If e.Cancel Then
            Return
        End If

        ' A saved new record is shown as the last list entry. The in-progress flag makes the
        ' redisplay apply the user's real permissions.
        If rcsRecordIndex.DisplayMode = DisplayModes.IsNew Then
            ' Set to last data item in keeping with all
            _RecordCurrent = _Item.Count
            _IsSaveInProgressNewRecord = True
            Synchronise()
            _IsSaveInProgressNewRecord = False
        Else
            SynchroniseFormFromEditItem(True)
        End If

        ' Once saved, a record's file cannot be replaced through the name assist button.
        cmdAssistName.Enabled = False

    End Sub

#End Region

#Region "GotoClick"

    ''' <summary>
    ''' Offers to save the current record first, then shows a lookup of all workbooks with the
    ''' current one preselected.
    ''' </summary>
    Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As Lookup.DetailBasic) Handles rcsRecordIndex.GotoClick

        Dim pEventData As New RecordSelector.EventArgs

        SaveCurrentRecord(pEventData)
        If pEventData.Cancel Then
            Return
        End If

        Connection.Database.TableHandlers.BudgetFileWorkbookFile.GetLookupData(LookupData)
        ' The lookup rows are 0-based, so record 3 preselects row 2; a new record preselects
        ' nothing.
        If _RecordCurrent <> 0 Then
            LookupData.Item(_RecordCurrent - 1).IsSelected = True
        End If
        LookupData.WindowMetrics.Group = "SYTAREL"
        LookupData.WindowMetrics.KeyId = "wmWorkbookLookup"

        ' The chosen row's Tag holds a 0-based index: a Tag of 4 opens record 5.
        Using pSearchData As New LookupBasic(LookupData)
            pSearchData.ShowDialog()
            If Not pSearchData.IsResultValid Then
                Return
            End If
            ' Record Got
            RecordCurrentChange(CInt(pSearchData.lvItem.SelectedItems(0).Tag) + 1)
        End Using
        Synchronise()
        rcsRecordIndex.DisplayMode = DisplayModes.IsBrowse

    End Sub

#End Region

#Region "SaveCurrentRecord"

    ''' <summary>
    ''' Compares a blank record with the form's values. True means nothing has been entered, so a
    ''' new record can be left without a prompt.
    ''' </summary>
    Private Function IsEmpty() As Boolean
        Dim pEditItem As New VbmBudgetFileItemHelperWorkbook
        SynchroniseEditItemFromForm()
        Return pEditItem.Equals(EditItem)
    End Function

    ''' <summary>
    ''' Also records the baseline in CheckItemForReorderBeforeSave and resolves the four lookup
    ''' boxes. A save depends on both, so callers run this before saving.
    ''' </summary>
    Private Function IsEdited() As Boolean

        ' Check if user has modified the form
        Dim pEditItem As VbmBudgetFileItemHelperWorkbook

        If rcsRecordIndex.DisplayMode = DisplayModes.IsNew Then
            pEditItem = New VbmBudgetFileItemHelperWorkbook
        Else
            pEditItem = _Item(_RecordCurrent - 1)
            If pEditItem Is Nothing Then
                ' Some sort of error in IsEdited
                Return False
            End If
            ' If Passed Guid then only the GUID may be edited.
            If _Style = FormStyle.PassedGuidMode Then
                ' In passed-guid mode the baseline takes the default budget group guid, so a form
                ' showing that group is not counted as edited for that field.
                pEditItem.File.BudgetGroupGuid = _DefaultBudgetGroupGuid
            End If
        End If

        CheckItemForReorderBeforeSave = pEditItem

        ' Each *Change call updates its Last*Guid only when the box text differs from the cached
        ' text.
        StatusChange()
        ContactChange()
        ProfileChange()
        BudgetGroupChange()

        SynchroniseEditItemFromForm()
        If Not pEditItem.Equals(EditItem) Then
            Return True
        End If

        ' Record fields may match while user-defined field values differ, so those decide last.
        Return udfValues.IsEdited

    End Function

    ''' <summary>
    ''' Decides from e.Style and IsEdited whether to save, prompt, validate or do nothing. It
    ''' reports through e.Cancel whether the caller must stay on the current record.
    ''' </summary>
    Private Sub SaveCurrentRecord(ByRef e As RecordSelector.EventArgs)

        ' Check if user has modified the form

        If _IsIgnoreEvents Then
            Return
        End If

        Try
            ' Set for the whole decision, so any nested call, including the selector handlers
            ' reached during saving, returns at once.
            _IsIgnoreEvents = True
            If IsEdited() Then

                ' Save record ?
                Select Case e.Style
                    Case RecordSelector.EventArgActionStyle.Save
                        SaveCurrentRecordHelperValidateAndSave(e)
                    Case RecordSelector.EventArgActionStyle.Discard
                        ' Record is being deleted, do no further validation or saving
                        ' Do nothing !
                    Case Else
                        ' Yes saves, Cancel keeps the record, and No lets the action go ahead and
                        ' drops the edits.
                        Select Case SafeMessage(oAgora.Translate("@RECORD_SAVECUR"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                            Case Windows.Forms.DialogResult.Yes
                                SaveCurrentRecordHelperValidateAndSave(e)
                            Case Windows.Forms.DialogResult.Cancel
                                e.Cancel = True
                        End Select
                End Select
            Else
                ' An explicit Save still runs even without edits, so validation runs and the
                ' record is rewritten.
                Select Case e.Style
                    Case RecordSelector.EventArgActionStyle.Save
                        ' This resets the record
                        SaveCurrentRecordHelperValidateAndSave(e)
                    Case Else
                        ' A blank new record can be left silently; anything else must pass
                        ' validation before moving on.
                        If rcsRecordIndex.DisplayMode = DisplayModes.IsNew And IsEmpty() Then
                            ' No changes and no data entered
                            Return
                        End If
                        SaveCurrentRecordHelperValidateAndCheckToSave(e)
                End Select
            End If
        Finally
            _IsIgnoreEvents = False
        End Try

    End Sub

    ''' <summary>
    ''' Validates without writing anything. Failure cancels the pending action and leaves the error
    ''' icons showing.
    ''' </summary>
    Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As RecordSelector.EventArgs)

        ValidateForm()

        If Not oNeedle.FormValidation.ValidateFormForContinue(Controls, ErrorProvider1, ProjectDisplayName, False, False) Then
            e.Cancel = True
            Return
        End If

    End Sub

    Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As RecordSelector.EventArgs)

        Try
            ' A system message is added for the length of the validation and save.
            Dim pMessage As New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
            Connection.Database.TableHandlers.SystemMessage.Add(pMessage)

            ValidateForm()
            If Not oNeedle.FormValidation.ValidateFormForContinue(Controls, ErrorProvider1, ProjectDisplayName, False, True) Then
                e.Cancel = True
                Return
            End If

            If Not SaveCurrentRecordHelperSave() Then
                ' Report that the record has not been saved
                e.Cancel = True
            End If

        Finally
            ' Runs whether validation fails, the save fails or an exception is thrown.
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()
        End Try

    End Sub

    ''' <summary>
    ''' All database writes run inside one Fenteno transaction. Each failing step jumps to
    ''' FunctionExit, which rolls back and returns False. The success path returns True before
    ''' reaching that label.
    ''' </summary>
    Private Function SaveCurrentRecordHelperSave() As Boolean

        ' Never assigned, so the early abort path below returns False.
        Dim pResult As Boolean
        Dim pProfileItem As VbmProfileItem
        Dim pProfileExtensionModuleDetail As SytarelExtensionModuleProfileDetail
        Dim pBudgetGroup As VbmBudgetGroupItem
        Dim pDeleteNewWorkbookFilename As Boolean

        If rcsRecordIndex.DisplayMode = DisplayModes.IsNew Then

            ' New sheet so not move processing required.
            ' Doesn't matter if there is a change of budget group
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            ' A new workbook goes after the last one in its budget group: a current maximum of 4
            ' gives DisplayIndex 5.
            EditItem.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetMaxDisplayIndexByBudgetGroupGuid(EditItem.File.BudgetGroupGuid, VbmBudgetFileType.Workbook)
            EditItem.File.DisplayIndex += 1

            ' Each failed step jumps to the rollback label, undoing everything written in this
            ' transaction.
            If Not Connection.Database.TableHandlers.BudgetFileWorkbookFile.Add(EditItem, _NotesSheet, False) Then
                GoTo FunctionExit
            End If
            ' Update workbook worksheets
            SynchroniseWorksheetsForEditItemHelper(WorksheetsAll)
            ' Add default users
            If Not Connection.Database.TableHandlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Workbook, EditItem.File.Guid, EditItem.File.BudgetGroupGuid) Then
                GoTo FunctionExit
            End If

            ' We managed to get to save, we can commit
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            ' The list is reloaded after commit so _Item includes the new record before it is
            ' selected as the last entry.
            SynchroniseItems()


            ' Connect with RecordSelector stuff
            If _RecordCurrent = 0 Then
                RecordCurrentChange(_Item.Count)
                Synchronise()
            End If

            udfValues.Object = New SytarelBudgetObject(EditItem)

            ' if the file has moved out of the temp folder - delete it
            If _NewWorkbookFilename <> "" Then

                ' In development mode the user may keep the file; otherwise the file at the chosen
                ' path is deleted.
                pDeleteNewWorkbookFilename = True

                If oNeedle.Debug.DeveloperFile.IsDevelopmentMode Then
                    If SafeMessage("Prevent delete of workbook file?", "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) = Windows.Forms.DialogResult.Yes Then
                        pDeleteNewWorkbookFilename = False
                    End If
                End If

                If pDeleteNewWorkbookFilename Then
                    System.IO.File.Delete(_NewWorkbookFilename)
                End If

            End If

            ' Cleared after every new-record save so a later save does not act on the same path
            ' again.
            _NewWorkbookFilename = ""

        Else

            ' An existing record is updated inside its own transaction; the user-defined values
            ' are written first.
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            ' Update user defined fields
            ' NOTE: must be before EditItem.Workbook.FileName is changed
            If Not udfValues.SaveValues Then
                GoTo FunctionExit
            End If

            ' Delete the workbook's ledger data if the profile changed
            If CheckItemForReorderBeforeSave.File.ProfileGuid <> EditItem.File.ProfileGuid Then
                ' The profile changed, so ledger data is deleted using the old profile, its
                ' extension detail and the old budget group.
                pProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(CheckItemForReorderBeforeSave.File.ProfileGuid)
                pProfileExtensionModuleDetail = Connection.Database.TableHandlers.ProfileExtend.GetDetail(CheckItemForReorderBeforeSave.File.ProfileGuid, Connection.FentenoProductCode)
                pBudgetGroup = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(CheckItemForReorderBeforeSave.File.BudgetGroupGuid)
                Dim pDeletePreserveLedgerData As Boolean = False
                ' Preserves Ledger Data only for an adjustment budget group.
                If pBudgetGroup.IsAdjustmentGroup = True Then
                    ' Ledger data is preserved only when the old group is an adjustment group and
                    ' the workbook's delete action was PreserveLedgerData; any other combination
                    ' passes False.
                    pDeletePreserveLedgerData = (CheckItemForReorderBeforeSave.Workbook.DeleteAction = VbmWorkbookDeleteAction.PreserveLedgerData)
                End If
                ' A failed ledger deletion rolls back the whole save, including the user-defined
                ' values already written.
                If Not Connection.GEM.Active.DeleteWorkbookLedgerData(CheckItemForReorderBeforeSave.Workbook.Guid, pProfileItem, pProfileExtensionModuleDetail, pDeletePreserveLedgerData) Then
                    GoTo FunctionExit
                End If
            End If

            ' Re-sequence items if budget group changed

            If CheckItemForReorderBeforeSave.File.BudgetGroupGuid <> EditItem.File.BudgetGroupGuid Then
                ' Moving to another budget group puts the workbook last there, as for a new one;
                ' staying keeps the stored DisplayIndex.
                EditItem.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetMaxDisplayIndexByBudgetGroupGuid(EditItem.File.BudgetGroupGuid, VbmBudgetFileType.Workbook)
                EditItem.File.DisplayIndex += 1
            Else
                ' Keep old DisplayIndex
                EditItem.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetDisplayIndexByGuid(EditItem.File.Guid)
            End If

            ' Update Ledger Stuff
            Connection.Database.TableHandlers.BudgetFileWorkbookFile.Update(EditItem, VbmAuditMessageStyle.IsInvalid, False, _NotesSheet)

            ' Re-order items if BudgetGroupGuid was changed.
            If CheckItemForReorderBeforeSave.File.BudgetGroupGuid <> EditItem.File.BudgetGroupGuid Then

                ' Re-order list
                Connection.Database.TableHandlers.BudgetFile.OrderFix(CheckItemForReorderBeforeSave.File.BudgetGroupGuid, VbmBudgetFileType.Workbook, False)

                ' If the budget of the workbook changed then update userdefinedfield-BudgetItemValue rows    
                If CheckItemForReorderBeforeSave(Connection).Guid <> EditItem(Connection).Guid Then
                    ' When the budget reached through the item's Connection indexer differs
                    ' between baseline and edit, the user-defined budget values move to the new
                    ' budget.
                    If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.MoveToNewBudget(New SytarelBudgetObject(EditItem), EditItem(Connection).Guid) Then
                        GoTo FunctionExit
                    End If
                End If

                ' Populate GEM_Synchronisation when BudgetGroupGuid of WB changes.
                Connection.WriteSynchronisationRecord()
            End If

            ' The commit is reached only when every checked step succeeded.
            oAgora.Fenteno.ConnectionCommit(Connection.Object)

        End If

        ' Reload all documents list, refresh view, refresh 
        If Not Connection.EnsureDisplayIsUpToDate Then
            ' When the display cannot be refreshed the dialog closes without a save prompt and the
            ' result is False.
            Abort()
            Return pResult
        End If

        ' Reached by both the new and the update paths after commit; reloading keeps _Item in step
        ' with the database.
        Activate()

        ' Consolidate list
        SynchroniseItems()

        ' Pass back success
        Return True
        ' Exception rollback handler
        ' Something has gone wrong !!!

FunctionExit:
        ' Reached only through GoTo; the success path has already returned True.
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

#End Region


    ''' <summary>
    ''' Places each field's error icon inside the right edge of its box.
    ''' </summary>
    Private Sub InitialiseErrorProvider()

        With ErrorProvider1
            .BlinkStyle = ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(txtName, ErrorIconAlignment.MiddleRight)
            ' A padding of -18 moves the icon 18 pixels left from the right-hand default, over the
            ' box itself.
            .SetIconPadding(txtName, -18)
            .SetIconAlignment(txtBudgetGroup, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtBudgetGroup, -18)
            .SetIconAlignment(txtProfile, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtProfile, -18)
            .SetIconAlignment(txtFileStatus, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtFileStatus, -18)
            .SetIconAlignment(txtDispatchFilePath, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtDispatchFilePath, -18)
            .SetIconAlignment(txtContact, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtContact, -18)
            .SetIconAlignment(txtNotesWorksheet, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtNotesWorksheet, -18)
        End With

    End Sub

#Region " Notes Worksheets "

    ''' <summary>
    ''' The chosen notes worksheet. SynchroniseEditItemFromForm takes its CodeName, and it is passed
    ''' to the table handler when a record is added or updated.
    ''' </summary>
    Private _NotesSheet As VbmBudgetWorksheet

#End Region

#Region " Field Validation "

    ''' <summary>
    ''' Any edit, including text set in code, marks the Leave logic as not yet run for the current
    ''' text.
    ''' </summary>
    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        _IsLeaveEventHandled = False
    End Sub

    ''' <summary>
    ''' When Validating comes without a preceding Leave for the current text, the Leave logic runs
    ''' here first, so the extension and file preparation happen before the name is checked.
    ''' </summary>
    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtName.Validating
        If Not _IsLeaveEventHandled Then
            txtName_Leave(Nothing, Nothing)
        End If
        ValidateName()
    End Sub

    Private Sub txtProfile_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtProfile.Validating
        ValidateProfile()
    End Sub

    Private Sub txtBudgetGroup_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtBudgetGroup.Validating
        ValidateBudgetGroup()
    End Sub

    Private Sub txtFileStatus_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtFileStatus.Validating
        ValidateStatus()
    End Sub

    Private Sub txtDispatchFilePath_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtDispatchFilePath.Validating
        ValidateDispatchFilePath()
    End Sub

    Private Sub txtContact_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtContact.Validating
        ValidateContact()
    End Sub

    Private Sub txtNotes_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtNotesWorksheet.Validating
        ValidateNotes()
    End Sub

    ''' <summary>
    ''' Runs every field check in turn. Name goes first because ValidateBudgetGroup may put a
    ''' duplicate-name error on the name box, which a later ValidateName would otherwise clear.
    ''' </summary>
    Private Sub ValidateForm()

        ValidateName()
        ValidateProfile()
        ValidateBudgetGroup()
        ValidateStatus()
        ValidateDispatchFilePath()
        ValidateContact()
        ValidateNotes()

    End Sub

    ''' <summary>
    ''' Re-finds the sheet by the name shown in the box. A blank box or an unknown name clears the
    ''' workbook's notes sheet, and only the unknown name leaves an error.
    ''' </summary>
    Private Sub ValidateNotes()

        Dim pSheet As VbmBudgetWorksheet = Nothing
        Dim pError As Boolean = False

        If txtNotesWorksheet.Text <> "" Then
            pSheet = Connection.Database.TableHandlers.BudgetWorksheet.FindBySheetName(WorksheetsAll, txtNotesWorksheet.Text)
            If pSheet Is Nothing Then
                ErrorProvider1.SetError(txtNotesWorksheet, oAgora.Translate("@INVALID_GEN", "@VALUE", txtNotesWorksheet.Text))
                pError = True
            End If
        End If

        ' An empty worksheet object stands in for no notes sheet, so _NotesSheet is not Nothing
        ' after this check.
        If pSheet Is Nothing Then
            _NotesSheet = New VbmBudgetWorksheet
            EditItem.Workbook.NotesWorksheet = ""
        Else
            _NotesSheet = pSheet.Clone
            EditItem.Workbook.NotesWorksheet = pSheet.CodeName
        End If

        If pError Then
            Return
        End If

        ErrorProvider1.SetError(txtNotesWorksheet, "")

    End Sub

    ''' <summary>
    ''' Set when txtName_Leave or PrepareEditItem has already put an error on the name. ValidateName
    ''' then leaves that error alone once and clears the flag.
    ''' </summary>
    Private _IsNameErrorAlreadyReported As Boolean

    ''' <summary>
    ''' Normalises the name and then checks it. A typed "Budget" becomes "Budget.xls", and
    ''' "C:\Data\Plan.xlsx" becomes "Plan.xlsx".
    ''' </summary>
    Private Sub ValidateName()

        If txtName.Text <> "" Then
            ' The extension test ignores case, so "plan.XLSM" is kept as it is.
            If Not txtName.Text.ToUpper.EndsWith(".XLS") And Not txtName.Text.ToUpper.EndsWith(".XLSX") And Not txtName.Text.ToUpper.EndsWith(".XLSM") And Not txtName.Text.ToUpper.EndsWith(".XLSB") Then
                txtName.Text &= ".xls"
            End If
        End If

        ' NOTE: should not use a directory path
        txtName.Text = System.IO.Path.GetFileName(txtName.Text)

        ' While an earlier error stands, the name is still normalised but not checked.
        If Not _IsNameErrorAlreadyReported Then

            If Not oNeedle.FormValidation.ValidateMandatory(txtName, lblName.Text, ErrorProvider1) Then
                Return
            End If

            ' Length
            If txtName.Text.Length > 40 Then
                ' The limit counts the appended extension: a 37-character name plus ".xls" makes
                ' 41 characters and fails.
                ErrorProvider1.SetError(txtName, oAgora.Translate("@FIELD_TOO_LONG", lblName.Text, CStr(40)))
                Return
            End If


            ' A stored record must carry a file image; only a new record may still lack one.
            If EditItem.Workbook.FileImage Is Nothing And rcsRecordIndex.DisplayMode <> DisplayModes.IsNew Then
                ErrorProvider1.SetError(txtName, oAgora.Translate("@FILE_LOADNONE"))
                Return
            End If

            ErrorProvider1.SetError(txtName, "")

        End If

        _IsNameErrorAlreadyReported = False

    End Sub

    ''' <summary>
    ''' Empty text fails the mandatory check; otherwise the name must match a profile.
    ''' </summary>
    Private Sub ValidateProfile()

        Dim pProfileItem As VbmProfileItem

        If Not oNeedle.FormValidation.ValidateMandatory(txtProfile, lblProfile.Text, ErrorProvider1) Then
            Return
        End If

        If txtProfile.Text <> "" Then
            pProfileItem = Connection.Database.TableHandlers.Profile.FindByName(txtProfile.Text)

            If pProfileItem Is Nothing Then
                ErrorProvider1.SetError(txtProfile, oAgora.Translate("@INVALID_GEN", "@VALUE", txtProfile.Text))
                Return
            End If
        End If

        ErrorProvider1.SetError(txtProfile, "")

    End Sub

    Private _IsPermissionErrorAlreadyReported As Boolean
    ''' <summary>
    ''' Resolves the typed group, checks that the workbook name is unique in that group and, for a
    ''' new record, that the user may add workbooks there. A permission failure sets
    ''' _IsPermissionErrorAlreadyReported, which BudgetGroupChange reads.
    ''' </summary>
    Private Sub ValidateBudgetGroup()

        Dim _user As VbmUser = Connection.Filter.CurrentUser
        Dim AllowAddWBToAnyBudgetGroup As Boolean = oAgora.User.ProfileGrantsAccessTo(_user.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER)
        Dim bi As VbmBudgetUser
        Dim BudgetGroupItem As VbmBudgetGroupItem
        ' Cleared each time, so only a permission failure in this run stops BudgetGroupChange from
        ' filling defaults.
        _IsPermissionErrorAlreadyReported = False

        ' Find Budget Group Guid
        If Not oNeedle.FormValidation.ValidateMandatory(txtBudgetGroup, lblBudgetGroup.Text, ErrorProvider1) Then
            Return
        End If

        If txtBudgetGroup.Text <> "" Then

            Dim BudgetGroupNameFind As List(Of String)

            ' If the BudgetGroup Name has changed then a Budget Group Guid will have to be obtained from the Name.
            If LastBudgetGroupGuid = "" Then
                ' An empty cached guid means the text was typed, since TextChanged clears the
                ' guid, so the group is found by name: no match is invalid, two or more are
                ' ambiguous.
                BudgetGroupNameFind = Connection.Database.TableHandlers.BudgetGroup.FindGuidListByName(txtBudgetGroup.Text)
                ' Manage Budget  not found 
                If BudgetGroupNameFind.Count = 0 Then
                    ErrorProvider1.SetError(txtBudgetGroup, oAgora.Translate("@INVALID_GEN", "@VALUE", txtBudgetGroup.Text))
                    Return
                End If

                ' Manage Ambiguous match
                If BudgetGroupNameFind.Count > 1 Then
                    ErrorProvider1.SetError(txtBudgetGroup, oAgora.Translate("@VALUE_AMB%", txtBudgetGroup.Text) & vbCrLf & _
                                           oAgora.Translate("@ASSIST_USE"))
                    Return
                End If
                ' Good match store this value
                LastBudgetGroupGuid = BudgetGroupNameFind(0)
                BudgetGroupNameFind.Clear()
            End If

            ' A guid that no longer finds a group also counts as invalid.
            BudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(LastBudgetGroupGuid)
            If BudgetGroupItem Is Nothing Then
                ErrorProvider1.SetError(txtBudgetGroup, oAgora.Translate("@INVALID_GEN", "@VALUE", txtBudgetGroup.Text))
                Return
            End If

            ' unique name check
            Dim SourceWorkbooks As List(Of VbmBudgetFileItemHelperWorkbook) = Connection.Database.TableHandlers.BudgetGroup.FindArrayWorkbookFiles(BudgetGroupItem.Guid)
            Dim ix As Int32
            ' The duplicate error goes on the name box, not the group box. The workbook being
            ' edited is skipped by file guid, so resaving under its own name passes.
            For ix = 0 To SourceWorkbooks.Count - 1
                If EditItem.File.Guid <> SourceWorkbooks(ix).File.Guid Then
                    If SourceWorkbooks(ix).File.Name = txtName.Text Then
                        ErrorProvider1.SetError(txtName, oAgora.Translate("@EXISTS_NAM_AL2", "@WORKBOOK", txtName.Text, _
                                                                          "@BGT_CCENTRE", txtBudgetGroup.Text))
                        Return
                    End If
                End If
            Next

            ' Only do this for New workbooks
            If Not AllowAddWBToAnyBudgetGroup And rcsRecordIndex.DisplayMode = DisplayModes.IsNew Then
                ' Without a super-user profile, adding a workbook needs a budget-user row for this
                ' group with the WorkbookAdd bit. Existing records skip this check.
                bi = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(_user.UserId, BudgetGroupItem.Guid)

                If bi Is Nothing Then
                    _IsPermissionErrorAlreadyReported = True
                    ErrorProvider1.SetError(txtBudgetGroup, oAgora.Translate("@INVALID_GEN", "@VALUE", txtBudgetGroup.Text))
                    Return
                End If

                'We need permission anyway to add a file to a budget group
                If (bi.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookAdd) = 0 Then
                    _IsPermissionErrorAlreadyReported = True
                    ErrorProvider1.SetError(txtBudgetGroup, oAgora.Translate("@SEC_PERM_NOADD"))
                    Return
                End If
            End If

        End If
        ErrorProvider1.SetError(txtBudgetGroup, "")

    End Sub

    ''' <summary>
    ''' Beyond the mandatory check, a status that allows transfer needs at least one transfer
    ''' worksheet.
    ''' </summary>
    Private Sub ValidateStatus()


        ' Acceptable data can be:
        ' Null at all times
        ' Mandatory if record save


        ' Set up variables
        If Not oNeedle.FormValidation.ValidateMandatory(txtFileStatus, lblFileStatus.Text, ErrorProvider1) Then
            Return
        End If

        If txtFileStatus.Text <> "" Then

            Dim pFileStatusItem As VbmStatusCodeItem = Connection.Database.TableHandlers.FileStatus.FindByName(txtFileStatus.Text)

            If pFileStatusItem Is Nothing Then
                ErrorProvider1.SetError(txtFileStatus, oAgora.Translate("@INVALID_GEN", "@VALUE", txtFileStatus.Text))
                Return
            End If

            ' If no worksheet settings 
            If EditItem.Workbook.Worksheets.Count = 0 Then
                ' With zero transfer worksheets, a transfer-allowed status is rejected, matching
                ' the check StatusChange makes.
                pFileStatusItem = Connection.Database.TableHandlers.FileStatus.FindByName(txtFileStatus.Text)
                If pFileStatusItem.IsTransferAllowed Then
                    ErrorProvider1.SetError(txtFileStatus, oAgora.Translate("@WB_STATUSINV"))
                    Return
                End If
            End If

        End If
        ErrorProvider1.SetError(txtFileStatus, "")

    End Sub

    ''' <summary>
    ''' The dispatch path is optional, but when given it must be an existing directory.
    ''' </summary>
    Private Sub ValidateDispatchFilePath()

        ' Check format and that it exists
        If txtDispatchFilePath.Text <> "" Then

            If Not System.IO.Directory.Exists(txtDispatchFilePath.Text) Then
                ErrorProvider1.SetError(txtDispatchFilePath, oAgora.Translate("@INVALID_GEN", "@FILEPATH", txtDispatchFilePath.Text))
                Return
            End If

        End If
        ErrorProvider1.SetError(txtDispatchFilePath, "")

    End Sub

    ''' <summary>
    ''' The contact is optional; a non-empty name must match a contact.
    ''' </summary>
    Private Sub ValidateContact()

        ' Acceptable data can be:
        ' Null at all times

        If txtContact.Text <> "" Then

            If Connection.Database.TableHandlers.Contact.FindByName(txtContact.Text) Is Nothing Then
                ErrorProvider1.SetError(txtContact, oAgora.Translate("@INVALID_GEN", "@VALUE", txtContact.Text))
                Return
            End If
        End If
        ErrorProvider1.SetError(txtContact, "")

    End Sub

#End Region

#Region " Command handlers "

    ''' <summary>
    ''' Also wired to the Close menu item. A failed display refresh aborts instead, which skips the
    ''' save prompt.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        If _IsIgnoreEvents Then
            Return
        End If

        If Not Connection.EnsureDisplayIsUpToDate() Then
            Abort()
            Return
        End If

        Activate()

        ' Closing raises Form_Closing, which runs Finish and may be cancelled there.
        Close()

    End Sub

    Private _IsAborting As Boolean
    ''' <summary>
    ''' Returns whether the form may close: True at once while aborting, otherwise after saving
    ''' window metrics and running the save decision.
    ''' </summary>
    Private Function Finish() As Boolean

        If _IsAborting Then
            Return True
        End If

        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        Dim pCancel As New RecordSelector.EventArgs
        SaveCurrentRecord(pCancel)
        Return Not pCancel.Cancel

    End Function

    ''' <summary>
    ''' Lets the selector build the popup menu, then adds Help, a separator and Close.
    ''' </summary>
    Private Sub InitialisePopupAction()

        rcsRecordIndex.GenerateContextMenuStrip(_ParentBarContextMenu, _ParentBarContextMenuImages)

        With BarItemHelp
            .Text = oAgora.Translate("@HELP&")
            _ParentBarContextMenuImages.Images.Add(oNeedle.SystemIcons.ImageList.Images(0))
            ' The Help image was just appended, so its index is the list's count minus one: after
            ' adding to 6 images it gets index 6.
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(BarItemHelp)

        ' Separator
        _ParentBarContextMenu.Items.Add(New ToolStripSeparator)


        With BarItemClose
            .Text = oAgora.Translate("@CLOSE&")
            ' Close reuses cmdClose_Click, so the menu keeps the same refresh and abort checks.
            AddHandler .Click, AddressOf cmdClose_Click
        End With
        _ParentBarContextMenu.Items.Add(BarItemClose)

    End Sub

    Private Sub cmdAction_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAction.Click

        If _IsIgnoreEvents Then
            Return
        End If

        If Not Connection.EnsureDisplayIsUpToDate() Then
            Abort()
            Return
        End If

        Activate()


        ' The menu opens near the button's right edge at mid-height: on a 75 by 23 button at (63,
        ' 15), using integer halving.
        _ParentBarContextMenu.Show(cmdAction, New Point(cmdAction.Width - 12, cmdAction.Height \ 2 + 4))

    End Sub

    Private Sub BarItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarItemHelp.Click

        oAgora.HelpDisplay("SYTAREL:WorkbookManager")

    End Sub

#End Region

#Region " Lookup Functions "

    ' Lookup functions
    Private Sub cmdAssistProfile_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistProfile.Click

        Dim pProfileGuid As String
        pProfileGuid = Connection.Database.TableHandlers.Profile.Lookup(LastProfileGuid)
        ' An empty guid from the lookup means cancelled, and the box is left unchanged.
        If pProfileGuid = "" Then
            Return
        End If
        txtProfile.Text = Connection.Database.TableHandlers.Profile.FindByGuid(pProfileGuid).Name
        ProfileChange()

    End Sub

    ''' <summary>
    ''' Resolves the typed profile name to a guid. An unknown name leaves an empty guid and keeps
    ''' any existing error; a known one clears the error.
    ''' </summary>
    Private Sub ProfileChange()

        If txtProfile.Text = LastProfileText Then
            Return
        End If

        LastProfileText = txtProfile.Text
        Dim pProfileItem As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByName(txtProfile.Text)
        If pProfileItem Is Nothing Then
            LastProfileGuid = ""
        Else
            LastProfileGuid = pProfileItem.Guid
            ErrorProvider1.SetError(txtProfile, "")
        End If

    End Sub

    Private Sub txtProfile_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProfile.LostFocus

        ProfileChange()

    End Sub

    Private Sub cmdAssistBudgetGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistBudgetGroup.Click

        Dim pBudgetGroupGuid As String
        pBudgetGroupGuid = Connection.Database.TableHandlers.BudgetGroup.Lookup(LastBudgetGroupGuid, True)
        If pBudgetGroupGuid = "" Then
            Return
        End If
        ' Setting the text below fires TextChanged, which clears LastBudgetGroupGuid, so the guid
        ' is assigned again afterwards.
        LastBudgetGroupGuid = pBudgetGroupGuid
        txtBudgetGroup.Text = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(pBudgetGroupGuid).Name
        LastBudgetGroupGuid = pBudgetGroupGuid
        BudgetGroupChange()
        ' BudgetGroupChange already ends with this check, so it runs twice after an assist pick.
        ValidateBudgetGroup()

    End Sub

    ''' <summary>
    ''' When the group text changed and no permission error is pending, fills blank or erroring
    ''' profile, dispatch path, contact and due date from the group, then validates.
    ''' </summary>
    Private Sub BudgetGroupChange()

        ' An unchanged text skips the defaults but still validates; DefaultValueSet uses this in
        ' passed-guid mode.
        If txtBudgetGroup.Text <> LastBudgetGroupText And Not _IsPermissionErrorAlreadyReported Then

            LastBudgetGroupText = txtBudgetGroup.Text
            ' The group comes from the cached guid, not the text, so defaults apply when a guid
            ' was set first, as by the assist button or DefaultValueSet.
            Dim pBudgetGroupItem As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(LastBudgetGroupGuid)
            If pBudgetGroupItem Is Nothing Then
                LastBudgetGroupGuid = ""
            Else
                LastBudgetGroupGuid = pBudgetGroupItem.Guid
                ' Existing values are kept; only an empty or erroring box takes the group's value.
                ' Lookup failures inside the Try are ignored.
                If txtProfile.Text = "" Or ErrorProvider1.GetError(txtProfile) <> "" Then
                    ' Take the profile of the budget group
                    Try
                        txtProfile.Text = Connection.Database.TableHandlers.Profile.FindByGuid(pBudgetGroupItem.ProfileGuid).Name
                        ProfileChange()
                    Catch ex As Exception
                    End Try
                End If

                If txtDispatchFilePath.Text = "" Or ErrorProvider1.GetError(txtDispatchFilePath) <> "" Then
                    txtDispatchFilePath.Text = pBudgetGroupItem.DispatchPath
                End If

                If txtContact.Text = "" Or ErrorProvider1.GetError(txtContact) <> "" Then
                    Try
                        txtContact.Text = Connection.Database.TableHandlers.Contact.FindByGuid(pBudgetGroupItem.ContactGuid).DisplayName
                        ContactChange()
                    Catch ex As Exception
                    End Try
                End If

                If dtpDateDue.Value = DateTimeDefault Or ErrorProvider1.GetError(dtpDateDue) <> "" Then
                    Try
                        dtpDateDue.Value = pBudgetGroupItem.DateDue
                    Catch ex As Exception
                    End Try
                End If
                ErrorProvider1.SetError(txtBudgetGroup, "")

            End If

        End If

        ValidateBudgetGroup()

    End Sub

    Private Sub txtBudgetGroup_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBudgetGroup.LostFocus

        BudgetGroupChange()

    End Sub
#End Region

#Region "Src Control"

    ''' <summary>
    ''' Picks an Excel file for a new record. The file must have an extension beginning ".XLS" and
    ''' must not be read-only before PrepareEditItem copies it in.
    ''' </summary>
    Private Sub cmdAssistName_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistName.Click


        If Not oExcel.IsExcelReady() Then
            Return
        End If

        Dim pLookup As New OpenFileDialog
        With pLookup
            .Filter = oAgora.Translate("@FILE_FILTER1", "@WORKBOOK_FILE", "xls;*.xlsx;*.xlsm;*.xlsb")
            .Multiselect = False
            .RestoreDirectory = True
            If .ShowDialog = Windows.Forms.DialogResult.OK Then


                Dim pSourceFileName As String = .FileName
                If Not IO.Path.HasExtension(pSourceFileName) Then
                    Return
                End If
                ' The check ignores case, so ".xlsm" passes and ".csv" returns silently.
                If Not IO.Path.GetExtension(pSourceFileName).ToUpper.StartsWith(".XLS") Then
                    Return
                End If


                ' Check for Read only property
                If (IO.File.GetAttributes(pSourceFileName) And IO.FileAttributes.ReadOnly) = IO.FileAttributes.ReadOnly Then
                    SafeMessage("@SEC_PERM_SAVE", "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
                    Return
                End If

                ' Kept so the save of this new record can delete the file afterwards.
                _NewWorkbookFilename = pSourceFileName

                PrepareEditItem(_NewWorkbookFilename)


            End If
        End With

        SynchroniseFormFromEditItem(True)
        ValidateForm()

    End Sub

    ''' <summary>
    ''' Copies the file into a temp subfolder, and refuses password-protected workbooks. It stamps
    ''' the workbook guid into a document property, collects the visible sheets and stores the
    ''' compressed copy as EditItem's file image. Any failure to close or open shows an error
    ''' instead.
    ''' </summary>
    Private Sub PrepareEditItem(ByVal FileName As String)

        Dim pNewFileName As String = System.IO.Path.GetFileName(FileName)
        ' The copy keeps the source's file name, because Excel's Workbooks collection is looked up
        ' by that name below.
        Dim pTempFileName As String = System.IO.Path.GetTempPath & "Renverex\SYTAREL\" & pNewFileName

        ' The check ignores case; a source already inside this temp subfolder could be the copy
        ' target itself.
        If FileName.ToUpper.IndexOf("\TEMP\RENVEREX\SYTAREL\") <> -1 Then
            ErrorProvider1.SetError(txtName, oAgora.Translate("@FOLDER_NOTTHIS"))
            _IsNameErrorAlreadyReported = True
            Return
        End If

        ' A False result skips the copy and falls through to the open-error message.
        If oExcel.EnsureWorkbookClosed(pNewFileName) Then

            ' Copy workbook to temp directory, Open Workbook, then apply properties to image which adds guids to workbook
            System.IO.File.Copy(FileName, pTempFileName, True)

            ' The copy is opened, not the source, so the source is never modified.
            If oExcel.WorkbookOpen(pTempFileName, False) Then

                Dim pWorkbook As Excel.Workbook
                ' Must take place regardless of create new sheet methodology
                pWorkbook = oExcel.Application.Workbooks(pNewFileName)

                If pWorkbook.HasPassword Then
                    SafeMessage("@WB_PWD_NOSUPP", "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
                    pWorkbook.Close(False)
                    pWorkbook = Nothing
                    ' Collecting after the close lets the runtime release interop references to
                    ' the workbook before its file is deleted.
                    GC.Collect()
                    Try
                        System.IO.File.Delete(pTempFileName)
                    Catch ex As Exception
                    End Try
                    Return
                End If

                ' A guid already on the record is kept, so re-picking a file reuses it.
                If EditItem.Workbook.Guid = "" Then
                    EditItem.Workbook.Guid = oNeedle.GetSerialisedString(Connection.GetDateTime)
                End If

                ' Written into the copy before saving, so the stored image carries the guid that
                ' links it to this record.
                oExcel.WorkbookPropertiesSetValue(pNewFileName, "GvbmBookGuid", EditItem.Workbook.Guid)

                Dim pWorksheets As New List(Of VbmBudgetWorksheet)

                Dim pSheet As Excel.Worksheet
                Dim pBudgetSheet As VbmBudgetWorksheet
                Dim i As Integer
                ' Excel's sheet collection is 1-based. Hidden and very hidden sheets are skipped,
                ' so four sheets with one hidden give three entries.
                For i = 1 To pWorkbook.Worksheets.Count

                    pSheet = pWorkbook.Worksheets(i)
                    If pSheet.Visible = Excel.XlSheetVisibility.xlSheetVisible Then
                        pBudgetSheet = New VbmBudgetWorksheet
                        pBudgetSheet.CodeName = pSheet.CodeName
                        pBudgetSheet.SheetName = pSheet.Name
                        pBudgetSheet.WorkbookGuid = EditItem.Workbook.Guid
                        pWorksheets.Add(pBudgetSheet)
                    End If
                Next

                WorksheetsAll = pWorksheets

                ' Saving before reading the file makes the stored image include the guid property
                ' written above.
                pWorkbook.Save()
                pWorkbook.Saved = True
                pWorkbook.Close(False)
                pWorkbook = Nothing
                GC.Collect()
                EditItem.Workbook.FileImage = QuickCompression.Compress(oNeedle.FileToByteArray(pTempFileName))


                Try
                    System.IO.File.Delete(pTempFileName)
                Catch ex As Exception
                End Try

                EditItem.File.Name = System.IO.Path.GetFileName(FileName)
                ' The record keeps the full file name, while the workbook name goes through
                ' Truncate with 40, the same limit ValidateName applies.
                EditItem.Workbook.Name = oNeedle.String.Truncate(System.IO.Path.GetFileName(FileName), 40, 3)
                Return

            End If

        End If

        ' Reached when the workbook could not be closed or opened.
        SafeMessage(oAgora.Translate("@FILE_OPEN_ERR", FileName), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)

    End Sub

#End Region

#Region " Handle Status Assist "

    ''' <summary>
    ''' Lets the user pick a status. Whatever happens in the Try, including a cancelled lookup, the
    ''' Finally writes the form into EditItem, reloads the list, recomputes the processing status
    ''' and redisplays.
    ''' </summary>
    Private Sub cmdAssistStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistFileStatus.Click


        Try
            ' Get Book Status
            Dim pAllowWorkbookDeletedStatus As Boolean
            Dim pFilter As Int32
            Dim pStatusGuid As String

            Dim pUser As VbmUser = Connection.Filter.CurrentUser

            If oAgora.User.ProfileGrantsAccessTo(pUser.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                pFilter = SecuritySettings.VbmSecuritySettingsStyle.All
            End If

            ' The GeneralStatusCodesManager bit of the user's own permissions becomes the lookup's
            ' second argument.
            pAllowWorkbookDeletedStatus = Not ((pUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GeneralStatusCodesManager) = 0)
            pStatusGuid = Connection.Database.TableHandlers.FileStatus.Lookup(LastStatusGuid, pAllowWorkbookDeletedStatus)

            If pStatusGuid = "" Then
                Return
            End If

            txtFileStatus.Text = oAgora.Translate(Connection.Database.TableHandlers.FileStatus.FindByGuid(pStatusGuid).Name)
            StatusChange()

        Finally
            ' Runs on every path, including the early return when nothing was chosen.
            SynchroniseEditItemFromForm()
            SynchroniseItems()
            EditItem.File.UpdateProcessingStatus(Connection, EditItem.Workbook.Worksheets.Count)
            SynchroniseFormFromEditItem(True)
        End Try

    End Sub

    ''' <summary>
    ''' Accepts a new status name only when it exists and, if it allows transfer, the workbook has
    ''' transfer worksheets; otherwise it shows an error or reverts the text.
    ''' </summary>
    Private Sub StatusChange()

        If txtFileStatus.Text = LastStatusText Then
            Return
        End If

        Dim pFileStatusItem As VbmStatusCodeItem = Connection.Database.TableHandlers.FileStatus.FindByName(txtFileStatus.Text)
        If pFileStatusItem Is Nothing Then
            LastStatusText = ""
            ErrorProvider1.SetError(txtFileStatus, oAgora.Translate("@INVALID_GEN", "@BGT_STATUS", txtFileStatus.Text))
            Return
        End If

        ' Check if its transfer status
        If pFileStatusItem.IsTransferAllowed AndAlso EditItem.Workbook.Worksheets.Count = 0 Then
            ' The box goes back to the last accepted status, and the cached guid stays unchanged.
            SafeMessage(oAgora.Translate("@WS_CNNTCHANGE"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            txtFileStatus.Text = LastStatusText
            Return
        End If

        LastStatusText = txtFileStatus.Text
        LastStatusGuid = pFileStatusItem.Guid

        ErrorProvider1.SetError(txtFileStatus, "")

        ProcessingStatusUpdate()

    End Sub

    ''' <summary>
    ''' Works out the processing status for the pending status without committing it: EditItem's
    ''' status guid is swapped in, used and restored, so only SynchroniseEditItemFromForm changes
    ''' it.
    ''' </summary>
    Private Sub ProcessingStatusUpdate()

        ' If the StatusFile changes then update the ProcessingStatus
        ' ProcessingStatus is an abstraction used to display an easy to understand in words representation of what is happening to files.

        ' Take a clone of the EditItem and give it the LastStatusGuid and pass to UpdateProcessingStatus and then realign
        Dim pStatusGuid As String
        pStatusGuid = EditItem.File.FileStatusGuid
        EditItem.File.FileStatusGuid = LastStatusGuid
        EditItem.UpdateProcessingStatus(Connection)
        EditItem.File.FileStatusGuid = pStatusGuid
        txtProcessingStatus.Text = EditItem.File.ProcessingStatusName

    End Sub

    Private Sub txtFileStatus_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileStatus.LostFocus

        StatusChange()

    End Sub

#End Region

#Region " Worksheet Selection "

    ''' <summary>
    ''' Opens the transfer-worksheet picker for the attached workbook. It needs a file image and at
    ''' least one sheet, and the profile's transfer name is passed to the handler.
    ''' </summary>
    Public Sub LookupTransferWorksheet()

        If EditItem.Workbook.FileImage Is Nothing Then
            SafeMessage(oAgora.Translate("@WB_LOADNONE"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            Return
        End If

        If WorksheetsAll.Count = 0 Then
            SafeMessage(oAgora.Translate("@WS_AVAILNOSEL"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            Return
        End If

        ' Could be many worksheets
        frmWorksheetLookup = New LookupPanel
        frmWorksheetLookup.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Worksheet Transfer", IconManager.IconStyle.Dialog)

        Dim defaultname As String
        ' With no resolved profile the default transfer name is empty.
        Dim profile As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(Me.LastProfileGuid)
        defaultname = ""
        If Not profile Is Nothing Then
            defaultname = profile.TransferName
        End If
        LookupHandler = New LookupHandlerWorksheet(frmWorksheetLookup, Me._ConnectionIndex, EditItem.Workbook.Worksheets, WorksheetsAll, defaultname)
        oNeedle.WindowMetrics.LoadToForm(frmWorksheetLookup, _LookupWindowMetrics)
        frmWorksheetLookup.Panel1.Controls.Add(LookupHandler.Panel)
        LookupHandler.Panel.Top = 0
        LookupHandler.Panel.Left = 0
        LookupHandler.Panel.Width = frmWorksheetLookup.Panel1.Width
        LookupHandler.Panel.Anchor = AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Top
        ' The dialog grows with the handler's panel: an 83-pixel panel gives the noted 214 and 87
        ' defaults.
        frmWorksheetLookup.Height = LookupHandler.Panel.Height + 131       '214 default
        frmWorksheetLookup.Panel1.Height = LookupHandler.Panel.Height + 4  '87 default

        frmWorksheetLookup.Text = oAgora.Translate("@WS_TRNSFERLKUP")
        frmWorksheetLookup.Label1.Text = oAgora.Translate("@WS_TRNSFERMESS")
        frmWorksheetLookup.MinimumSize = New Size(396, 214)

        frmWorksheetLookup.ShowDialog()

        ' The handler's result was already copied into EditItem by the ProcessData handler, so
        ' only the list and processing status are redrawn here.
        If frmWorksheetLookup.IsResultValid Then
            SynchroniseFormFromEditItemTransfer(True)
            ProcessingStatusUpdate()
        End If

    End Sub

    Private Sub cmdAssistTransferWorksheets_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistTransferWorksheets.Click

        LookupTransferWorksheet()

    End Sub

    Private WithEvents frmWorksheetLookup As LookupPanel
    Private LookupHandler As LookupHandlerWorksheet
    Private WorksheetsAll As List(Of VbmBudgetWorksheet)

    Private Sub frmWorksheetLookup_HelpClick() Handles frmWorksheetLookup.HelpClick
        oAgora.HelpDisplay("SYTAREL:WorkbookManager")
    End Sub

    ''' <summary>
    ''' Saves the picker's window metrics, then takes the chosen worksheets. A validation failure
    ''' sets Cancel and leaves EditItem untouched.
    ''' </summary>
    Private Sub frmWorksheetLookup_ProcessData(ByRef Cancel As Boolean) Handles frmWorksheetLookup.ProcessData
        oNeedle.WindowMetrics.SaveFromForm(frmWorksheetLookup, _LookupWindowMetrics)
        If Not LookupHandler.ValidateForm Then
            Cancel = True
            Return
        End If
        EditItem.Workbook.Worksheets = LookupHandler.GetData()
    End Sub

    ''' <summary>
    ''' Reads the sheets of the workbook held by EditItem. A Nothing result gives an empty list and
    ''' skips matching.
    ''' </summary>
    Private Sub SynchroniseWorksheetsForEditItem()

        ' Fill Form from EditItem Values
        WorksheetsAll = oExcel.GetWorkSheetNames(EditItem, True)
        If WorksheetsAll Is Nothing Then
            WorksheetsAll = New List(Of VbmBudgetWorksheet)
            Return
        End If
        SynchroniseWorksheetsForEditItemHelper(WorksheetsAll)

    End Sub

    ''' <summary>
    ''' Matches each saved transfer worksheet to a current sheet by code name and copies the current
    ''' sheet name, so a sheet renamed in Excel keeps its transfer settings. The source list must
    ''' hold at least one sheet.
    ''' </summary>
    Private Sub SynchroniseWorksheetsForEditItemHelper(ByVal SourceWorksheets As List(Of VbmBudgetWorksheet))

        ' The first source sheet takes the workbook guid and is also the instance
        ' FindItemByCodeName is called on.
        SourceWorksheets(0).WorkbookGuid = EditItem.Workbook.Guid
        ' Fill Form from EditItem Values
        Dim pCandidateWorksheet As VbmBudgetWorksheet
        Dim pFoundWorksheet As VbmBudgetWorksheet
        Dim pWorksheet As VbmBudgetWorksheet = SourceWorksheets(0)
        Dim i As Integer
        For i = 0 To EditItem.Workbook.Worksheets.Count - 1
            pCandidateWorksheet = EditItem.Workbook.Worksheets(i)
            pFoundWorksheet = pWorksheet.FindItemByCodeName(SourceWorksheets, pCandidateWorksheet.CodeName)
            If Not pFoundWorksheet Is Nothing Then
                pCandidateWorksheet.SheetName = pFoundWorksheet.SheetName
                EditItem.Workbook.Worksheets(i).TransferFileName = pCandidateWorksheet.TransferFileName
            End If
        Next

    End Sub

#End Region

    Private Sub cmdAssistDispatchFilePath_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistDispatchFilePath.Click

        ' Locate the dispatch folder
        Dim pLookup As New FolderBrowserDialog
        With pLookup
            .Description = oAgora.Translate("@SELECT_PLS3%", "@FILEPATH")
            .ShowNewFolderButton = True
            ' The browser starts at the current path; a cancel leaves the box as it was.
            .SelectedPath = txtDispatchFilePath.Text
            If .ShowDialog <> Windows.Forms.DialogResult.OK Then
                Return
            End If
            txtDispatchFilePath.Text = .SelectedPath
        End With

        ValidateDispatchFilePath()

    End Sub

#Region " Handle Contact "

    Private Sub cmdAssistContact_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistContact.Click


        Dim pContactGuid As String
        pContactGuid = Connection.Database.TableHandlers.Contact.Lookup(LastContactGuid)
        If pContactGuid = "" Then
            Return
        End If
        txtContact.Text = Connection.Database.TableHandlers.Contact.FindByGuid(pContactGuid).DisplayName
        ContactChange()

    End Sub

    Private Sub ContactChange()

        ' In case RETURN has been pressed
        ' and LostFocus has not been Activated

        If txtContact.Text = LastContactText Then
            Exit Sub
        End If

        ' The cached text is updated before the lookup, so a repeat call with the same unknown
        ' name does nothing.
        LastContactText = txtContact.Text
        Dim pContactItem As VbmContact = Connection.Database.TableHandlers.Contact.FindByName(txtContact.Text)
        If pContactItem Is Nothing Then
            LastContactGuid = ""
        Else
            LastContactGuid = pContactItem.Guid
            ErrorProvider1.SetError(txtContact, "")
        End If

    End Sub

    Private Sub txtContact_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtContact.LostFocus

        ContactChange()

    End Sub

#End Region

#Region "Handle edit of collection"

    ''' <summary>
    ''' Shows the workbook selected in the console tree, first offering to save the current record
    ''' once the form is initialised; a cancel keeps the current record.
    ''' </summary>
    Public Sub EditCurrent()

        Dim pConsoleTreeItem As ConsoleTreeItem
        Dim pEventData As New RecordSelector.EventArgs

        If _IsInitialised Then
            Activate()
            SaveCurrentRecord(pEventData)
            If pEventData.Cancel Then
                Return
            End If
        End If

        Try
            pConsoleTreeItem = oConsole.GetSelectedNode.ConsoleTreeItemGet
            Dim TargetIndex As Int32

            If TypeOf pConsoleTreeItem Is TreeItemFileWorkbook Then
                ' The position is searched by the workbook guid from the selected tree item.
                TargetIndex = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindIndexByFileGuid(_Item, CType(pConsoleTreeItem, TreeItemFileWorkbook).Item.Workbook.Guid)
                ' A workbook not in the list opens record 1: -1 becomes 0 and then 1, and position
                ' 2 opens record 3.
                If TargetIndex = -1 Then TargetIndex = 0
                TargetIndex += 1
            Else
                ' Not targeting any workbook
                TargetIndex = 1
            End If
            RecordCurrentChange(TargetIndex)
        Catch
            ' When the tree cannot be read, an empty list opens a new record and otherwise record
            ' 1 opens.
            If _Item.Count = 0 Then
                RecordCurrentChange(0)
            Else
                RecordCurrentChange(1)
            End If
        End Try
        Synchronise()

    End Sub

#End Region

    ''' <summary>
    ''' For a new record, turns the typed name into a workbook file. A name with no existing file
    ''' creates a new workbook through oExcel, and the result then goes through PrepareEditItem and
    ''' validation.
    ''' </summary>
    Private Sub txtName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Leave

        Try
            ' Reset each time; set only when this call creates a new workbook.
            mAutoCreate = False

            'convert the user name into a filename
            _IsNameErrorAlreadyReported = False
            If txtName.Text = "" Then Return

            ' Same extension rule as ValidateName: "Budget" becomes "Budget.xls".
            If Not txtName.Text.ToUpper.EndsWith(".XLS") And Not txtName.Text.ToUpper.EndsWith(".XLSX") And Not txtName.Text.ToUpper.EndsWith(".XLSM") And Not txtName.Text.ToUpper.EndsWith(".XLSB") Then
                txtName.Text &= ".xls"
            End If

            If rcsRecordIndex.DisplayMode = DisplayModes.IsNew Then

                Try
                    If EditItem.Workbook.FileImage Is Nothing Then
                        ' File.Exists resolves a bare name against the current directory.
                        If Not IO.File.Exists(txtName.Text) Then
                            'No file with a name that has been supplied so auto create a workbook
                            mAutoCreate = True
                            ' An empty result means creation failed, so the name is cleared and
                            ' the user told.
                            Dim newname As String = oExcel.CreateNewWorkbook(Connection, LastProfileGuid, txtName.Text)
                            If newname = "" Then
                                SafeMessage(oAgora.Translate("@WB_MUSTCREATE"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
                                txtName.Text = ""

                                Exit Sub
                            End If
                            txtName.Text = newname
                        End If
                    ElseIf IO.Path.GetDirectoryName(txtName.Text) = "" Then
                        ' With a file already attached, a bare file name is taken as a rename and
                        ' not re-read.
                        Return
                    End If
                Catch ex As Exception
                    ' Any exception becomes an error on the name box, and the flag keeps
                    ' ValidateName from overwriting it once.
                    ErrorProvider1.SetError(txtName, oAgora.Translate("@INVALID_GEN", "@FILENAME", txtName.Text) & vbCrLf & ex.Message)
                    _IsNameErrorAlreadyReported = True
                    Return
                End Try

                PrepareEditItem(txtName.Text)
                ' The name box shows the name without its extension; ValidateName appends ".xls"
                ' again later if none is present.
                txtName.Text = System.IO.Path.GetFileNameWithoutExtension(txtName.Text)
                SynchroniseFormFromEditItem(True)
                ValidateForm()

            End If
        Finally
            ' Set last, after the text changes above have fired TextChanged, so Validating sees
            ' the Leave work as done.
            _IsLeaveEventHandled = True
        End Try

    End Sub

#Region "Refresh Section"

    ''' <summary>
    ''' Reloads the list while keeping unsaved edits. It follows the workbook to its new position,
    ''' or switches to New when the workbook is gone, and takes a status changed elsewhere.
    ''' </summary>
    Public Sub RefreshData()

        If _IsIgnoreEvents Then
            Return
        End If

        SynchroniseItems()

        ' A new record has nothing stored to follow, so only the list is reloaded.
        If rcsRecordIndex.DisplayMode = DisplayModes.IsNew Then
            Return
        End If

        SynchroniseEditItemFromForm()
        ' The snapshot holds the form's current values and is restored after the redisplay below.
        Dim pEditItem As VbmBudgetFileItemHelperWorkbook = EditItem.Clone()

        Dim i As Integer = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindIndexByFileGuid(_Item, EditItem.Workbook.Guid)

        If i = -1 Then
            ' Prompts a save if necessary
            Try
                _IsIgnoreEvents = True
                ' Events are ignored here, so the NewClick handler returns early and no save
                ' prompt appears.
                rcsRecordIndex.DoNewClick()
            Finally
                _IsIgnoreEvents = False
            End Try
        ElseIf i + 1 <> _RecordCurrent Then
            ' A workbook selected again via the treeview
            RecordCurrentChange(i + 1)
        End If

        ' A status changed in the database replaces the snapshot's status when it still exists;
        ' otherwise the cached status guid is cleared.
        If i <> -1 AndAlso pEditItem.File.FileStatusGuid <> _Item(i).File.FileStatusGuid Then
            Dim pFileStatusItem As VbmStatusCodeItem = Connection.Database.TableHandlers.FileStatus.FindByGuid(_Item(i).File.FileStatusGuid)
            If pFileStatusItem Is Nothing Then
                LastStatusGuid = ""
            Else
                LastStatusGuid = _Item(i).File.FileStatusGuid
                pEditItem.File.FileStatusGuid = LastStatusGuid
            End If
        End If

        Synchronise()

        ' Reload from EditItem
        EditItem = pEditItem
        ' Restoring the snapshot after Synchronise keeps the user's edits on screen, not the
        ' reloaded values.
        SynchroniseFormFromEditItem(True)
        Activate()

    End Sub

#End Region

    ''' <summary>
    ''' Any edit, including text set in code, drops the cached guid, so the group is found again by
    ''' name.
    ''' </summary>
    Private Sub txtBudgetGroup_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBudgetGroup.TextChanged
        LastBudgetGroupGuid = ""
    End Sub

#Region " Defaults "

    ''' <summary>
    ''' Setting it returns the form to normal style. It starts a new record at once only when
    ''' EditItem exists and the value is True; before loading, DefaultValueSet does it.
    ''' </summary>
    Public Property IsNew() As Boolean
        Get
            Return _DefaultIsNew
        End Get
        Set(ByVal Value As Boolean)
            _Style = FormStyle.Normal
            _DefaultIsNew = Value
            If EditItem Is Nothing Then
                Return
            End If
            If Not _DefaultIsNew Then
                Return
            End If

            rcsRecordIndex.DoNewClick()
        End Set
    End Property

    Public Property BudgetGroupGuid() As String
        Get
            Return _DefaultBudgetGroupGuid
        End Get
        Set(ByVal Value As String)
            ' Before loading, the value is only stored; DefaultValueSet applies it during
            ' Form_Load.
            _DefaultBudgetGroupGuid = Value
            If EditItem Is Nothing Then
                Return
            End If
            DefaultValueSet()
        End Set
    End Property
    Private _DefaultIsNew As Boolean
    Private _DefaultBudgetGroupGuid As String
    Private mAutoCreate As Boolean
    ''' <summary>
    ''' Applies values set before loading: a new record, a passed workbook, or a default budget
    ''' group with its derived defaults.
    ''' </summary>
    Private Sub DefaultValueSet()

        If _DefaultIsNew Then
            ' The selector's New and the NewClick handler are both called, so the blank record is
            ' set up whether or not the selector raises NewClick.
            rcsRecordIndex.DoNewClick()
            rcsRecordIndex_NewClick()
        End If


        ' The passed workbook guid is turned into a file guid and a list position; -1 becomes
        ' record 1, as does any failure.
        If _DefaultWorkbookGuid <> "" Then
            Dim pFileGuid As String
            Dim i As Int32
            Try
                pFileGuid = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(_DefaultWorkbookGuid).File.FileGuid
                i = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindIndexByFileGuid(_Item, pFileGuid)
                If i = -1 Then i = 0
                RecordCurrentChange(i + 1)
            Catch
                ' No record found
                RecordCurrentChange(1)
            End Try
            Synchronise()
        End If

        If _DefaultBudgetGroupGuid <> "" Then
            ' Setting the text clears the cached guid through TextChanged, so the guid is set
            ' again on the next line.
            txtBudgetGroup.Text = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(_DefaultBudgetGroupGuid).Name
            LastBudgetGroupGuid = _DefaultBudgetGroupGuid
            ' In passed-guid mode the cached text matches the box, so BudgetGroupChange skips
            ' filling defaults and only validates.
            If _Style = FormStyle.PassedGuidMode Then
                LastBudgetGroupText = txtBudgetGroup.Text
            End If
            BudgetGroupChange()
            SynchroniseEditItemFromForm()
            SynchroniseFormFromEditItem(True)
        End If

        ' The user-defined field object is rebuilt from whatever EditItem holds after the
        ' defaults.
        udfValues.Object = New SytarelBudgetObject(EditItem)

    End Sub

#End Region

#Region " Notes Sheet Handlers "

    ''' <summary>
    ''' ValidateNotes re-finds the chosen sheet by name and keeps a clone of it.
    ''' </summary>
    Private Sub cmdAssistNotesWorksheet_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAssistNotesWorksheet.Click

        LookupNotesWorksheet()
        ValidateNotes()

    End Sub

    ''' <summary>
    ''' Shows the sheets of WorksheetsAll and returns the chosen one. Cancel, or any error while
    ''' showing the list, returns Nothing.
    ''' </summary>
    Private Function LookupNotesWorksheetHelper() As VbmBudgetWorksheet

        Try

            Dim pLookupData As New DetailBasic
            GetLookupDataNotes(pLookupData)

            pLookupData.Text = oAgora.Translate("@BGT_NOTESHEET")
            pLookupData.ColumnHeader(0).Text = oAgora.Translate("@NAME")

            Using pLookup As New LookupBasic(pLookupData)
                pLookup.ShowDialog()
                If Not pLookup.IsResultValid Then
                    Return Nothing
                End If
                ' The Tag is the row's index into WorksheetsAll, set by GetLookupDataNotes.
                Return WorksheetsAll(CInt(pLookup.lvItem.SelectedItems(0).Tag))
            End Using

        Catch

        End Try
        Return Nothing

    End Function

    ''' <summary>
    ''' Needs an attached file and at least one sheet. A chosen sheet sets the box text and the
    ''' workbook's notes code name.
    ''' </summary>
    Public Sub LookupNotesWorksheet()

        If EditItem.Workbook.FileImage Is Nothing Then
            SafeMessage(oAgora.Translate("@WB_LOADNONE"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            Return
        End If

        If WorksheetsAll.Count = 0 Then
            SafeMessage(oAgora.Translate("@WS_AVAILNOSEL"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            Return
        End If


        Dim pValue As VbmBudgetWorksheet = LookupNotesWorksheetHelper()
        If pValue Is Nothing Then
            Return
        End If

        _NotesSheet = pValue
        EditItem.Workbook.NotesWorksheet = _NotesSheet.CodeName
        txtNotesWorksheet.Text = _NotesSheet.SheetName

    End Sub

#End Region

#Region "Lookup overrides"


#Region "Control items"

    ''' <summary>
    ''' Stored records in list order; RecordCurrentChange indexes it with _RecordCurrent - 1.
    ''' </summary>
    Private _Item As List(Of VbmBudgetFileItemHelperWorkbook)
    Private _Style As FormStyle
    ''' <summary>
    ''' Every reload also resets the selector's record count to match.
    ''' </summary>
    Private Sub SynchroniseItems()
        _Item = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindListForManager()
        rcsRecordIndex.RecordCount = _Item.Count
    End Sub
    Private _PassedGuids As List(Of String)

    ' Lookup function 

    Private _DefaultWorkbookGuid As String

    ''' <summary>
    ''' Setting a list switches to passed-guid mode with its first guid as the workbook to show,
    ''' clearing the default budget group and new-record defaults. Nothing resets to normal with an
    ''' empty list.
    ''' </summary>
    Public Property Guids() As List(Of String)
        Get
            Return _PassedGuids
        End Get
        Set(ByVal Value As List(Of String))

            If Value Is Nothing Then
                _PassedGuids = New List(Of String)
                _Style = FormStyle.Normal
                Return
            End If

            _PassedGuids = Value
            _DefaultBudgetGroupGuid = ""
            _DefaultIsNew = False

            ' Only the first guid picks a record; later entries only stay in the list.
            _DefaultWorkbookGuid = _PassedGuids(0)

            _Style = FormStyle.PassedGuidMode

        End Set
    End Property

    ''' <summary>
    ''' PassedGuidMode shows one chosen workbook with navigation, New, Delete and budget group
    ''' editing turned off.
    ''' </summary>
    Private Enum FormStyle
        Normal
        PassedGuidMode
    End Enum

#End Region

#End Region

#Region "Instance handling"

    ''' <summary>
    ''' Set by GetForm and cleared by Form_Closed.
    ''' </summary>
    Private Shared _Instance As WorkbookManager

#End Region

    ''' <summary>
    ''' The rows of the lookup dialog: the workbook's worksheets, tagged with their position in WorksheetsAll.
    ''' </summary>
    Private Sub GetLookupDataNotes(ByRef Detail As DetailBasic)
        ' Row captions are the sheet names and tags count from zero: three sheets give tags 0, 1
        ' and 2.
        LookupDataFill(Detail, WorksheetsAll.ConvertAll(Function(i) i.SheetName), Enumerable.Range(0, WorksheetsAll.Count).ToList, Nothing)
    End Sub


End Class
