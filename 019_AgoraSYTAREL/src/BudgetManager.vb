' Dialog for browsing, adding, editing and deleting the budgets of one tree connection.
' SynchroniseItems loads the budget list into _Item, and the record selector moves through it by a
' 1-based position, where 0 stands for an unsaved new budget. The shown record is a clone held in
' EditItem: SynchroniseFormFromEditItem fills the controls from it and SynchroniseEditItemFromForm
' copies them back. Before any move, goto, close or external edit request, SaveCurrentRecord
' compares the form with the stored record and then prompts, validates and saves inside a Fenteno
' transaction. _IsIgnoreEvents stays raised during programmatic changes so selector events do not
' start a save again.
Option Explicit On
Option Strict On
Imports Agora.SYTAREL.SytarelMain
Imports Agora.Engine.Engine
Imports Agora.Engine.DELETE_ACTIONS
Imports Agora.Needle
Imports Agora.Needle.Lookup
Imports Agora.Needle.RecordSelector
Imports System.ComponentModel
Imports Agora.Console


Public Class BudgetManager : Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' Only the index is stored; the Connection property looks the connection up again in
        ' SytarelMain.ConnectionData on every access.
        _ConnectionIndex = ConnectionIndex
    End Sub

    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' 1-based position in _Item of the shown budget, so 3 means _Item(2); 0 means a new, unsaved
    ''' budget.
    ''' </summary>
    Private _RecordCurrent As Integer
    Private _SuperFieldIndex As Integer

    ''' <summary>
    ''' Working copy of the shown budget, cloned from _Item, so form edits never touch the loaded
    ''' list until a save reloads it.
    ''' </summary>
    Private EditItem As VbmBudgetItem

    ''' <summary>
    ''' Text last resolved in the profile box and the guid it matched. ProfileChange repeats the
    ''' lookup only when the text differs. An unknown name leaves the guid empty. The guid, not the
    ''' text, is what gets written to EditItem.
    ''' </summary>
    Private LastProfileText As String
    Private LastProfileGuid As String
    ''' <summary>
    ''' Text and guid for the contact box, kept the same way as the profile pair and updated by
    ''' ContactChange.
    ''' </summary>
    Private LastContactText As String
    Private LastContactGuid As String
    ''' <summary>
    ''' Version as loaded or last saved. ValidateVersion and SaveCurrentRecordHelperSave compare the
    ''' edited version against it to detect a step down.
    ''' </summary>
    Private CurrentVersion As Integer
    Private IsIgnoreEvents As Boolean
    Private _WindowMetrics As Needle.WindowMetricDetail

    Private _ParentBarContextMenu As System.Windows.Forms.ContextMenuStrip
    Private _ParentBarContextMenuImages As System.Windows.Forms.ImageList

    Private BarItemClose As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BarItemHelp As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Set by GetForm and cleared in Form_Closed.
    ''' </summary>
    Shared _Instance As BudgetManager
    ''' <summary>
    ''' Once set, Finish returns True at once, so the form closes without a save prompt, and record
    ''' changes are cancelled.
    ''' </summary>
    Private _IsAborting As Boolean
    Private _IsInitialised As Boolean
    ''' <summary>
    ''' Raised while the form changes records or data itself, so selector handlers and
    ''' SaveCurrentRecord return early instead of re-entering.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean

    ' UI (RO)
    Private _IsSaveInProgressNewRecord As Boolean

    ' UI (WO)
    Private _DefaultIsNew As Boolean

    ' Data
    Private _Item As List(Of VbmBudgetItem)

#Region " Event Actions "

    ''' <summary>
    ''' Builds a new form on every call and replaces the shared reference; an earlier instance is
    ''' not reused.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As BudgetManager
        _Instance = New BudgetManager(ConnectionIndex)
        Return _Instance
    End Function

    ''' <summary>
    ''' The flag is set before Close so that Form_Closing's call to Finish skips saving and does not
    ''' cancel the close.
    ''' </summary>
    Public Sub Abort()
        _IsAborting = True
        Me.Close()
    End Sub

    ''' <summary>
    ''' Closing is cancelled when Finish reports that saving set Cancel, for example when the user
    ''' picks Cancel at the prompt or validation fails.
    ''' </summary>
    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        e.Cancel = Not Finish()
    End Sub

    ''' <summary>
    ''' Tells the connection's controller the form is gone, clears the shared instance and disposes
    ''' the form.
    ''' </summary>
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Connection.FormControllers.BudgetManager.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub

#End Region

#Region " Properties "

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

#End Region

#Region " UI Events "
    ''' <summary>
    ''' Order matters: InitialiseForm loads _Item and picks the record, Synchronise shows it, and
    ''' DefaultValueSet may then replace it with a blank new budget and binds udfValues.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialiseForm()
        Synchronise()
        DefaultValueSet()
    End Sub

    ''' <summary>
    ''' Height stays fixed at MinimumSize.Height unless the form is maximised; only the width can be
    ''' resized.
    ''' </summary>
    Private Sub Form_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Maximized Then Exit Sub
        If Me.Height <> Me.MinimumSize.Height Then Me.Height = Me.MinimumSize.Height
    End Sub

#End Region


    Private Sub InitialiseForm()
        oAgora.FormTranslate(Me)
        lblDispatchFilePath.Text = oAgora.Translate("@DISPATCH%", "@FILEPATH")
        cmdAction.Text = oAgora.Translate("@ACTION_APPLY &A")
        udfValues.Initialise(_ConnectionIndex)
        ' The list must be loaded before the count check below and before FindIndexByGuid searches
        ' it.
        SynchroniseItems()


        ' With no budgets, the form opens on a new record.
        If _Item.Count = 0 Then
            RecordCurrentChange(0)
        Else
            ' Opens on the budget matching the selected console node: a budget node by its own
            ' guid, a group or workbook node through oBGT(Connection).Guid. FindIndexByGuid gives
            ' a 0-based index, so +1 turns it into a record number. A -1 result is not mapped
            ' here, so it gives 0, the new-record state. Other styles give record 1, and any
            ' exception, such as no node being selected, also lands on record 1.
            Try
                Dim oBGT As New SytarelBudgetObject(SytarelMain.oConsole.GetSelectedNode().ConsoleTreeItemGet)
                Dim Result As Integer
                Select Case oBGT.Style
                    Case VbmBudgetObjectStyle.Budget
                        Result = Connection.Database.TableHandlers.Budget.FindIndexByGuid(_Item, oBGT.Guid)
                    Case VbmBudgetObjectStyle.Group, VbmBudgetObjectStyle.Workbook
                        Result = Connection.Database.TableHandlers.Budget.FindIndexByGuid(_Item, oBGT(Connection).Guid)
                    Case Else
                        Result = 0
                End Select

                RecordCurrentChange(Result + 1)
            Catch
                RecordCurrentChange(1)
            End Try
        End If

        ' Initial command rights come from the user's global permissions only.
        ' SynchroniseFormFromEditItem recomputes Delete and Save from per-budget rights. Delete is
        ' off while the list is empty.
        Dim oUser As VbmUser = Connection.Filter.CurrentUser
        With rcsRecordIndex
            .IsAllowCommandNew = ((oUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetEdit) <> 0)
            .IsAllowCommandSave = ((oUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetEdit) <> 0)
            .IsAllowCommandDelete = ((oUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetDelete) <> 0) And _Item.Count <> 0
            .Refresh()
        End With

        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

        ' Versions above 20000 cannot be entered.
        tbnVersion.MaximumValue = 20000
        InitialisePopupAction()
        ' From here on, EditCurrent saves the shown record before switching.
        _IsInitialised = True
    End Sub

    ''' <summary>
    ''' Refreshes the icon, the title with the connection text and the selector position, then
    ''' refills the fields from EditItem.
    ''' </summary>
    Private Sub Synchronise()

        Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Manage Budgets", Agora.Needle.IconManager.IconStyle.Form)
        Text = oAgora.Translate("@BUDGET_MANAGE") & " [" & Connection.Text & "]"

        rcsRecordIndex.RecordCurrent = _RecordCurrent
        ' Record 0 is shown with the selector in new mode.
        If _RecordCurrent = 0 Then
            rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew

        End If
        SynchroniseFormFromEditItem(True)
    End Sub

    ''' <summary>
    ''' Enabled asks for editable fields, but the permission checks below can still turn it off.
    ''' </summary>
    Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)
        IsIgnoreEvents = True
        Dim oUser As VbmUser = Connection.Filter.CurrentUser
        ' Per-budget rights come from the BudgetUser row for this user and budget. With no row the
        ' value stays 0, so edit, delete and version rights are off. The generic super-user
        ' profile overrides this with All.
        Dim oBudgetUser As VbmBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(oUser.UserId, EditItem.Guid)

        Dim BudgetPermissions As Integer
        If Not oBudgetUser Is Nothing Then BudgetPermissions = oBudgetUser.Permissions
        If oAgora.User.ProfileGrantsAccessTo(oUser.UserName, Agora.Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
            BudgetPermissions = SecuritySettings.VbmSecuritySettingsStyle.All
        End If

        ' A new record needs the user's global BudgetAdd right; an existing one needs BudgetEdit
        ' on that budget. A user with BudgetAdd but no BudgetUser row can fill in a new budget,
        ' yet sees existing ones read-only.
        If Enabled Then
            If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew And _IsSaveInProgressNewRecord = False Then
                Enabled = (oUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetAdd) <> 0
            Else
                Enabled = (BudgetPermissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetEdit) <> 0
            End If
        End If

        Try
            With rcsRecordIndex
                ' In demo mode, New is disabled once two or more budgets exist.
                If IsDemoMode And _Item.Count >= 2 Then
                    .IsAllowCommandNew = False
                Else
                    .IsAllowCommandNew = (oUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetAdd) <> 0
                End If

                .IsAllowCommandDelete = ((BudgetPermissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetDelete) <> 0) And _Item.Count <> 0

                .IsAllowCommandSave = Enabled
            End With

            txtName.Text = EditItem.Name
            txtName.Enabled = Enabled


            ' The version field is editable only when the configuration allows version control,
            ' the form is enabled and the budget grants BudgetVersionChange.
            If Connection.FentenoConfiguration.IsVersionControlAllowed Then
                Dim bEnabled As Boolean = False
                If Enabled Then bEnabled = (BudgetPermissions And SecuritySettings.VbmSecuritySettingsStyle.BudgetVersionChange) <> 0
                lblVersion.Enabled = bEnabled
                tbnVersion.Enabled = bEnabled
            Else
                lblVersion.Enabled = False
                tbnVersion.Enabled = False
            End If
            tbnVersion.Text = EditItem.Version.ToString()
            chkIsAudit.Enabled = Enabled
            chkIsAudit.Checked = EditItem.IsAudit

            txtProfile.Enabled = Enabled
            cmdAssistProfile.Enabled = Enabled

            Dim oProfile As VbmProfileItem = Nothing
            ' A failed or empty profile lookup shows a blank box and clears the Last pair, so the
            ' budget would be saved with an empty profile guid.
            Try
                oProfile = Connection.Database.TableHandlers.Profile.FindByGuid(EditItem.ProfileGuid)
            Catch ex As Exception
            End Try
            If oProfile Is Nothing Then
                txtProfile.Text = ""
                LastProfileText = ""
                LastProfileGuid = ""
            Else
                txtProfile.Text = oProfile.Name
                LastProfileText = oProfile.Name
                LastProfileGuid = oProfile.Guid
            End If

            txtContact.Enabled = Enabled
            cmdAssistContact.Enabled = Enabled

            Dim oContact As VbmContact = Nothing
            ' Contact lookup is handled the same way as the profile; a failure leaves the contact
            ' blank.
            Try
                oContact = Connection.Database.TableHandlers.Contact.FindByGuid(EditItem.ContactGuid)
            Catch ex As Exception
            End Try
            If oContact Is Nothing Then
                txtContact.Text = ""
                LastContactText = ""
                LastContactGuid = ""
            Else
                txtContact.Text = oContact.DisplayName
                LastContactText = oContact.DisplayName
                LastContactGuid = oContact.Guid
            End If

            lblDispatchFilePath.Enabled = Enabled
            txtDispatchFilePath.Enabled = Enabled
            txtDispatchFilePath.Text = EditItem.DispatchPath
            cmdAssistDispatchFilePath.Enabled = Enabled

            ' The due date stays editable whatever the permissions.
            lblDateDue.Enabled = True
            dtpDateDue.Enabled = True
            dtpDateDue.Value = EditItem.DateDue

        Catch ex As Exception
        End Try

        IsIgnoreEvents = False
    End Sub

    ''' <summary>
    ''' Profile and contact are taken from the Last guids, not the text boxes, so ProfileChange and
    ''' ContactChange must run first to pick up typed names, as IsEdited does.
    ''' </summary>
    Private Sub SynchroniseEditItemFromForm()
        EditItem.Name = txtName.Text
        EditItem.Version = tbnVersion.IntegerValue
        EditItem.DateDue = dtpDateDue.Value
        EditItem.ProfileGuid = LastProfileGuid
        EditItem.ContactGuid = LastContactGuid
        EditItem.DispatchPath = txtDispatchFilePath.Text
        EditItem.IsAudit = chkIsAudit.Checked
    End Sub

    ''' <summary>
    ''' 0 creates a blank budget and an empty udf object; any other value clones _Item(Value - 1).
    ''' The selector itself is not moved; Synchronise does that. CurrentVersion is reset to the
    ''' loaded version, and earlier error marks are cleared.
    ''' </summary>
    Private Sub RecordCurrentChange(ByVal Value As Integer)
        _RecordCurrent = Value
        If Value = 0 Then
            EditItem = New VbmBudgetItem
            udfValues.Object = New SytarelBudgetObject(Nothing)
        Else
            EditItem = CType(_Item(_RecordCurrent - 1).Clone, VbmBudgetItem)
            udfValues.Object = New SytarelBudgetObject(EditItem)
        End If
        CurrentVersion = EditItem.Version
        SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)
    End Sub

    ''' <summary>
    ''' Every selector action first checks that the display is current; if not, the action is
    ''' cancelled and the form aborts.
    ''' </summary>
    Private Sub rcsRecordIndex_BeforeAnything(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeAnything
        If _IsIgnoreEvents Then Exit Sub
        If Connection.EnsureDisplayIsUpToDate() = False Then
            e.Cancel = True
            Abort()
            Exit Sub
        Else
            Me.Activate()
        End If
    End Sub

    Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeCurrentRecordChange
        ' While aborting the change is cancelled; while events are ignored it passes through
        ' without a save.
        If _IsIgnoreEvents Or _IsAborting Then e.Cancel = _IsAborting : Exit Sub
        SaveCurrentRecord(e)
    End Sub

    Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange
        If _IsIgnoreEvents Then Exit Sub
        RecordCurrentChange(rcsRecordIndex.RecordCurrent)
        Synchronise()
    End Sub

    ''' <summary>
    ''' Only EditItem and the udf object are reset; _RecordCurrent keeps its value until a save or a
    ''' record change.
    ''' </summary>
    Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick
        If _IsIgnoreEvents Then Exit Sub

        txtName.Focus()

        EditItem = New VbmBudgetItem
        udfValues.Object = New SytarelBudgetObject(Nothing)
        SynchroniseFormFromEditItem(True)
        SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)

    End Sub

    ''' <summary>
    ''' Form edits are captured into a clone, then the stored record is reloaded so the delete works
    ''' on saved data. If the delete succeeds, the list is reloaded and the position is taken from
    ''' the selector. If it fails, the clone is restored so unsaved edits reappear. Events stay
    ''' ignored so the selector does not trigger a save meanwhile.
    ''' </summary>
    Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick
        SynchroniseEditItemFromForm()
        Dim oSaveEditItem As VbmBudgetItem
        oSaveEditItem = CType(EditItem.Clone, VbmBudgetItem)

        RecordCurrentChange(_RecordCurrent)
        Synchronise()

        Try
            _IsIgnoreEvents = True
            If BudgetHelper.Delete(Connection, EditItem.Guid) Then
                SynchroniseItems()
                _RecordCurrent = rcsRecordIndex.RecordCurrent
                RecordCurrentChange(_RecordCurrent)
                Synchronise()
            Else
                EditItem = oSaveEditItem
                Synchronise()
            End If
        Finally
            _IsIgnoreEvents = False
        End Try
        Me.Activate()
    End Sub

    ''' <summary>
    ''' After a new budget is saved, _RecordCurrent is set to the list count, which treats the added
    ''' budget as the last entry.
    ''' </summary>
    Private Sub rcsRecordIndex_SaveClick(ByRef e As RecordSelector.EventArgs) Handles rcsRecordIndex.SaveClick
        SaveCurrentRecord(e)
        If e.Cancel = True Then Exit Sub
        If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
            _RecordCurrent = _Item.Count
            CurrentVersion = EditItem.Version
            _IsSaveInProgressNewRecord = True
            Synchronise()
            _IsSaveInProgressNewRecord = False
        End If
    End Sub

    ''' <summary>
    ''' The shown record is saved first; cancelling that leaves the lookup closed.
    ''' </summary>
    Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As DetailBasic) Handles rcsRecordIndex.GotoClick
        Dim oResultEventArgs As RecordSelector.EventArgs
        SaveCurrentRecord(oResultEventArgs)
        If oResultEventArgs.Cancel Then Exit Sub

        Connection.Database.TableHandlers.Budget.GetLookupData(LookupData, False, "")
        ' The lookup list opens with the current budget marked, using its 0-based position.
        If _RecordCurrent <> 0 Then LookupData.Item(_RecordCurrent - 1).IsSelected = True
        LookupData.WindowMetrics.Group = "SYTAREL"
        LookupData.WindowMetrics.KeyId = "wmProfileLookup"
        Using oLookup As New LookupBasic(LookupData)
            oLookup.ShowDialog()
            If oLookup.IsResultValid = False Then Exit Sub
            ' The chosen row's Tag holds its 0-based list index, so +1 gives the record number.
            RecordCurrentChange(CInt(oLookup.lvItem.SelectedItems(0).Tag) + 1)
        End Using
        Synchronise()
        rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsBrowse
    End Sub

    ''' <summary>
    ''' True when the form contents match a blank budget. As a side effect, the form values are
    ''' copied into EditItem.
    ''' </summary>
    Private Function IsEmpty() As Boolean
        Dim oItem As VbmBudgetItem = New VbmBudgetItem
        SynchroniseEditItemFromForm()
        If oItem.Equals(EditItem) Then Return True
    End Function

    ''' <summary>
    ''' For a new record the baseline is a blank budget, otherwise the stored list entry. Typed
    ''' profile and contact names are resolved first so they count. A changed udf value also marks
    ''' the record as edited.
    ''' </summary>
    Private Function IsEdited() As Boolean
        Dim oBudgetItem As VbmBudgetItem
        If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
            oBudgetItem = New VbmBudgetItem
        Else
            oBudgetItem = _Item.Item(_RecordCurrent - 1)
            If oBudgetItem Is Nothing Then Return False
        End If
        ContactChange()
        ProfileChange()
        SynchroniseEditItemFromForm()

        If oBudgetItem.Equals(EditItem) = False Then Return True
        If udfValues.IsEdited Then Return True
    End Function

    ''' <summary>
    ''' Edited with Save: validate and save. Edited with Discard: nothing. Edited with any other
    ''' style: ask Yes/No/Cancel, where Cancel stops the action. Not edited with Save: validate and
    ''' save anyway. Not edited otherwise: a blank new record passes, and anything else is only
    ''' validated, so invalid fields block leaving it.
    ''' </summary>
    Private Sub SaveCurrentRecord(ByRef e As Agora.Needle.RecordSelector.EventArgs)
        If _IsIgnoreEvents Then Exit Sub
        Try
            _IsIgnoreEvents = True
            If IsEdited() Then
                Select Case e.Style
                    Case RecordSelector.EventArgActionStyle.Save
                        SaveCurrentRecordHelperValidateAndSave(e)
                    Case RecordSelector.EventArgActionStyle.Discard
                    Case Else
                        Select Case SafeMessage(oAgora.Translate("@RECORD_SAVECUR"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                            Case DialogResult.Yes
                                SaveCurrentRecordHelperValidateAndSave(e)
                            Case DialogResult.No
                            Case DialogResult.Cancel
                                e.Cancel = True
                        End Select
                End Select
            Else
                Select Case e.Style
                    Case RecordSelector.EventArgActionStyle.Save
                        SaveCurrentRecordHelperValidateAndSave(e)
                    Case Else
                        If (rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew) And IsEmpty() Then Exit Sub
                        SaveCurrentRecordHelperValidateAndCheckToSave(e)
                End Select
            End If

        Finally
            _IsIgnoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Validates without saving; any remaining error cancels the pending action.
    ''' </summary>
    Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As RecordSelector.EventArgs)
        ValidateForm()
        If oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, ProjectDisplayName, False, False) = False Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' A BudgetRestructureInProgress system message exists for the length of the save. The Finally
    ''' block removes all system messages, including when validation fails.
    ''' </summary>
    Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As RecordSelector.EventArgs)
        Try
            Dim oSysM As New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
            Connection.Database.TableHandlers.SystemMessage.Add(oSysM)

            ValidateForm()
            If oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, ProjectDisplayName, False, True) = False Then
                e.Cancel = True
                Exit Sub
            End If

            If SaveCurrentRecordHelperSave() = False Then
                e.Cancel = True
                Exit Sub
            End If

        Finally
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()
        End Try
    End Sub

    ''' <summary>
    ''' Both branches run inside one Fenteno transaction, and every GoTo Rollback undoes all of it.
    ''' A new budget gets the highest DisplayIndex plus one (a maximum of 7 gives 8) and the default
    ''' budget users. An existing budget saves its UDF values first, so they roll back with the
    ''' budget row.
    ''' </summary>
    Private Function SaveCurrentRecordHelperSave() As Boolean
        ' Save Database and Fenteno
        If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then

            ' Budget can span more than one ledger.
            ' Transaction needed here since we are updating both
            ' gmBudget and gmIntl (ledger file)
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            EditItem.DisplayIndex = Connection.Database.TableHandlers.Budget.GetMaxDisplayIndex
            EditItem.DisplayIndex += 1
            If Not Connection.Database.TableHandlers.Budget.Add(EditItem) Then
                GoTo Rollback
            End If
            If Not Connection.Database.TableHandlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Budget, EditItem.Guid, Nothing) Then
                GoTo Rollback
            End If

            oAgora.Fenteno.ConnectionCommit(Connection.Object)

            SynchroniseItems()
            If _RecordCurrent = 0 Then
                RecordCurrentChange(_Item.Count)
                Synchronise()
            End If
            udfValues.Object = New SytarelBudgetObject(EditItem)
        Else
            oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

            If udfValues.SaveValues = False Then
                GoTo Rollback
            End If

            EditItem.DisplayIndex = Connection.Database.TableHandlers.Budget.GetDisplayIndexByGuid(EditItem.Guid)
            Dim _OldEntityGuidList As List(Of String)
            ' Going back to version 1 from a higher version needs confirmation. Cancel restores
            ' the version text and rolls back, including the udf values saved above. OK deletes
            ' the ledger data of the budget's workbook files before the update. For example, 3 to
            ' 1 warns, while 3 to 2 is already rejected by ValidateVersion.
            If EditItem.Version = 1 And EditItem.Version < CurrentVersion Then
                If SafeMessage(oAgora.Translate("@BGT_WARN102"), "", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning, Nothing) = DialogResult.Cancel Then
                    tbnVersion.Text = CurrentVersion.ToString
                    GoTo Rollback
                End If
                _OldEntityGuidList = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindGuidListByBudget(EditItem)
                If Not Connection.GEM.Active.DeleteLedgerData(_OldEntityGuidList) Then
                    GoTo Rollback
                End If
            End If
            If Not Connection.Database.TableHandlers.Budget.Update(EditItem) Then
                GoTo Rollback
            End If
            ' CurrentVersion moves forward only after the update succeeds.
            CurrentVersion = EditItem.Version
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
        End If

        ' By this point the transaction is committed. If the display cannot be brought up to date,
        ' the form aborts and False is returned even though the data was stored.
        If Connection.EnsureDisplayIsUpToDate = False Then Abort() : Return False

        Me.Activate()
        SynchroniseItems()
        Return True

' Reached only through GoTo, after a transaction was begun in either branch.
Rollback:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    ''' <summary>
    ''' The negative padding places the error icon over the right edge inside the text box; the
    ''' version box gets it 2 pixels outside.
    ''' </summary>
    Private Sub InitialiseErrorProvider()
        With ErrorProvider1
            .BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(txtName, ErrorIconAlignment.MiddleRight) : .SetIconPadding(txtName, -18)
            .SetIconAlignment(tbnVersion, ErrorIconAlignment.MiddleRight) : .SetIconPadding(tbnVersion, 2)
            .SetIconAlignment(txtProfile, ErrorIconAlignment.MiddleRight) : .SetIconPadding(txtProfile, -18)
            .SetIconAlignment(txtDispatchFilePath, ErrorIconAlignment.MiddleRight) : .SetIconPadding(txtDispatchFilePath, -18)
            .SetIconAlignment(txtContact, ErrorIconAlignment.MiddleRight) : .SetIconPadding(txtContact, -18)
        End With
    End Sub

    ''' <summary>
    ''' The Validating handlers only set error text and never set e.Cancel, so focus can leave an
    ''' invalid field. Errors block saving later through ValidateFormForContinue.
    ''' </summary>
    Private Sub txtName_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
        ValidateName()
    End Sub

    Private Sub txiVersion_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles tbnVersion.Validating
        ValidateVersion()
    End Sub

    Private Sub txtProfile_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtProfile.Validating
        ValidateProfile()
    End Sub

    Private Sub txtDispatchFilePath_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtDispatchFilePath.Validating
        ValidateDispatchFilePath()
    End Sub

    Private Sub txtContact_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txtContact.Validating
        ValidateContact()
    End Sub

    Private Sub ValidateForm()
        ValidateName()
        ValidateVersion()
        ValidateProfile()
        ValidateDispatchFilePath()
        ValidateContact()
    End Sub

    ''' <summary>
    ''' An empty mandatory name stops with that error. Otherwise the name is compared with every
    ''' other budget without regard to case, so "Sales" clashes with "SALES". The budget's own guid
    ''' is skipped so renaming in place passes.
    ''' </summary>
    Private Sub ValidateName()
        If txtName.Enabled Then If Not oNeedle.FormValidation.ValidateMandatory(txtName, lblName.Text, ErrorProvider1) Then Exit Sub
        For Index As Integer = 0 To _Item.Count - 1
            If EditItem.Guid <> _Item(Index).Guid Then
                If txtName.Text.ToUpper = _Item(Index).Name.ToUpper Then
                    ErrorProvider1.SetError(txtName, oAgora.Translate("@EXISTS_NAM_AL%", "@BGT_BUDGET", txtName.Text))
                    Exit Sub
                End If
            End If
        Next
        ErrorProvider1.SetError(txtName, "")
    End Sub

    ''' <summary>
    ''' Checked only when version control is allowed and the field is enabled. Values below 1 are
    ''' invalid. An existing budget may not step down to a version above 1: with CurrentVersion 5, 3
    ''' is rejected, 1 passes (it is warned about at save), and 6 passes.
    ''' </summary>
    Private Sub ValidateVersion()
        If (Connection.FentenoConfiguration.IsVersionControlAllowed And tbnVersion.Enabled) Then
            If Not oNeedle.FormValidation.ValidateMandatory(tbnVersion, lblVersion.Text, ErrorProvider1) Then Exit Sub
            If tbnVersion.IntegerValue < 1 Then
                ErrorProvider1.SetError(tbnVersion, oAgora.Translate("@INVALID_GEN", "@VALUE", tbnVersion.Text))
                Exit Sub
            End If
            If rcsRecordIndex.DisplayMode <> RecordSelector.DisplayModes.IsNew Then
                If EditItem.Version > 1 And EditItem.Version < CurrentVersion Then
                    ErrorProvider1.SetError(tbnVersion, oAgora.Translate("@BGT_ERR104"))
                    Exit Sub
                End If
            End If
        End If
        ErrorProvider1.SetError(tbnVersion, "")
    End Sub

    ''' <summary>
    ''' An empty profile is allowed; a non-empty one must match an existing profile name.
    ''' </summary>
    Private Sub ValidateProfile()
        If txtProfile.Enabled Then
            If txtProfile.Text <> "" Then
                If Connection.Database.TableHandlers.Profile.FindByName(txtProfile.Text) Is Nothing Then
                    ErrorProvider1.SetError(txtProfile, oAgora.Translate("@INVALID_GEN", "@VALUE", txtProfile.Text))
                    Exit Sub
                End If
            End If
        End If
        ErrorProvider1.SetError(txtProfile, "")
    End Sub

    ''' <summary>
    ''' An empty path is allowed; otherwise the directory must exist when validation runs.
    ''' </summary>
    Private Sub ValidateDispatchFilePath()
        If txtDispatchFilePath.Enabled Then
            If txtDispatchFilePath.Text <> "" Then
                If Not System.IO.Directory.Exists(txtDispatchFilePath.Text) Then
                    ErrorProvider1.SetError(txtDispatchFilePath, oAgora.Translate("@INVALID_GEN", "@FILEPATH", txtDispatchFilePath.Text))
                    Exit Sub
                End If
            End If
        End If
        ErrorProvider1.SetError(txtDispatchFilePath, "")
    End Sub

    Private Sub ValidateContact()
        If txtContact.Enabled Then
            If txtContact.Text <> "" Then
                If Connection.Database.TableHandlers.Contact.FindByName(txtContact.Text) Is Nothing Then
                    ErrorProvider1.SetError(txtContact, oAgora.Translate("@INVALID_GEN", "@VALUE", txtContact.Text))
                    Exit Sub
                End If
            End If
        End If
        ErrorProvider1.SetError(txtContact, "")
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        If _IsIgnoreEvents Then Exit Sub
        If Connection.EnsureDisplayIsUpToDate = False Then Abort() : Exit Sub
        Me.Activate()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Window metrics are saved before the save prompt, so they are kept even when the close is
    ''' then cancelled.
    ''' </summary>
    Private Function Finish() As Boolean
        If _IsAborting Then Return True
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Dim oEventArgs As RecordSelector.EventArgs
        SaveCurrentRecord(oEventArgs)
        Return Not oEventArgs.Cancel
    End Function

    ' Popup button
    Private Sub InitialisePopupAction()
        rcsRecordIndex.GenerateContextMenuStrip(_ParentBarContextMenu, _ParentBarContextMenuImages)
        With BarItemHelp
            .Text = oAgora.Translate("@HELP&")
            _ParentBarContextMenuImages.Images.Add(oNeedle.SystemIcons.ImageList.Images(0))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(BarItemHelp)
        _ParentBarContextMenu.Items.Add(New Windows.Forms.ToolStripSeparator)
        With BarItemClose
            .Text = oAgora.Translate("@CLOSE&")
            AddHandler .Click, AddressOf cmdClose_Click
        End With
        _ParentBarContextMenu.Items.Add(BarItemClose)
    End Sub

    Private Sub cmdAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAction.Click
        If _IsIgnoreEvents Then Exit Sub
        If Connection.EnsureDisplayIsUpToDate = False Then Abort() : Exit Sub
        Me.Activate()
        ' Opens the menu 12 pixels in from the button's right edge and 4 pixels below its middle.
        _ParentBarContextMenu.Show(cmdAction, New System.Drawing.Point(cmdAction.Width - 12, cmdAction.Height \ 2 + 4))
    End Sub

    Private Sub BarItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarItemHelp.Click
        oAgora.HelpDisplay("SYTAREL:BudgetManager")
    End Sub

    ''' <summary>
    ''' The lookup starts at the current profile guid; an empty result means nothing was picked.
    ''' </summary>
    Private Sub cmdAssistProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistProfile.Click
        Dim Guid As String = Connection.Database.TableHandlers.Profile.Lookup(LastProfileGuid)
        If Guid = "" Then Exit Sub
        txtProfile.Text = Connection.Database.TableHandlers.Profile.FindByGuid(Guid).Name
        ProfileChange()
    End Sub

    ''' <summary>
    ''' Looks up only when the text has changed since the last call. An unknown name clears the guid
    ''' but leaves any error mark for ValidateProfile to set.
    ''' </summary>
    Private Sub ProfileChange()
        If txtProfile.Text <> LastProfileText Then
            LastProfileText = txtProfile.Text
            Dim oProfile As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByName(txtProfile.Text)
            If oProfile Is Nothing Then
                LastProfileGuid = ""
            Else
                LastProfileGuid = oProfile.Guid
                ErrorProvider1.SetError(txtProfile, "")
            End If
        End If
    End Sub

    Private Sub txtProfile_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProfile.LostFocus
        ProfileChange()
    End Sub

    Private Sub cmdAssistDispatchFilePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistDispatchFilePath.Click
        ' The browser starts at the current path, and the chosen folder is validated at once.
        Dim oDlg As New windows.forms.FolderBrowserDialog
        With oDlg
            .Description = oAgora.Translate("@SELECT_PLS3%", "@DEF_FILE_PATH")
            .ShowNewFolderButton = True
            .SelectedPath = txtDispatchFilePath.Text
        End With

        If oDlg.ShowDialog <> DialogResult.OK Then
            Exit Sub
        End If
        txtDispatchFilePath.Text = oDlg.SelectedPath
        ValidateDispatchFilePath()
    End Sub

    Private Sub cmdAssistContact_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistContact.Click

        Dim Guid As String = Connection.Database.TableHandlers.Contact.Lookup(LastContactGuid)
        If Guid = "" Then Exit Sub

        txtContact.Text = Connection.Database.TableHandlers.Contact.FindByGuid(Guid).DisplayName
        ContactChange()
    End Sub

    ''' <summary>
    ''' Works like ProfileChange but for contacts, matching on name.
    ''' </summary>
    Private Sub ContactChange()
        If txtContact.Text <> LastContactText Then
            LastContactText = txtContact.Text
            Dim oContact As VbmContact = Connection.Database.TableHandlers.Contact.FindByName(txtContact.Text)
            If oContact Is Nothing Then
                LastContactGuid = ""
            Else
                LastContactGuid = oContact.Guid
                ErrorProvider1.SetError(txtContact, "")
            End If
        End If
    End Sub

    Private Sub txtContact_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtContact.LostFocus
        ContactChange()
    End Sub

    ''' <summary>
    ''' Entry point for showing the budget selected in the tree. If the form is already set up, the
    ''' shown record is saved first, and Cancel stops the switch. A budget that is not found maps -1
    ''' to 0 and so shows record 1. A non-budget node shows record 1, and any exception shows record
    ''' 1 or, with an empty list, a new record.
    ''' </summary>
    Public Sub EditCurrent()
        If _IsInitialised Then
            Me.Activate()
            Dim oResultEventArgs As RecordSelector.EventArgs
            SaveCurrentRecord(oResultEventArgs)
            If oResultEventArgs.Cancel Then Exit Sub
        End If

        Try
            Dim oTreeItem As ConsoleTreeItem = oConsole.GetSelectedNode().ConsoleTreeItemGet
            If TypeOf oTreeItem Is TreeItemBudget Then
                Dim Result As Integer = Connection.Database.TableHandlers.Budget.FindIndexByGuid(_Item, CType(oTreeItem, TreeItemBudget).Guid)
                If Result = -1 Then Result = 0
                RecordCurrentChange(Result + 1)
            Else
                RecordCurrentChange(1)
            End If
        Catch
            If _Item.Count = 0 Then RecordCurrentChange(0) Else RecordCurrentChange(1)
        End Try
        Synchronise()
    End Sub

    ''' <summary>
    ''' Reloads the list after outside changes while keeping unsaved edits. A new record only gets
    ''' the new count. Otherwise the edits are snapshotted; if the budget is gone the selector
    ''' switches to new mode, and if it has moved the position follows it (a budget now at index 1
    ''' becomes record 2). Finally the snapshot is put back on the form.
    ''' </summary>
    Public Sub RefreshData()
        If _IsIgnoreEvents Then Exit Sub
        SynchroniseItems()
        If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then Exit Sub

        SynchroniseEditItemFromForm()
        Dim oSaveEditItem As VbmBudgetItem
        oSaveEditItem = CType(EditItem.Clone, VbmBudgetItem)

        Dim Result As Integer = Connection.Database.TableHandlers.Budget.FindIndexByGuid(_Item, oSaveEditItem.Guid)
        If Result = -1 Then
            Try
                _IsIgnoreEvents = True
                rcsRecordIndex.DoNewClick()
            Finally
                _IsIgnoreEvents = False
            End Try
        Else
            If Result + 1 <> _RecordCurrent Then
                RecordCurrentChange(Result + 1)
            End If
        End If
        Synchronise()
        EditItem = oSaveEditItem
        Me.SynchroniseFormFromEditItem(True)
        Me.Activate()
    End Sub


#Region " Tracking "

    ''' <summary>
    ''' Setting this after the form has loaded applies it at once. Before load EditItem is still
    ''' Nothing, and Form_Load's call to DefaultValueSet applies it.
    ''' </summary>
    Public Property IsNew() As Boolean
        Get
            Return _DefaultIsNew
        End Get
        Set(ByVal Value As Boolean)
            _DefaultIsNew = Value
            If EditItem IsNot Nothing Then DefaultValueSet()
        End Set
    End Property

    ''' <summary>
    ''' Puts the selector in new mode and blanks the form when requested; in either case udfValues
    ''' is rebound to the current EditItem.
    ''' </summary>
    Private Sub DefaultValueSet()
        If _DefaultIsNew Then
            rcsRecordIndex.DoNewClick()
            rcsRecordIndex_NewClick()
        End If

        udfValues.Object = New SytarelBudgetObject(EditItem)
    End Sub
#End Region

#Region " Data Access "

    ''' <summary>
    ''' Replaces the list and the selector's record count. Positions can shift, so callers must
    ''' derive _RecordCurrent again afterwards.
    ''' </summary>
    Private Sub SynchroniseItems()
        _Item = Connection.Database.TableHandlers.Budget.FindListForManager
        rcsRecordIndex.RecordCount = _Item.Count
    End Sub

#End Region

End Class
