''' <summary>
''' Edits the status codes of one connection, one record at a time, through the record selector
''' rcsRecordIndex. _Item is the code list reloaded from the FileStatus table handler.
''' _RecordCurrent is a 1-based position in it, with 0 meaning a blank new record. EditItem is a
''' clone of the selected code that the three input controls are copied to and from. Before any
''' move, save, goto or close, SaveCurrentRecord compares EditItem with the stored code, then
''' prompts, validates and saves as needed, cancelling the move when the user or validation refuses.
''' _IsIgnoreEvents stops selector handlers re-entering while the form drives the selector itself.
''' </summary>
Public Class StatusCodeManager

    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' Only the index is kept; the Connection property looks the connection up again on each
        ' access.
        _ConnectionIndex = ConnectionIndex
    End Sub

    ''' <summary>
    ''' _RecordCurrent is 1-based into _Item, so record 3 is _Item(2); 0 stands for a new, unsaved
    ''' record.
    ''' </summary>
    Private _ConnectionIndex As Integer,
            _RecordCurrent As Integer,
            _SuperFieldIndex As Integer
    ''' <summary>
    ''' Working copy shown in the controls; it is a clone, so edits leave _Item untouched until
    ''' saved, and IsEdited can compare the two.
    ''' </summary>
    Private EditItem As VbmStatusCodeItem
    Private IsIgnoreEvents As Boolean
    Private _WindowMetrics As Needle.WindowMetricDetail
    Private _ParentBarContextMenu As ContextMenuStrip,
            _ParentBarContextMenuImages As ImageList
    Private BarItemClose As ToolStripMenuItem
    Private WithEvents BarItemHelp As ToolStripMenuItem
    ''' <summary>
    ''' Replaced on every GetForm call and cleared when the form closes.
    ''' </summary>
    Private Shared _Instance As StatusCodeManager
    ''' <summary>
    ''' _IsAborting makes Finish skip saving and cancels any pending record change.
    ''' </summary>
    Private _IsAborting As Boolean,
            _IsIgnoreEvents As Boolean
    ''' <summary>
    ''' Reloaded by SynchroniseItems after each add or delete, and by RefreshData; the selector's
    ''' record count follows its Count.
    ''' </summary>
    Private _Item As List(Of VbmStatusCodeItem)
    ''' <summary>
    ''' Read only in InitialiseForm, so it must be set before the form loads to choose the first
    ''' record shown.
    ''' </summary>
    Private _DefaultGuid As String

    ''' <summary>
    ''' Always builds a new form rather than reusing the previous instance.
    ''' </summary>
    Public Shared Function GetForm(ConnectionIndex As Integer) As StatusCodeManager
        _Instance = New StatusCodeManager(ConnectionIndex)
        Return _Instance
    End Function

    ''' <summary>
    ''' The flag is set before Close so that Form_Closing lets the form close without prompting to
    ''' save.
    ''' </summary>
    Public Sub Abort()

        _IsAborting = True
        Close()

    End Sub

    Private Sub Form_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)

        ' Finish returns False when the user cancels the save prompt or validation fails, which
        ' keeps the form open.
        e.Cancel = Not Finish()

    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Tells the connection's controller first, then drops the shared reference and releases
        ' the form.
        Connection.FormControllers.StatusCodeManager.FormClosed()
        _Instance = Nothing
        Dispose()

    End Sub

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return ConnectionData(_ConnectionIndex)
        End Get
    End Property

    ''' <summary>
    ''' InitialiseForm must run first, because it loads _Item and picks the record that Synchronise
    ''' then pushes into the selector and controls.
    ''' </summary>
    Private Sub Form_Load(sender As Object, e As EventArgs)

        InitialiseForm()
        Synchronise()

    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Maximised and minimised states are left alone; in the normal state the height is pinned
        ' to the minimum height while the width stays free.
        If Me.WindowState <> FormWindowState.Normal Then
            Exit Sub
        End If
        If Me.Height <> Me.MinimumSize.Height Then

            Me.Height = Me.MinimumSize.Height

        End If

    End Sub

    Private Sub InitialiseForm()

        oAgora.FormTranslate(Me)
        cmdAction.Text = oAgora.Translate("@ACTION_APPLY &A")
        SynchroniseItems()
        ' FindIndexByGuid gives a 0-based index, so index 2 opens record 3; -1 or an exception
        ' falls back to record 1.
        If _DefaultGuid <> "" Then
            Try
                Dim ItemIndex As Integer = Connection.Database.TableHandlers.FileStatus.FindIndexByGuid(_Item, _DefaultGuid)
                If ItemIndex = -1 Then
                    ItemIndex = 0
                End If
                RecordCurrentChange(ItemIndex + 1)
            Catch ' Item has been deleted 
                RecordCurrentChange(1)
            End Try
        Else
            ' With no codes, record 0 opens a blank new item.
            If _Item.Count = 0 Then
                RecordCurrentChange(0)
            Else
                RecordCurrentChange(1)
            End If
        End If
        ' Window metrics and the popup menu are set up only after the record is chosen.
        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
        InitialisePopupAction()

    End Sub

    Private Sub Synchronise()

        Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Manage Status Codes", Needle.IconManager.IconStyle.Form)
        Text = oAgora.Translate("@STATUS_COD_MAN") & " [" & Connection.Text & "]"
        rcsRecordIndex.RecordCurrent = _RecordCurrent
        ' Record 0 has no stored item, so the selector is switched into new mode.
        If _RecordCurrent = 0 Then
            rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew
        End If
        SynchroniseFormFromEditItem(True)

    End Sub

    Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)

        ' Copies EditItem into the controls; Enabled applies to all three, and every call shown
        ' passes True.
        IsIgnoreEvents = True

        With rcsRecordIndex
            ' Delete is offered only from the fourth record on, so records 1 to 3 cannot be
            ' deleted here.
            .IsAllowCommandDelete = .RecordCurrent > 3
        End With

        txtName.Enabled = Enabled
        txtName.Text = EditItem.Name

        txtFilterCode.Enabled = Enabled
        txtFilterCode.Text = EditItem.FilterCode

        chkTransferAllowed.Enabled = Enabled
        chkTransferAllowed.Checked = EditItem.IsTransferAllowed
        
        IsIgnoreEvents = False

    End Sub

    ''' <summary>
    ''' Controls are not written back on each keystroke, so this must run before EditItem is
    ''' compared or saved.
    ''' </summary>
    Private Sub SynchroniseEditItemFromForm()

        EditItem.Name = txtName.Text
        EditItem.FilterCode = txtFilterCode.Text
        EditItem.IsTransferAllowed = chkTransferAllowed.Checked

    End Sub

    ''' <summary>
    ''' Value 0 makes a blank item; any other value clones _Item(Value - 1). Only the working item
    ''' changes, so callers run Synchronise afterwards to update the screen.
    ''' </summary>
    Private Sub RecordCurrentChange(ByVal Value As Integer)

        _RecordCurrent = Value

        If Value = 0 Then
            EditItem = New VbmStatusCodeItem
        Else
            EditItem = _Item(_RecordCurrent - 1).Clone
        End If

        oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)

    End Sub

    Private Sub rcsRecordIndex_BeforeAnything(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeAnything

        If _IsIgnoreEvents Then
            Exit Sub
        End If
        ' Each selector action first refreshes the connection's display; if that fails, the action
        ' is cancelled and the form aborts.
        If Not Connection.EnsureDisplayIsUpToDate() Then
            e.Cancel = True
            Abort()
        Else
            Activate()
        End If

    End Sub

    Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeCurrentRecordChange

        ' While aborting, the record change is cancelled; while events are ignored, it goes ahead
        ' without a save check.
        If _IsIgnoreEvents Or _IsAborting Then
            e.Cancel = _IsAborting
            Exit Sub
        End If
        SaveCurrentRecord(e)

    End Sub

    Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange

        If _IsIgnoreEvents Then Exit Sub

        RecordCurrentChange(rcsRecordIndex.RecordCurrent)
        Synchronise()

    End Sub

    ''' <summary>
    ''' Shows a blank item without changing _RecordCurrent; the save path later detects new mode
    ''' through the selector's DisplayMode.
    ''' </summary>
    Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick

        If _IsIgnoreEvents Then Exit Sub

        txtName.Focus()
        EditItem = New VbmStatusCodeItem
        SynchroniseFormFromEditItem(True)
        oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then deletes the code and calls UpdateStatusCodeAll with its Guid and
    ''' 1 inside one transaction. A False result from either step, or an exception, rolls back and
    ''' returns False; True is returned only after the commit.
    ''' </summary>
    Private Function DeleteHelper() As Boolean

        If SafeMessage(oAgora.Translate("@RECORD_DELCUR?"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) <> Windows.Forms.DialogResult.Yes Then
            Return False
        End If

        ' Use transaction, as this is multi-step 

        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try

            If Not Connection.Database.TableHandlers.FileStatus.Delete(EditItem) Then
                Exit Try
            End If

            If Not Connection.Database.TableHandlers.BudgetFile.UpdateStatusCodeAll(EditItem.Guid, 1) Then
                Exit Try
            End If
            ' Commit and change status 
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
            Return True

        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            Exit Try
        End Try

        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False

    End Function

    Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick

        ' The user's current edits are kept in BackupItem, then the stored record is reloaded so
        ' the delete works on the saved values.
        SynchroniseEditItemFromForm()
        Dim BackupItem As VbmStatusCodeItem = EditItem.Clone

        RecordCurrentChange(_RecordCurrent)
        Synchronise()
        Try
            ' Suppresses selector events raised while the list and record count change during the
            ' delete.
            _IsIgnoreEvents = True

            If DeleteHelper() Then
                SynchroniseItems()
                ' After SynchroniseItems the selector's own position is taken as the current
                ' record.
                _RecordCurrent = rcsRecordIndex.RecordCurrent
                RecordCurrentChange(_RecordCurrent)
                Synchronise()
            Else
                ' On a refused or failed delete, the user's unsaved edits are put back on screen.
                EditItem = BackupItem
                Synchronise()
            End If

        Finally
            _IsIgnoreEvents = False
        End Try
        Activate()

    End Sub

    Private Sub rcsRecordIndex_SaveClick(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.SaveClick

        SaveCurrentRecord(e)
        If e.Cancel Then Exit Sub

        If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then
            ' A newly added code is taken to be the last record, matching the move made in
            ' SaveCurrentRecordHelperSave.
            _RecordCurrent = _Item.Count
            Synchronise()
        End If
        
    End Sub

    Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As Needle.Lookup.DetailBasic) Handles rcsRecordIndex.GotoClick

        ' Goto first runs the same save check as a record move, and stops if it is cancelled.
        Dim EventArgs As New Needle.RecordSelector.EventArgs
        SaveCurrentRecord(EventArgs)
        If EventArgs.Cancel Then
            Exit Sub
        End If

        Connection.Database.TableHandlers.FileStatus.GetLookupData(LookupData, "")
        If _RecordCurrent <> 0 Then
            ' Marks the current code in the lookup; record 0 has none to mark.
            LookupData.Item(_RecordCurrent - 1).IsSelected = True
        End If
        Using l As New Needle.LookupBasic(LookupData)
            l.ShowDialog()
            If Not l.IsResultValid Then
                Exit Sub
            End If

            ' The chosen row's Tag holds a 0-based index, so Tag 4 opens record 5. Closing the
            ' lookup without a valid result leaves the record unchanged.
            RecordCurrentChange(CType(l.lvItem.SelectedItems(0).Tag, Integer) + 1)
        End Using
        Synchronise()

        rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsBrowse

    End Sub

    ''' <summary>
    ''' True when the form content equals a fresh default item, that is, nothing has been entered.
    ''' </summary>
    Private Function IsEmpty() As Boolean

        Dim CheckItem As New VbmStatusCodeItem

        SynchroniseEditItemFromForm()

        Return CheckItem.Equals(EditItem)

    End Function

    ''' <summary>
    ''' In new mode the form is compared with a blank item, and otherwise with the stored copy at
    ''' _RecordCurrent - 1.
    ''' </summary>
    Private Function IsEdited() As Boolean

        Dim CheckItem As VbmStatusCodeItem

        If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
            CheckItem = New VbmStatusCodeItem
        Else
            CheckItem = _Item(_RecordCurrent - 1)
            If CheckItem Is Nothing Then
                Return False
            End If
        End If

        SynchroniseEditItemFromForm()
        Return Not CheckItem.Equals(EditItem)

    End Function

    ''' <summary>
    ''' Edited record: Save style validates and saves, Discard does nothing, and any other style
    ''' asks Yes/No/Cancel, where Cancel cancels the move. Unedited record: Save style still
    ''' validates and saves. An empty new record passes, and anything else is validated only, which
    ''' can still cancel the move. The Finally block restores _IsIgnoreEvents even after the early
    ''' Exit Sub.
    ''' </summary>
    Private Sub SaveCurrentRecord(ByRef e As Needle.RecordSelector.EventArgs)

        If _IsIgnoreEvents Then Exit Sub
        Try
            _IsIgnoreEvents = True
            If IsEdited() Then
                Select Case e.Style

                    Case Needle.RecordSelector.EventArgActionStyle.Save
                        SaveCurrentRecordHelperValidateAndSave(e)

                    Case Needle.RecordSelector.EventArgActionStyle.Discard

                    Case Else

                        Select Case SafeMessage(oAgora.Translate("@RECORD_SAVECUR"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)

                            Case Windows.Forms.DialogResult.Cancel
                                e.Cancel = True
                            Case Windows.Forms.DialogResult.Yes
                                SaveCurrentRecordHelperValidateAndSave(e)
                            Case Windows.Forms.DialogResult.No
                                ' Do nothing 
                        End Select

                End Select
            Else
                ' Not _IsEdited 
                If e.Style = Needle.RecordSelector.EventArgActionStyle.Save Then
                    SaveCurrentRecordHelperValidateAndSave(e)
                    Exit Sub
                End If
                If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew And IsEmpty() Then
                    ' Do nothing 
                Else
                    SaveCurrentRecordHelperValidateAndCheckToSave(e)
                End If
            End If
        Finally
            _IsIgnoreEvents = False
        End Try

    End Sub

    Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As Needle.RecordSelector.EventArgs)

        ValidateForm()
        ' A validation failure cancels the pending move without saving.
        If Not oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, ProjectDisplayName, False, False) Then
            e.Cancel = True
            Exit Sub
        End If
        
    End Sub

    Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As Needle.RecordSelector.EventArgs)

        Try
            ' A system message of style BudgetRestructureInProgress exists only while validating
            ' and saving; the Finally block clears system messages with DeleteAll whether
            ' validation fails, the save fails or an exception is thrown.
            Dim SystemMessage As VbmSystemMessageItem = New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
            Connection.Database.TableHandlers.SystemMessage.Add(SystemMessage)

            ValidateForm()
            If Not oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, ProjectDisplayName, False, True) Then
                e.Cancel = True
                Exit Try
            End If

            If Not SaveCurrentRecordHelperSave() Then
                e.Cancel = True
                Exit Try
            End If

        Finally
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()
        End Try

    End Sub

    ''' <summary>
    ''' New mode adds the code, reloads the list and moves from record 0 to the last record;
    ''' otherwise the existing code is updated. Workbook processing status is then reset for all
    ''' files. If the display cannot be brought up to date, the form aborts and Exit Function
    ''' returns False, which cancels the calling action.
    ''' </summary>
    Private Function SaveCurrentRecordHelperSave() As Boolean

        If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then
            If Not Connection.Database.TableHandlers.FileStatus.Add(EditItem) Then
                Return False
            End If
            SynchroniseItems()
            ' From the blank record 0, move to the new code, the last record.
            If _RecordCurrent = 0 Then
                RecordCurrentChange(_Item.Count)
                Synchronise()
            End If
        Else
            Connection.Database.TableHandlers.FileStatus.Update(EditItem)
        End If
        If Not Connection.Database.TableHandlers.BudgetFileWorkbookFile.ResetProcessingStatusAll() Then
            Return False
        End If

        If Not Connection.EnsureDisplayIsUpToDate() Then
            Abort()
            Exit Function
        End If

        Activate()

        SynchroniseItems()
        Return True

    End Function

    Private Sub InitialiseErrorProvider()

        With ErrorProvider1
            ' A padding of -18 draws each error icon inside the right edge of its text box.
            .BlinkStyle = ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(txtName, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtName, -18)
            .SetIconAlignment(txtFilterCode, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtFilterCode, -18)
        End With

    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged

        ' The label previews the translated name; a translation starting with "!!" is replaced by
        ' the raw text.
        Dim NameValue As String = oAgora.Translate(txtName.Text)
        If NameValue.StartsWith("!!") Then
            NameValue = txtName.Text
        End If
        lblNameValue.Text = NameValue

    End Sub

    Private Sub txtName_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating

        ValidateName()

    End Sub

    Private Sub txtFilterCode_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtFilterCode.Validating

        ValidateFilterCode()

    End Sub

    Private Sub ValidateForm()

        ValidateName()
        ValidateFilterCode()

    End Sub

    ''' <summary>
    ''' Checks run in order, and the first failure leaves its error set. A name is mandatory, must
    ''' not match an existing name in new mode only, and may have at most 40 characters, so 41
    ''' characters gives the too-long error.
    ''' </summary>
    Private Sub ValidateName()

        If Not oNeedle.FormValidation.ValidateMandatory(txtName, lblName.Text, ErrorProvider1) Then
            Exit Sub
        End If
        If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then
            If Connection.Database.TableHandlers.FileStatus.FindByName(txtName.Text) IsNot Nothing Then
                ErrorProvider1.SetError(txtName, oAgora.Translate("@ALREADY_EXISTS", New String() {"@STATUS_CODE", txtName.Text}))
                Exit Sub
            End If
        End If
        If txtName.Text.Length > 40 Then
            ErrorProvider1.SetError(txtName, oAgora.Translate("@FIELD_TOO_LONG", New String() {lblName.Text, "40"}))
        Else
            ErrorProvider1.SetError(txtName, "")
        End If

    End Sub

    ''' <summary>
    ''' Same as the name checks, but with no length limit.
    ''' </summary>
    Private Sub ValidateFilterCode()

        If Not oNeedle.FormValidation.ValidateMandatory(txtFilterCode, lblFilterCode.Text, ErrorProvider1) Then
            Exit Sub
        End If
        If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then
            If Connection.Database.TableHandlers.FileStatus.FindByFilterCode(txtFilterCode.Text) IsNot Nothing Then
                ErrorProvider1.SetError(txtFilterCode, oAgora.Translate("@ALREADY_EXISTS", New String() {"@FILTER_CODE", txtFilterCode.Text}))
                Exit Sub
            End If
        End If
        ErrorProvider1.SetError(txtFilterCode, "")

    End Sub

    ''' <summary>
    ''' Also used by the Close item of the popup menu.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdClose.Click

        If _IsIgnoreEvents Then Exit Sub
        If Not Connection.EnsureDisplayIsUpToDate() Then
            Abort()
            Exit Sub
        End If
        Close()

    End Sub

    ''' <summary>
    ''' Window metrics are saved before the save check, so they are stored even when closing is then
    ''' cancelled. The default event style leads to the Yes/No/Cancel prompt for an edited record.
    ''' </summary>
    Private Function Finish() As Boolean

        If _IsAborting Then Return True

        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Dim EventArgs As New Needle.RecordSelector.EventArgs
        SaveCurrentRecord(EventArgs)
        Return Not EventArgs.Cancel

    End Function

    ''' <summary>
    ''' Menu order: the selector's own items, then Help, a separator and Close. The Help icon is
    ''' appended to the image list, so its index is the last one.
    ''' </summary>
    Private Sub InitialisePopupAction()

        rcsRecordIndex.GenerateContextMenuStrip(_ParentBarContextMenu, _ParentBarContextMenuImages)

        With BarItemHelp
            .Text = oAgora.Translate("@HELP&")
            _ParentBarContextMenuImages.Images.Add(oNeedle.SystemIcons.ImageList.Images(0))
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With

        _ParentBarContextMenu.Items.Add(BarItemHelp)

        _ParentBarContextMenu.Items.Add(New ToolStripSeparator)

        With BarItemClose
            .Text = oAgora.Translate("@CLOSE&")
            AddHandler .Click, AddressOf cmdClose_Click
        End With

        _ParentBarContextMenu.Items.Add(BarItemClose)

    End Sub

    Private Sub cmdAction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAction.Click

        If _IsIgnoreEvents Then Exit Sub
        If Not Connection.EnsureDisplayIsUpToDate() Then
            Abort()
            Exit Sub
        End If
        Activate()
        ' Opens the menu near the button's right edge, just below its middle; a 100 by 23 button
        ' gives the point (88, 15).
        _ParentBarContextMenu.Show(cmdAction, New Point(cmdAction.Width - 12, cmdAction.Height \ 2 + 4))

    End Sub

    Private Sub BarItemHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BarItemHelp.Click

        oAgora.HelpDisplay("SYTAREL:WorkbookManager")

    End Sub

    ''' <summary>
    ''' Reloads the list after outside changes while keeping the user's unsaved edits. The current
    ''' code is found again by Guid; if it is gone, the selector switches to a new record with
    ''' events suppressed. If it has moved, the position follows it. The backed-up edits are then
    ''' put back on screen. In new mode only the list is reloaded.
    ''' </summary>
    Public Sub RefreshData()

        If _IsIgnoreEvents Then
            Exit Sub
        End If
        SynchroniseItems()
        If rcsRecordIndex.DisplayMode <> Needle.RecordSelector.DisplayModes.IsNew Then

            SynchroniseEditItemFromForm()
            Dim BackupEditItem As VbmStatusCodeItem = EditItem.Clone

            Dim IndexNumber As Integer = Connection.Database.TableHandlers.FileStatus.FindIndexByGuid(_Item, EditItem.Guid)
            If IndexNumber = -1 Then
                Try
                    _IsIgnoreEvents = True
                    rcsRecordIndex.DoNewClick()
                Finally
                    _IsIgnoreEvents = False
                End Try

            Else

                If IndexNumber + 1 <> _RecordCurrent Then
                    RecordCurrentChange(IndexNumber + 1)
                End If
            End If

            Synchronise()
            EditItem = BackupEditItem
            SynchroniseFormFromEditItem(True)
            Activate()

        End If

    End Sub


    ''' <summary>
    ''' Fetches the list again and keeps the selector's record count in step with it.
    ''' </summary>
    Private Sub SynchroniseItems()

        _Item = Connection.Database.TableHandlers.FileStatus.FindListForManager()
        rcsRecordIndex.RecordCount = _Item.Count

    End Sub

    Public Property DefaultGuid() As String
        Get
            Return _DefaultGuid
        End Get
        Set(value As String)
            _DefaultGuid = value
        End Set
    End Property

End Class
