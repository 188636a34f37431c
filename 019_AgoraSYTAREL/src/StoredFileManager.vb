' Keeps a record-by-record editor for the stored files (.ice and .doc documents) of one tree
' connection, built around the rcsRecordIndex record selector. Record 0 means a new unsaved record
' and records 1 to Count map to _Item(n - 1). EditItem is a working copy that the form fills from
' and writes back to. Every navigation, close, goto or save goes through SaveCurrentRecord, which
' compares EditItem with the stored item and then asks, validates or saves. Saving runs in a
' connection transaction, places the file by display index within its budget group, and reloads
' _Item.
Imports System.ComponentModel
Imports Agora.Common
Imports Agora.Console
Imports Agora.Needle
Imports System.IO
Imports Xceed.Compression


''' <summary>
''' The form is bound to one connection by index. It expects Form_Load to have run, so that EditItem
''' and _Item exist, before its public members act on records.
''' </summary>
Public Class StoredFileManager



    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' Only the index is stored, and the Connection property resolves it again on each access.
        _ConnectionIndex = ConnectionIndex
    End Sub

    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' 0 stands for a new record; any other value n is the one-based position of _Item(n - 1).
    ''' </summary>
    Private _RecordCurrent As Integer
    Private _SuperFieldIndex As Integer
    ''' <summary>
    ''' Working copy of the current record. RecordCurrentChange clones it from _Item, so edits never
    ''' touch the list until a save reloads it.
    ''' </summary>
    Private EditItem As VbmBudgetFileItemHelperStoredFile
    ''' <summary>
    ''' Group name last accepted by BudgetGroupChange. A difference from the box text is what makes
    ''' it re-resolve the group.
    ''' </summary>
    Private LastBudgetGroupText As String
    ''' <summary>
    ''' Guid of the group the box text resolves to. An empty value means not yet resolved, and
    ''' txtBudgetGroup_TextChanged clears it on every keystroke.
    ''' </summary>
    Private LastBudgetGroupGuid As String
    Private IsIgnoreEvents As Boolean
    Private _WindowMetrics As WindowMetricDetail

    Private _ParentBarContextMenu As System.Windows.Forms.ContextMenuStrip
    Private _ParentBarContextMenuImages As System.Windows.Forms.ImageList

    Private BarItemClose As ToolStripMenuItem
    Private WithEvents BarItemHelp As ToolStripMenuItem

    Private Shared _Instance As StoredFileManager
    Private _IsAborting As Boolean
    Private _IsInitialised As Boolean
    ''' <summary>
    ''' Set when txtName_Leave or PrepareEditItem has already put an error on the name. ValidateName
    ''' then keeps that error instead of overwriting it, and clears the flag afterwards.
    ''' </summary>
    Private _IsNameErrorAlreadyReported As Boolean
    Private _IsIgnoreEvents As Boolean
    Private _IsSaveInProgress As Boolean
    ''' <summary>
    ''' True only while a just-saved new record is shown again, so that SynchroniseFormFromEditItem
    ''' uses the permission check instead of treating it as still new.
    ''' </summary>
    Private _IsSaveInProgressNewRecord As Boolean
    ''' <summary>
    ''' Set by ValidateBudgetGroup when a new record's group lacks a budget-user row or the add bit.
    ''' BudgetGroupChange then leaves the group unresolved until the next validation resets it.
    ''' </summary>
    Private _IsPermissionErrorAlreadyReported As Boolean
    Private _DefaultIsNew As Boolean
    Private _DefaultBudgetGroupGuid As String

    ''' <summary>
    ''' Stored copy of the record as it was before editing, captured by IsEdited.
    ''' SaveCurrentRecordHelperSave compares its group guid with EditItem to detect a move between
    ''' groups.
    ''' </summary>
    Private CheckItemForReorderBeforeSave As VbmBudgetFileItemHelperStoredFile

    ''' <summary>
    ''' Each call builds a new form and replaces the shared instance. Form_Closed sets it back to
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As StoredFileManager
        _Instance = New StoredFileManager(ConnectionIndex)
        Return _Instance
    End Function

    Public Sub Abort()
        ' The flag makes Finish return True without saving, and makes BeforeCurrentRecordChange
        ' cancel every move.
        _IsAborting = True
        Close()
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Closing is cancelled when SaveCurrentRecord cancels, for example when the user answers
        ' Cancel to the save prompt or validation fails.
        e.Cancel = Not Finish()
    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' Tells the connection's controller that the window is gone before the instance is cleared
        ' and disposed.
        Connection.FormControllers.StoredFileManager.FormClosed()
        _Instance = Nothing
        Dispose()
    End Sub

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    ''' <summary>
    ''' Order matters. InitialiseForm loads _Item and picks a record, Synchronise shows it, and only
    ''' then can DefaultValueSet apply the IsNew and BudgetGroupGuid values set before loading.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InitialiseForm()
        Synchronise()
        DefaultValueSet()
    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
    End Sub

    Private Sub InitialiseForm()

        ' Translate Form
        SytarelMain.oAgora.FormTranslate(Me)

        'Translate Controls
        cmdAction.Text = SytarelMain.oAgora.Translate("@ACTION_APPLY &A")


        SynchroniseItems()

        ' The selector's count must be set before RecordCurrentChange, because that indexes _Item
        ' with the chosen position.
        rcsRecordIndex.RecordCount = _Item.Count
        If _Item.Count = 0 Then
            RecordCurrentChange(0)
        Else
            ' Opens on the file selected in the console tree. If that file is not in the list
            ' (-1), or the node is some other kind, Index stays 0 and record 1 is shown. Any
            ' exception also falls back to record 1.
            Try
                Dim ConsoleTreeItem As ConsoleTreeItem = SytarelMain.oConsole.GetSelectedNode().ConsoleTreeItemGet
                Dim Index As Integer
                If TypeOf ConsoleTreeItem Is TreeItemFileStoredFile Then
                    Dim Guid As String = CType(ConsoleTreeItem, TreeItemFileStoredFile).Item.File.FileGuid
                    Index = Connection.Database.TableHandlers.BudgetFileStoredFile.FindIndexByFileGuid(_Item, Guid)
                    If Index = -1 Then Index = 0
                End If
                ' Converts the zero-based list index to a record number. For example, index 2 in
                ' the list becomes record 3.
                RecordCurrentChange(Index + 1)
            Catch
                RecordCurrentChange(1)
            End Try
        End If

        ' Set Permissions
        Dim CurrentUser As VbmUser = Connection.Filter.CurrentUser
        ' Each flag tests one bit of the user's permission mask. Synchronise, which Form_Load
        ' calls next, reassigns these three from the group-level budget-user permissions.
        With rcsRecordIndex
            .IsAllowCommandNew = ((CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookAdd) <> 0)
            .IsAllowCommandSave = ((CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) <> 0)
            .IsAllowCommandDelete = ((CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDelete) <> 0) And (_Item.Count <> 0)
            .Refresh()
        End With

        ' The window placement is restored before the popup menu is built. _IsInitialised then
        ' lets EditCurrent save before switching records.
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
        InitialisePopupAction()
        _IsInitialised = True
    End Sub

    Private Sub Synchronise()
        Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage Stored Files", Agora.Needle.IconManager.IconStyle.Form)
        Text = SytarelMain.oAgora.Translate("@FILE_STORE_MAN") & " [" & Connection.Text & "]"

        ' Pushes the chosen record to the selector. Record 0 also switches the selector to its
        ' new-record mode.
        rcsRecordIndex.RecordCurrent = _RecordCurrent
        If _RecordCurrent = 0 Then
            rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew
        End If

        SynchroniseFormFromEditItem(True)
    End Sub

    ''' <summary>
    ''' A new record is editable whatever the permissions, except while a just-saved new record is
    ''' redisplayed. Existing records need bit 128 in the budget-user row of the file's group, and no
    ''' such row means no permissions. A profile passing the check below gets 67108863, which
    ''' includes bits 128 and 512.
    ''' </summary>
    Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)

        Dim LastPermissions As Integer
        ' The budget-user row is looked up for the group of the record being shown, so permissions
        ' can differ from record to record.
        IsIgnoreEvents = True

        Dim CurrentUser As VbmUser = Connection.Filter.CurrentUser
        Dim BudgetUser As VbmBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(CurrentUser.UserId, EditItem.File.BudgetGroupGuid)
        If Not BudgetUser Is Nothing Then LastPermissions = BudgetUser.Permissions

        ' Ensure the end user can use the edit controls by making the current user the owner.
        If SytarelMain.oAgora.User.ProfileGrantsAccessTo(CurrentUser.UserName, Agora.Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then _
            LastPermissions = SecuritySettings.VbmSecuritySettingsStyle.All

        ' An Enabled argument of False is kept as is. True is narrowed to the edit bit unless the
        ' record is new.
        If Enabled Then
            If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew And Not _IsSaveInProgressNewRecord Then
                Enabled = True
            Else
                Enabled = ((LastPermissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) <> 0)
            End If
        End If


        Try
            With rcsRecordIndex
                ' In demo mode, once two or more stored files exist, New is turned off. For
                ' example, with Count = 2 no third file can be added.
                If SytarelMain.IsDemoMode And _Item.Count >= 2 Then
                    .IsAllowCommandNew = False
                Else
                    .IsAllowCommandNew = True
                End If
                ' Delete needs the delete bit on this record's group and at least one record in
                ' the list.
                .IsAllowCommandDelete = ((LastPermissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDelete) <> 0) And (_Item.Count <> 0)
                .IsAllowCommandSave = Enabled

            End With

            txtName.Text = EditItem.File.Name
            txtName.Enabled = Enabled
            ' A file can be picked from disk only for a new record. Existing records keep their
            ' stored content.
            If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
                cmdAssistName.Enabled = Enabled
            Else
                cmdAssistName.Enabled = False
            End If

            Dim Detail As VbmBudgetGroupItem = Nothing
            ' Lookup failures are swallowed, so a missing or unreadable group simply shows as an
            ' empty box with no resolved guid.
            Try
                Detail = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(EditItem.File.BudgetGroupGuid)
            Catch ex As Exception

            End Try

            If Detail Is Nothing Then
                txtBudgetGroup.Text = ""
                LastBudgetGroupText = ""
                LastBudgetGroupGuid = ""
            Else
                txtBudgetGroup.Text = Detail.Name
                LastBudgetGroupText = Detail.Name
                LastBudgetGroupGuid = Detail.Guid
            End If
            txtBudgetGroup.Enabled = Enabled
            cmdAssistBudgetGroup.Enabled = Enabled

            ' The type label and icon come from the stored file's type, which PrepareEditItem sets
            ' from the extension.
            lblFileTypeDescription.Text = VbmStoredFile.ConvertToString(EditItem.StoredFile.FileType)
            picFileType.Image = VbmStoredFile.GetIconSmall(EditItem.StoredFile.FileType).ToBitmap

        Catch ex As Exception
            SytarelMain.oNeedle.Debug.Diagnostic(ex.Message)
        End Try

        IsIgnoreEvents = False

    End Sub

    ''' <summary>
    ''' Writes only the name and the resolved group guid back. The file content and type are set
    ''' directly on EditItem by PrepareEditItem.
    ''' </summary>
    Private Sub SynchroniseEditItemFromForm()
        EditItem.File.Name = txtName.Text
        EditItem.File.BudgetGroupGuid = LastBudgetGroupGuid
    End Sub

    ''' <summary>
    ''' Value 0 starts a blank item. Any other value clones _Item(Value - 1), so Value must lie
    ''' between 1 and _Item.Count.
    ''' </summary>
    Private Sub RecordCurrentChange(ByVal Value As Integer)
        _RecordCurrent = Value
        If Value = 0 Then
            EditItem = New VbmBudgetFileItemHelperStoredFile
        Else
            EditItem = CType(_Item(_RecordCurrent - 1).Clone, VbmBudgetFileItemHelperStoredFile)
        End If
        ' Errors left from the previous record are cleared, so they do not show against the newly
        ' loaded one.
        SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)
    End Sub

    Private Sub rcsRecordIndex_BeforeAnything(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeAnything
        If _IsIgnoreEvents Then Exit Sub
        ' Before any selector action, the display is brought up to date. If that fails, the action
        ' is cancelled and the form closes without saving.
        If Not Connection.EnsureDisplayIsUpToDate Then
            e.Cancel = True
            Abort()
        Else
            Me.Activate()
        End If
    End Sub

    Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeCurrentRecordChange
        ' While events are suppressed the move goes ahead, unless an abort is under way, in which
        ' case it is cancelled.
        If _IsIgnoreEvents Or _IsAborting Then
            e.Cancel = _IsAborting
            Exit Sub
        End If
        ' The selector passes its own event args, so e.Style tells SaveCurrentRecord whether this
        ' is navigation (ask first) or an explicit save.
        SaveCurrentRecord(e)
    End Sub

    Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange
        If _IsIgnoreEvents Then Exit Sub

        RecordCurrentChange(rcsRecordIndex.RecordCurrent)
        Synchronise()
    End Sub

    ''' <summary>
    ''' The selector has already switched to new mode. This only resets the working copy and the
    ''' controls.
    ''' </summary>
    Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick
        If _IsIgnoreEvents Then Exit Sub
        EditItem = New VbmBudgetFileItemHelperStoredFile
        SynchroniseFormFromEditItem(True)
        txtName.Focus()
        SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)
    End Sub

    Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick
        ' Form values are pulled into EditItem and backed up. Reloading the current record then
        ' resets the working copy to its stored state before the delete is attempted.
        SynchroniseEditItemFromForm()

        Dim Backup As VbmBudgetFileItemHelperStoredFile = EditItem.Clone
        RecordCurrentChange(_RecordCurrent)
        Synchronise()

        Try
            ' Suppresses the selector handlers while the list and position change under them.
            _IsIgnoreEvents = True

            If StoredFileHelper.Delete(Connection, EditItem.File.Guid, True) Then
                SynchroniseItems()
                ' After a successful delete, the selector's own position (moved by the
                ' SynchroniseItems count update) is adopted and that record is loaded.
                _RecordCurrent = rcsRecordIndex.RecordCurrent
                RecordCurrentChange(_RecordCurrent)
                Synchronise()
            Else
                ' If the delete was refused or failed, the user's unsaved values are put back on
                ' screen.
                EditItem = Backup
                Synchronise()
            End If

        Finally
            _IsIgnoreEvents = False
        End Try

        Me.Activate()

        SynchroniseItems()

    End Sub

    Private Sub rcsRecordIndex_SaveClick(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.SaveClick
        Try
            _IsSaveInProgress = True

            ' Commits any group text typed but not yet resolved, so that IsEdited compares the
            ' real guid.
            BudgetGroupChange()

            SaveCurrentRecord(e)
            If e.Cancel Then Exit Sub

            If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
                ' A new record is shown as the last record of the reloaded list. For example, with
                ' 5 records after the save, _RecordCurrent becomes 5.
                _RecordCurrent = _Item.Count
                Try
                    ' While this flag is set, SynchroniseFormFromEditItem judges the just-saved
                    ' record by its edit permission, not as a still-editable new record.
                    _IsSaveInProgressNewRecord = True
                    Synchronise()
                Finally
                    _IsSaveInProgressNewRecord = False
                End Try

            Else
                SynchroniseFormFromEditItem(True)
            End If
        Finally
            _IsSaveInProgress = False
        End Try

        ' Once saved, the record is no longer new, so the file picker is turned off.
        cmdAssistName.Enabled = False

    End Sub

    Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As Agora.Needle.Lookup.DetailBasic) Handles rcsRecordIndex.GotoClick
        '------------------------------------------------------------------------------
        ' Display goto window
        '------------------------------------------------------------------------------
        Dim e As Agora.Needle.RecordSelector.EventArgs
        ' Unsaved changes are settled first. A cancel keeps the user on the current record.
        SaveCurrentRecord(e)
        If e.Cancel Then Exit Sub

        ' Load setup data for the window metric
        Connection.Database.TableHandlers.BudgetFileStoredFile.GetLookupData(LookupData)
        ' Lookup rows follow the _Item order, so the current record is pre-selected at index
        ' _RecordCurrent - 1. A new record has no row to select.
        If _RecordCurrent <> 0 Then LookupData.Item(_RecordCurrent - 1).IsSelected = True
        LookupData.WindowMetrics.Group = "SYTAREL"
        LookupData.WindowMetrics.KeyId = "wmStoredFileLookup"

        ' Display Lookup
        Using Lookup As New Agora.Needle.LookupBasic(LookupData)
            Lookup.ShowDialog()
            If Lookup.IsResultValid = False Then Exit Sub

            ' Goto Index and Synchronise Form
            RecordCurrentChange(CType(Lookup.lvItem.SelectedItems(0).Tag, Integer) + 1)
        End Using
        Synchronise()
        ' After a goto the selector is forced out of new mode, even if it was in new mode before.
        rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsBrowse

    End Sub

    ''' <summary>
    ''' A new record counts as empty when the form values give an item equal to a freshly
    ''' constructed one. This lets navigation leave an untouched new record without validating it.
    ''' </summary>
    Private Function IsEmpty() As Boolean
        Dim EmptyItem As New VbmBudgetFileItemHelperStoredFile
        SynchroniseEditItemFromForm()
        Return EmptyItem.Equals(EditItem)
    End Function

    ''' <summary>
    ''' The comparison is against the stored list item for an existing record, or a blank item for a
    ''' new one. The baseline is also kept in CheckItemForReorderBeforeSave for the save that may
    ''' follow.
    ''' </summary>
    Private Function IsEdited() As Boolean
        Dim LastItem As VbmBudgetFileItemHelperStoredFile
        If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
            LastItem = New VbmBudgetFileItemHelperStoredFile
        Else
            LastItem = _Item(_RecordCurrent - 1)
            If LastItem Is Nothing Then Return False
        End If

        CheckItemForReorderBeforeSave = LastItem

        ' Resolves the group and pulls the form into EditItem, so the equality test sees what is
        ' on screen.
        BudgetGroupChange()
        SynchroniseEditItemFromForm()
        If Not LastItem.Equals(EditItem) Then Return True

        Return False

    End Function

    ''' <summary>
    ''' Entry point for every path that may leave the current record. The guard stops re-entry while
    ''' it runs, because focus changes and message boxes can raise selector events.
    ''' </summary>
    Private Sub SaveCurrentRecord(ByRef e As Agora.Needle.RecordSelector.EventArgs)
        If _IsIgnoreEvents Then Exit Sub
        Try
            _IsIgnoreEvents = True

            If IsEdited() Then
                ' If edited, a Save action saves at once, a None action leaves the changes
                ' pending, and any other action asks Yes, No or Cancel.
                Select Case e.Style
                    Case Agora.Needle.RecordSelector.EventArgActionStyle.Save
                        SaveCurrentRecordHelperValidateAndSave(e)

                    Case Agora.Needle.RecordSelector.EventArgActionStyle.None
                        ' Do Nothing

                    Case Else
                        ' Yes saves. No drops the changes and lets the move go ahead. Cancel stops
                        ' the move or close.
                        Select Case SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@RECORD_SAVECUR"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                            Case DialogResult.Yes
                                SaveCurrentRecordHelperValidateAndSave(e)

                            Case DialogResult.No
                                ' Do Nothing

                            Case DialogResult.Cancel
                                e.Cancel = True

                        End Select

                End Select

            Else
                ' If not edited, an explicit Save still validates and saves. Other actions skip a
                ' blank new record, and otherwise only validate, cancelling the move when errors
                ' remain.
                Select Case e.Style
                    Case Agora.Needle.RecordSelector.EventArgActionStyle.Save
                        SaveCurrentRecordHelperValidateAndSave(e)

                    Case Else
                        If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew And IsEmpty() Then Exit Sub

                        SaveCurrentRecordHelperValidateAndCheckToSave(e)

                End Select

            End If

        Finally
            _IsIgnoreEvents = False

        End Try

    End Sub

    ''' <summary>
    ''' Validation without saving. Its only effect on the caller is e.Cancel when the form holds
    ''' errors.
    ''' </summary>
    Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As Agora.Needle.RecordSelector.EventArgs)
        ValidateForm()
        If Not SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, SytarelMain.ProjectDisplayName, False, False) Then
            e.Cancel = True
            Exit Sub
        End If

    End Sub

    Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As Agora.Needle.RecordSelector.EventArgs)
        Try
            ' A budget-restructure message is posted while the save runs. The Finally block
            ' removes it by deleting every system message, including on validation failure or
            ' rollback.
            Dim Item As New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
            Connection.Database.TableHandlers.SystemMessage.Add(Item)

            ValidateForm()

            If Not SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, SytarelMain.ProjectDisplayName, False, True) Then
                e.Cancel = True
                Exit Sub
            End If

            ' A failed save cancels the selector action, so the user stays on the record with
            ' their edits.
            If Not SaveCurrentRecordHelperSave() Then
                e.Cancel = True
                Exit Sub
            End If

        Finally
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()

        End Try

    End Sub

    ''' <summary>
    ''' Returns True after a committed save with the display refreshed. It returns False after a
    ''' rollback, and also when the display refresh fails and the form is aborted. It depends on
    ''' IsEdited having set CheckItemForReorderBeforeSave.
    ''' </summary>
    Private Function SaveCurrentRecordHelperSave() As Boolean
        If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
            SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            ' A new file goes last in its group. If the highest stored-file display index in the
            ' group is 4, the new one gets 5.
            EditItem.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetMaxDisplayIndexByBudgetGroupGuid( _
                EditItem.File.BudgetGroupGuid, VbmBudgetFileType.StoredFile)
            EditItem.File.DisplayIndex += 1
            ' A failed insert jumps to ErrorHandler, which rolls the transaction back and returns
            ' False.
            If Not Connection.Database.TableHandlers.BudgetFileStoredFile.Add(EditItem) Then GoTo ErrorHandler
            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

            SynchroniseItems()

            ' Only when the record came from record 0 does the form move to the last record, which
            ' SaveClick also sets.
            If _RecordCurrent = 0 Then
                RecordCurrentChange(_Item.Count)
                Synchronise()
            End If

        Else
            SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
            ' A file moved to another group is placed after that group's last stored file.
            ' Otherwise its current display index is re-read from the database, so the update
            ' keeps its position.
            If CheckItemForReorderBeforeSave.File.BudgetGroupGuid <> EditItem.File.BudgetGroupGuid Then
                EditItem.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetMaxDisplayIndexByBudgetGroupGuid( _
                    EditItem.File.BudgetGroupGuid, VbmBudgetFileType.StoredFile)
                EditItem.File.DisplayIndex += 1
            Else
                EditItem.File.DisplayIndex = Connection.Database.TableHandlers.BudgetFile.GetDisplayIndexByGuid(EditItem.File.Guid)
            End If
            Connection.Database.TableHandlers.BudgetFileStoredFile.Update(EditItem, False)

            ' After a move, the old group's stored-file order is renumbered to close the gap, and
            ' a synchronisation record is written, both inside the same transaction.
            If CheckItemForReorderBeforeSave.File.BudgetGroupGuid <> EditItem.File.BudgetGroupGuid Then
                Connection.Database.TableHandlers.BudgetFile.OrderFix(CheckItemForReorderBeforeSave.File.BudgetGroupGuid, VbmBudgetFileType.StoredFile, False)
                Connection.WriteSynchronisationRecord()

            End If

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

        End If

        ' The display refresh runs after the commit. If it fails, the form aborts and the function
        ' falls out returning the default False.
        If Not Connection.EnsureDisplayIsUpToDate Then
            Abort()
            Exit Function
        End If
        Activate()
        Me.SynchroniseItems()
        Return True

ErrorHandler:
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    ''' <summary>
    ''' The negative padding of -18 draws each error icon over the right end of its text box, not
    ''' beside it.
    ''' </summary>
    Private Sub InitialiseErrorProvider()
        With ErrorProvider1
            .BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(txtName, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtName, -18)
            .SetIconAlignment(txtBudgetGroup, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtBudgetGroup, -18)
        End With
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        ' May have to process text change for file name
        _IsLeaveEventHandled = False
    End Sub

    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
        ' Handles if the focus is lost without triggering the leave event

        If Not _IsLeaveEventHandled Then
            ' The Leave handler loads the file when the box holds a full path. ValidateName then
            ' sees the loaded content.
            txtName_Leave(Nothing, Nothing)
        End If

        ValidateName()
    End Sub
    Private Sub txtBudgetGroup_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBudgetGroup.Validating
        ValidateBudgetGroup()
    End Sub

    Private Sub ValidateForm()
        ValidateName()
        ValidateBudgetGroup()
    End Sub

    Private Sub ValidateName()
        ' A non-empty name must end in .ICE or .DOC, in any letter case. For example, "Plan.Ice"
        ' passes and "Plan.xls" is flagged with its extension.
        If txtName.Text <> "" AndAlso (Not txtName.Text.ToUpper.EndsWith(".ICE")) And Not txtName.Text.ToUpper.EndsWith(".DOC") Then
            ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@FILE_EXTENSION", System.IO.Path.GetExtension(txtName.Text)}))
            Exit Sub
        Else
            ' Only the file name part is kept, so "C:\Work\Plan.ice" becomes "Plan.ice".
            txtName.Text = Path.GetFileName(txtName.Text)       ' Get rid of silly path entered by users

            ' When Leave or PrepareEditItem already reported a name error, the mandatory, length
            ' and content checks are skipped so that error stays visible.
            If Not _IsNameErrorAlreadyReported Then
                If Not SytarelMain.oNeedle.FormValidation.ValidateMandatory(txtName, lblName.Text, ErrorProvider1) Then Exit Sub
                ' Forty characters is the limit. A 41-character name is rejected.
                If txtName.Text.Length > 40 Then
                    ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@FIELD_TOO_LONG", New String() {lblName.Text, "40"}))
                    Exit Sub
                End If

                ' A name alone is not enough: some file content must have been loaded into the
                ' stored file.
                If EditItem.StoredFile.FileImage Is Nothing Then
                    ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@FILE_LOADNONE"))
                    Exit Sub
                End If

                ErrorProvider1.SetError(txtName, "")

            End If

        End If
        _IsNameErrorAlreadyReported = False

    End Sub

    Private Sub ValidateBudgetGroup()
        Dim BudgetUser As VbmBudgetUser
        Dim CurrentUser As VbmUser = Connection.Filter.CurrentUser

        Dim IsForceAllow As Boolean
        IsForceAllow = SytarelMain.oAgora.User.ProfileGrantsAccessTo(CurrentUser.UserName, Agora.Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER)
        ' The permission flag is reset on each run and set again only when the add-permission
        ' check below fails.
        _IsPermissionErrorAlreadyReported = False

        If Not SytarelMain.oNeedle.FormValidation.ValidateMandatory(txtBudgetGroup, lblBudgetGroup.Text, ErrorProvider1) Then Exit Sub

        If txtBudgetGroup.Text = "" Then
            GoTo Finished

        Else
            ' An empty guid means the text was typed, not picked. It is resolved by exact name,
            ' and it must match exactly one group.
            If LastBudgetGroupGuid = "" Then
                Dim IdList As List(Of String) = Connection.Database.TableHandlers.BudgetGroup.FindGuidListByName(txtBudgetGroup.Text)
                If IdList.Count = 0 Then
                    ErrorProvider1.SetError(txtBudgetGroup, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@VALUE", txtBudgetGroup.Text}))
                    Exit Sub

                ElseIf IdList.Count > 1 Then
                    ErrorProvider1.SetError(txtBudgetGroup, SytarelMain.oAgora.Translate("@VALUE_AMB%", New String() {txtBudgetGroup.Text}) & ControlChars.NewLine & SytarelMain.oAgora.Translate("@ASSIST_USE"))
                    Exit Sub

                Else
                    LastBudgetGroupGuid = IdList(0)
                End If
                IdList.Clear()

            End If

            ' The resolved guid must still name an existing group.
            Dim Detail As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(LastBudgetGroupGuid)
            If Detail Is Nothing Then
                ErrorProvider1.SetError(txtBudgetGroup, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@VALUE", txtBudgetGroup.Text}))
                Exit Sub
            End If

            ' File names must be unique within a group. The record's own entry is skipped by
            ' comparing file guids, so re-saving an unchanged name passes.
            Dim ItemList As List(Of VbmBudgetFileItemHelperStoredFile) = Connection.Database.TableHandlers.BudgetGroup.FindArrayStoredFiles(Detail.Guid)
            Dim Item As VbmBudgetFileItemHelperStoredFile
            For i As Integer = 0 To ItemList.Count - 1
                Item = ItemList(i)
                If EditItem.File.Guid <> Item.File.Guid Then
                    If Item.File.Name = txtName.Text Then
                        ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@EXISTS_NAM_AL2", New String() {"@FILENAME", txtName.Text, "@BGT_CCENTRE", txtBudgetGroup.Text}))
                        Exit Sub
                    End If
                End If
            Next i

            ' Super users skip the add check. For others it applies only to a new record, which
            ' needs a budget-user row on the group with the add bit set.
            If Not IsForceAllow Then
                If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
                    ' This only applies to a prospective insert for a non-administrator - do not check for editing
                    BudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(CurrentUser.UserId, Detail.Guid)
                    If BudgetUser Is Nothing Then
                        _IsPermissionErrorAlreadyReported = True
                        ErrorProvider1.SetError(txtBudgetGroup, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@VALUE", txtBudgetGroup.Text}))
                        Exit Sub

                    ElseIf (BudgetUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookAdd) = 0 Then
                        _IsPermissionErrorAlreadyReported = True
                        ErrorProvider1.SetError(txtBudgetGroup, SytarelMain.oAgora.Translate("@SEC_PERM_NOADD"))
                        Exit Sub


                    End If
                End If
            End If
        End If

Finished:
        ' Reached when every check passes. It clears any earlier group error.
        ErrorProvider1.SetError(txtBudgetGroup, "")

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        If _IsIgnoreEvents Then Exit Sub
        ' Same refresh check as the selector. Close then goes through Form_Closing and may prompt
        ' to save.
        If Not Connection.EnsureDisplayIsUpToDate Then
            Abort()
        Else
            Activate()
            Close()
        End If
    End Sub


    ''' <summary>
    ''' Returns False to keep the form open. The window metrics are saved even when the close is
    ''' later cancelled.
    ''' </summary>
    Private Function Finish() As Boolean
        If _IsAborting Then Return True
        Dim e As Agora.Needle.RecordSelector.EventArgs

        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        SaveCurrentRecord(e)
        If e.Cancel Then Return False
        Return True
    End Function

    Private Sub InitialisePopupAction()
        ' The selector fills the menu with its own commands first. Help, a separator and Close are
        ' then appended in that order.
        rcsRecordIndex.GenerateContextMenuStrip(_ParentBarContextMenu, _ParentBarContextMenuImages)
        With BarItemHelp
            .Text = SytarelMain.oAgora.Translate("@HELP&")
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.SystemIcons.ImageList.Images(0))
            ' Points at the image just added, which is always the last one in the list.
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(BarItemHelp)
        _ParentBarContextMenu.Items.Add(New ToolStripSeparator)

        With BarItemClose

            .Text = SytarelMain.oAgora.Translate("@CLOSE&")
            ' Close from the menu shares the button's handler, including the refresh check.
            AddHandler .Click, AddressOf cmdClose_Click
        End With
        _ParentBarContextMenu.Items.Add(BarItemClose)
    End Sub


    Private Sub cmdAction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAction.Click
        If _IsIgnoreEvents Then Exit Sub
        If Not Connection.EnsureDisplayIsUpToDate Then
            Abort()
        Else
            Activate()
            ' The menu opens near the button's right edge and just below its middle. For a 100 by
            ' 23 button, that is the point (88, 15), since 23 \ 2 + 4 = 15.
            _ParentBarContextMenu.Show(Me.cmdAction, New Point(Me.cmdAction.Width - 12, Me.cmdAction.Height \ 2 + 4))
        End If
    End Sub

    Private Sub BarItemHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BarItemHelp.Click
        SytarelMain.oAgora.HelpDisplay("SYTAREL:StoredFileManager")
    End Sub

    Private Sub cmdAssistBudgetGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistBudgetGroup.Click
        ' The lookup starts on the current group and returns an empty string when nothing is
        ' chosen.
        Dim GuidResult As String = Connection.Database.TableHandlers.BudgetGroup.Lookup(LastBudgetGroupGuid, True)
        If GuidResult = "" Then Exit Sub
        LastBudgetGroupGuid = GuidResult
        ' Setting the text raises TextChanged, which clears LastBudgetGroupGuid. That is why the
        ' guid is assigned again on the next line.
        txtBudgetGroup.Text = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(GuidResult).Name
        LastBudgetGroupGuid = GuidResult
        BudgetGroupChange()
        ValidateBudgetGroup()

    End Sub

    ''' <summary>
    ''' Acts only when the text differs from the last accepted name. It keeps the current guid if it
    ''' names an existing group and clears it otherwise, so ValidateBudgetGroup can fall back to a
    ''' name search.
    ''' </summary>
    Private Sub BudgetGroupChange()
        If Not (txtBudgetGroup.Text = LastBudgetGroupText) And Not _IsPermissionErrorAlreadyReported Then
            LastBudgetGroupText = txtBudgetGroup.Text
            Dim Detail As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(LastBudgetGroupGuid)
            If Detail Is Nothing Then
                LastBudgetGroupGuid = ""
            Else
                LastBudgetGroupGuid = Detail.Guid
                ErrorProvider1.SetError(txtBudgetGroup, "")
            End If
        End If

        ValidateBudgetGroup()

    End Sub

    Private Sub txtBudgetGroup_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtBudgetGroup.LostFocus
        BudgetGroupChange()
    End Sub

    Private Sub cmdAssistName_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAssistName.Click
        ' Nothing happens unless the Excel host reports ready.
        If SytarelMain.oExcel.IsExcelReady = False Then Exit Sub
        Dim odlg As New System.Windows.Forms.OpenFileDialog
        odlg.Filter = SytarelMain.oAgora.Translate("@FILE_FILTER1", New String() {"@VISION_EXEC_WK", "ice"}) & "|" & SytarelMain.oAgora.Translate("@FILE_FILTER", New String() {"@WORD_DOC", "doc"})
        odlg.Multiselect = False
        odlg.RestoreDirectory = True
        If odlg.ShowDialog() = DialogResult.OK Then
            If System.IO.Path.HasExtension(odlg.FileName) = False Then Exit Sub
            ' The filter can be bypassed by typing a name, so the extension is checked again.
            ' Anything other than .ice or .doc is ignored.
            If Not System.IO.Path.GetExtension(odlg.FileName).ToUpper = ".ICE" And Not System.IO.Path.GetExtension(odlg.FileName).ToUpper = ".DOC" Then Exit Sub
            Me.PrepareEditItem(odlg.FileName)
        End If
        ' Runs even when the dialog is cancelled, so the form and its errors reflect EditItem.
        SynchroniseFormFromEditItem(True)
        ValidateForm()
    End Sub

    Private Sub PrepareEditItem(ByVal FileName As String)
        Dim FileNameTrim As String = Path.GetFileName(FileName)
        ' The file is read from a copy in a fixed subfolder of the user's temp path, not from the
        ' source itself.
        Dim FileNameTemp As String = Path.GetTempPath & "Renverex\SYTAREL\" & FileNameTrim

        ' A source inside that same folder could be the very path of the copy, so such files are
        ' refused. _IsNameErrorAlreadyReported keeps the error visible.
        If FileName.ToUpper.IndexOf("\TEMP\RENVEREX\SYTAREL\") <> -1 Then
            ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@FOLDER_NOTTHIS"))
            _IsNameErrorAlreadyReported = True
            Exit Sub
        End If

        File.Copy(FileName, FileNameTemp, True)
        ' An existing stored file keeps its guid. Only an item without one gets a new guid from
        ' the connection's date and time.
        If EditItem.StoredFile.Guid = "" Then EditItem.StoredFile.Guid = SytarelMain.oNeedle.GetSerialisedString(Connection.GetDateTime())

        Dim Extension As String = System.IO.Path.GetExtension(FileNameTemp).ToUpper
        If Extension = ".ICE" Then
            EditItem.StoredFile.FileType = VbmStoredFileStyle.Ice
        ElseIf Extension = ".DOC" Then
            EditItem.StoredFile.FileType = VbmStoredFileStyle.Doc
        Else
            SytarelMain.oAgora.Debug.Warning("Unhandled file type", FileNameTemp)
        End If
        ' The whole file is read into memory and compressed with Xceed QuickCompression before it
        ' is stored on the item.
        EditItem.StoredFile.FileImage = Xceed.Compression.QuickCompression.Compress(SytarelMain.oNeedle.FileToByteArray(FileNameTemp))

        Try
            ' Failure to remove the temporary copy is ignored, since the content is already held
            ' in memory.
            File.Delete(FileNameTemp)
        Catch ex As Exception

        End Try

        EditItem.File.Name = System.IO.Path.GetFileName(FileName)
        ' The display name keeps the full file name. The stored file name is truncated to 40
        ' characters by the Needle string helper.
        EditItem.StoredFile.FileName = SytarelMain.oNeedle.String.Truncate(System.IO.Path.GetFileName(FileName), 40, 2)

    End Sub


    ''' <summary>
    ''' Public entry used when the form is already open and another tree node is chosen. Once
    ''' initialised, pending changes are settled first, and a cancel keeps the current record.
    ''' </summary>
    Public Sub EditCurrent()
        If _IsInitialised Then
            Activate()

            Dim e As Agora.Needle.RecordSelector.EventArgs
            SaveCurrentRecord(e)
            If e.Cancel Then Exit Sub
        End If

        Try
            Dim ConsoleTreeItem As ConsoleTreeItem = SytarelMain.oConsole.GetSelectedNode().ConsoleTreeItemGet
            Dim NewIndex As Integer
            If TypeOf ConsoleTreeItem Is TreeItemFileStoredFile Then
                ' Matches by the stored file's guid, where InitialiseForm matches by file guid. An
                ' unmatched guid falls back to record 1.
                NewIndex = Connection.Database.TableHandlers.BudgetFileStoredFile.FindIndexByFileGuid(_Item, CType(ConsoleTreeItem, TreeItemFileStoredFile).Item.StoredFile.Guid)
                If NewIndex = -1 Then NewIndex = 0
                NewIndex += 1
            Else
                NewIndex = 1
            End If
            RecordCurrentChange(NewIndex)
        Catch
            ' If the tree lookup fails, the form shows a new record when the list is empty, or the
            ' first record otherwise.
            If _Item.Count = 0 Then
                RecordCurrentChange(0)
            Else
                RecordCurrentChange(1)
            End If
        End Try

        Synchronise()

    End Sub

    ''' <summary>
    ''' Set in Leave's Finally block and cleared by TextChanged. This tells Validating whether Leave
    ''' has already handled the current text.
    ''' </summary>
    Private _IsLeaveEventHandled As Boolean
    Private Sub txtName_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles txtName.Leave
        Try
            _IsNameErrorAlreadyReported = False
            ' An empty box needs no handling, and a box holding a plain name without a folder part
            ' is also left alone.
            If txtName.Text = "" Then Exit Sub

            If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
                Try
                    If System.IO.Path.GetDirectoryName(txtName.Text) = "" Then Exit Sub
                    ' A typed full path must point to an existing file. Characters that the path
                    ' functions reject are reported with the exception text.
                    If Not System.IO.File.Exists(txtName.Text) Then
                        ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@FILENAME", txtName.Text}))
                        _IsNameErrorAlreadyReported = True
                        Exit Sub
                    End If
                Catch ex As Exception
                    ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@FILENAME", txtName.Text}) & ControlChars.NewLine & ex.Message)
                    _IsNameErrorAlreadyReported = True
                    Exit Sub
                End Try

                ' Example: typing "C:\Work\Plan.ice" loads and compresses that file, and sets
                ' EditItem.File.Name to "Plan.ice".
                PrepareEditItem(txtName.Text)

                ' The box shows "Plan" only briefly, because SynchroniseFormFromEditItem writes
                ' EditItem.File.Name ("Plan.ice") back into it before validation.
                txtName.Text = System.IO.Path.GetFileNameWithoutExtension(txtName.Text)

                SynchroniseFormFromEditItem(True)
                ValidateForm()

            End If

        Finally
            _IsLeaveEventHandled = True

        End Try

    End Sub

    ''' <summary>
    ''' Called when data changes outside the form. It reloads the list but keeps the user's unsaved
    ''' values on screen.
    ''' </summary>
    Public Sub RefreshData()
        If _IsIgnoreEvents Then Exit Sub

        SynchroniseItems()
        If rcsRecordIndex.DisplayMode <> Agora.Needle.RecordSelector.DisplayModes.IsNew Then
            ' Unsaved form values are captured first, so they can be laid back over the reloaded
            ' record.
            SynchroniseEditItemFromForm()
            Dim Backup As VbmBudgetFileItemHelperStoredFile = EditItem.Clone
            Dim NewIndex As Integer = Connection.Database.TableHandlers.BudgetFileStoredFile.FindIndexByFileGuid(_Item, EditItem.File.FileGuid)
            rcsRecordIndex.RecordCount = _Item.Count

            ' If the record has gone from the list, the selector switches to new mode with
            ' handlers suppressed. NewClick therefore exits early and EditItem is left unchanged.
            If NewIndex = -1 Then
                Try
                    _IsIgnoreEvents = True
                    rcsRecordIndex.DoNewClick()
                Finally
                    _IsIgnoreEvents = False
                End Try
            Else
                ' If the record has shifted, the form follows it. For example, record 3 becomes
                ' record 2 when an earlier file was removed.
                If (NewIndex + 1) <> _RecordCurrent Then RecordCurrentChange(NewIndex + 1)
            End If
            Synchronise()
            ' Puts the user's pending edits back over the freshly loaded copy.
            EditItem = Backup
            SynchroniseFormFromEditItem(True)
            Activate()
        End If
    End Sub

    Private Sub txtBudgetGroup_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtBudgetGroup.TextChanged
        ' Any typing invalidates the resolved group, so validation must resolve the name again.
        LastBudgetGroupGuid = ""
    End Sub

    Public Property IsNew() As Boolean
        Get
            Return _DefaultIsNew
        End Get
        Set(ByVal value As Boolean)
            _DefaultIsNew = value
            ' Before Form_Load EditItem is Nothing, so the value is only stored and
            ' DefaultValueSet applies it during loading.
            If Not EditItem Is Nothing AndAlso _DefaultIsNew Then
                rcsRecordIndex.DoNewClick()
            End If
        End Set
    End Property

    Public Property BudgetGroupGuid() As String
        Get
            Return _DefaultBudgetGroupGuid
        End Get
        Set(ByVal value As String)
            _DefaultBudgetGroupGuid = value
            ' Applied immediately only after loading. Before that, Form_Load's call to
            ' DefaultValueSet picks it up.
            If Not (EditItem Is Nothing) Then DefaultValueSet()
        End Set
    End Property

    Private Sub DefaultValueSet()
        If _DefaultIsNew Then
            ' The selector is switched to new mode, and the NewClick handler is then called
            ' directly to reset EditItem and the controls.
            rcsRecordIndex.DoNewClick()
            Me.rcsRecordIndex_NewClick()
        End If

        If _DefaultBudgetGroupGuid <> "" Then
            ' The default guid must name an existing group, since its Name is read without a null
            ' check.
            txtBudgetGroup.Text = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(_DefaultBudgetGroupGuid).Name
            ValidateBudgetGroup()
            ' The group is resolved and checked, copied into EditItem, and the form redrawn, so
            ' the new record starts with this group.
            BudgetGroupChange()
            SynchroniseEditItemFromForm()
            SynchroniseFormFromEditItem(True)
        End If
    End Sub

    ''' <summary>
    ''' Stored files in the manager's order, reloaded after each save and delete. Record n always
    ''' maps to _Item(n - 1).
    ''' </summary>
    Private _Item As List(Of VbmBudgetFileItemHelperStoredFile)
    Private Sub SynchroniseItems()
        _Item = Connection.Database.TableHandlers.BudgetFileStoredFile.FindListForManager()
        ' Keeping the selector's count in step with the list keeps its record numbers valid for
        ' indexing _Item.
        rcsRecordIndex.RecordCount = _Item.Count
    End Sub


End Class
