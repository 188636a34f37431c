''' <summary>
''' Manages the contacts of one connection: a form to browse, add, edit and delete them, with the
''' connection taken from SytarelMain.ConnectionData at the given index. The contact list _Item is
''' reloaded from the contact table handler, and the record selector rcsRecordIndex moves through it
''' with a one-based current record, where 0 means a new, unsaved contact. EditItem holds a clone of
''' the displayed record. Synchronise writes it into the text boxes, SynchroniseEditItemFromForm
''' reads edits back, and SaveCurrentRecord compares it with the stored copy to decide whether to
''' prompt, validate or write. _IsIgnoreEvents stops selector and control handlers from acting while
''' the code changes state itself, and _IsAborting lets the form close without saving once the
''' connection reports that its display is out of date.
''' </summary>
Public Class ContactManager

	''' <summary>
	''' Builds a new form on every call and replaces whatever _Instance held, so a second call does
	''' not return the first form.
	''' </summary>
	Public Shared Function GetForm(ConnectionIndex As Integer) As ContactManager
		_Instance = New ContactManager(ConnectionIndex)
		Return _Instance
	End Function

    ''' <summary>
    ''' _IsAborting must be set before Close, because the Closing handler calls Finish, which
    ''' returns True at once when aborting; this skips the metrics save and the save prompt, so the
    ''' form cannot be kept open.
    ''' </summary>
    Public Sub Abort()

        _IsAborting = True
        Me.Close()

    End Sub

#Region "Form Code"

  ''' <summary>
  ''' Resolved through the stored index on every access, so it always reads the current entry in
  ''' ConnectionData rather than a captured object.
  ''' </summary>
  Private ReadOnly Property Connection() As TreeItemConnection
    Get
      Return SytarelMain.ConnectionData(_ConnectionIndex)
    End Get
  End Property

  Private Sub Form_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    ' Finish returns False when the user cancels the save prompt or validation fails on an
    ' explicit save, and that keeps the form open.
    e.Cancel = (Not Finish())

  End Sub

  Private Sub Form_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    InitialiseForm()
    ' Must run after InitialiseForm, which sets _RecordCurrent and EditItem through
    ' RecordCurrentChange; Synchronise only displays those values.
    Synchronise()

  End Sub

  Private Sub Form_Resize(sender As Object, e As System.EventArgs) Handles Me.Resize

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    If Not (Me.WindowState = FormWindowState.Normal) Then Exit Sub
    ' In the Normal state the height is pinned to the minimum height, so only the width can be
    ' resized; minimised and maximised windows are left alone so the pin does not fight those
    ' states.
    If Not (Me.Height = Me.MinimumSize.Height) Then
      Me.Height = Me.MinimumSize.Height
    End If

  End Sub

  Private Sub InitialiseForm()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    SytarelMain.oAgora.FormTranslate(Me)
    ' Set after FormTranslate so that this translated caption replaces whatever FormTranslate gave
    ' the button.
    cmdAction.Text = SytarelMain.oAgora.Translate("@ACTION_APPLY &A")

    '-- Initialise synchronised items list (maintained internal to this form)
    SynchroniseItems()

    rcsRecordIndex.RecordCount = _Item.Count

    '-- Do not want to rely on automatic call to rcsRecordIndex CurrentRecordChanged event as value is already set to currentrecord
    If (_Item.Count = 0) Then
      ' An empty list opens on record 0, a blank new contact; otherwise the first contact is
      ' shown, since record numbers start at 1.
      RecordCurrentChange(0)
    Else
      RecordCurrentChange(1)
    End If

    '-- Set form position from metrics
    SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

    '-- Initialise
    InitialisePopupAction()

  End Sub

  ''' <summary>
  ''' Keeps the current record inside the list after a reload. For example, with record 5 shown and
  ''' the list reloaded to 3 contacts, _RecordCurrent becomes 3 and EditItem becomes a clone of
  ''' _Item(2); if the list is now empty it becomes 0, a blank new contact.
  ''' </summary>
  Private Sub SynchroniseRecordIndex()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    '-- Update the record selector count
    rcsRecordIndex.RecordCount = _Item.Count

    '-- If current record is now outside record index then reset current record
    If (_RecordCurrent > rcsRecordIndex.RecordCount) Then
      _RecordCurrent = rcsRecordIndex.RecordCount
      '-- Do NOT synchronise here as this could cause a potential repeat procedure call loop
      RecordCurrentChange(_RecordCurrent)
    End If

  End Sub

  ''' <summary>
  ''' Refreshes the icon and the title, which carries the connection's text in brackets, then pushes
  ''' _RecordCurrent to the selector and repaints every field from EditItem.
  ''' </summary>
  Private Sub Synchronise()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage Contacts", Agora.Needle.IconManager.IconStyle.Small)
    Me.Text = SytarelMain.oAgora.Translate("@CONTACT_MANAGE") & " [" & Me.Connection.Text & "]"

    rcsRecordIndex.RecordCurrent = _RecordCurrent
    ' Only record 0 switches the selector to IsNew; other records leave the display mode as the
    ' selector or the caller set it.
    If _RecordCurrent = 0 Then rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew
    SynchroniseFormFromEditItem(True)

  End Sub

  ''' <summary>
  ''' Saves the previous _IsIgnoreEvents and restores it instead of resetting to False, so a caller
  ''' that already suppresses events, such as the delete handler, keeps them suppressed after the
  ''' fields are filled.
  ''' </summary>
  Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    Dim wasIgnoringEvents As Boolean = _IsIgnoreEvents
    _IsIgnoreEvents = True
    ' Delete is only offered when at least one stored contact exists.
    rcsRecordIndex.IsAllowCommandDelete = Not (_Item.Count = 0)

    txtName.Enabled = Enabled
    txtName.Text = EditItem.Name

    txtDescription.Enabled = Enabled
    txtDescription.Text = EditItem.Description

    txtEmail.Enabled = Enabled
    txtEmail.Text = EditItem.Email

    txtTelephone.Enabled = Enabled
    txtTelephone.Text = EditItem.Telephone

    txtFacsimile.Enabled = Enabled
    txtFacsimile.Text = EditItem.Facsimile

    _IsIgnoreEvents = wasIgnoringEvents

  End Sub

  ''' <summary>
  ''' Copies the five text boxes into EditItem; IsEmpty, IsEdited, the delete handler and
  ''' RefreshData call this first so their comparisons and clones see the user's unsaved typing.
  ''' </summary>
  Private Sub SynchroniseEditItemFromForm()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    EditItem.Name = txtName.Text
    EditItem.Description = txtDescription.Text
    EditItem.Email = txtEmail.Text
    EditItem.Telephone = txtTelephone.Text
    EditItem.Facsimile = txtFacsimile.Text

  End Sub

  ''' <summary>
  ''' Value is a one-based record number: 0 gives a fresh VbmContact, and otherwise EditItem is a
  ''' clone of _Item(Value - 1), so record 3 clones _Item(2). Cloning keeps the list entry unchanged
  ''' as the baseline IsEdited compares against. Error icons are cleared, but the controls are not
  ''' repainted; callers follow with Synchronise.
  ''' </summary>
  Private Sub RecordCurrentChange(ByVal Value As Integer)

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    _RecordCurrent = Value

    If Value = 0 Then
      EditItem = New VbmContact
    Else
      EditItem = _Item(_RecordCurrent - 1).Clone()
    End If
    SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)

  End Sub

#Region "RecordbarEvents"

  Private Sub rcsRecordIndex_BeforeAnything(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeAnything

    '-- ------------------------------------------------------------------------------
    '-- Purpose : --
    '-- ------------------------------------------------------------------------------
    If (_IsIgnoreEvents) Then Exit Sub

    ' Runs before any selector action; if the connection's display is stale, the action is
    ' cancelled and the form aborts without saving.
    If Not Me.Connection.EnsureDisplayIsUpToDate Then
      e.Cancel = True
      Me.Abort()
      Exit Sub
    End If

    Activate()

  End Sub

  Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeCurrentRecordChange

    '-- ------------------------------------------------------------------------------
    '-- Purpose : --
    '-- ------------------------------------------------------------------------------
    If (_IsIgnoreEvents Or _IsAborting) Then
      ' While suppressed, the move goes through unless the form is aborting, in which case it is
      ' cancelled.
      e.Cancel = _IsAborting
      Exit Sub
    End If

    ' SaveCurrentRecord may set e.Cancel, either from the Cancel button of the save prompt or from
    ' failed validation, and that stops the move to the other record.
    SaveCurrentRecord(e)

  End Sub

  ''' <summary>
  ''' The order matters: clamp the position to the list, then load the record the selector now
  ''' points at, then repaint.
  ''' </summary>
  Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------
    If _IsIgnoreEvents Then Exit Sub

    '-- Update the record selector info
    SynchroniseRecordIndex()

    '-- Update the records fields
    RecordCurrentChange(rcsRecordIndex.RecordCurrent)

    Synchronise()

  End Sub

  ''' <summary>
  ''' Shows a blank contact without changing _RecordCurrent or _Item; nothing is stored until a save
  ''' adds it.
  ''' </summary>
  Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    If _IsIgnoreEvents Then Exit Sub

    '-- Change the form to display the Add New record
    txtName.Focus()
    EditItem = New VbmContact
    SynchroniseFormFromEditItem(True)
    SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)

  End Sub

  ''' <summary>
  ''' Returns True only when the user confirms and every delete step succeeds. Before the
  ''' confirmation, a report lists the budgets, cost centres and workbooks linked to the contact's
  ''' Guid. The deletes then run inside one connection transaction: the contact, then its budgets,
  ''' budget groups and budget files. The first step returning False or throwing leads to a rollback
  ''' and a False result.
  ''' </summary>
  Private Function DeleteHelper() As Boolean

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    Dim RelaySummary As System.Text.StringBuilder

    Dim ContactDeleteList As System.Collections.Generic.List(Of VbmBudgetItem) = Me.Connection.Database.TableHandlers.Budget.FindListByContactGuid(EditItem.Guid)
    Dim CostCentreDeleteList As System.Collections.Generic.List(Of VbmBudgetGroupItem) = Me.Connection.Database.TableHandlers.BudgetGroup.FindListByContactGuid(EditItem.Guid)
    Dim WorkbookDeleteList As System.Collections.Generic.List(Of VbmBudgetFileItemHelperWorkbook) = Me.Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindListByContactGuid(EditItem.Guid)

    Dim x As Integer

    ' The report appears only when something references the contact; the confirmation prompt
    ' follows either way.
    If Not (ContactDeleteList.Count = 0) Or Not (WorkbookDeleteList.Count = 0) Or Not (CostCentreDeleteList.Count = 0) Then

      RelaySummary = New System.Text.StringBuilder
      RelaySummary.AppendLine(SytarelMain.oAgora.Translate("@CLEAR_INFO", "@CONTACT"))

      If Not (ContactDeleteList.Count = 0) Then
        RelaySummary.Append(vbCrLf)
        RelaySummary.Append(SytarelMain.oAgora.Translate("@BGT_BUDGETS") & " :" & vbCrLf)
        For x = 0 To ContactDeleteList.Count - 1
          RelaySummary.Append(ContactDeleteList(x).Name & vbCrLf)
        Next
      End If

      If Not (CostCentreDeleteList.Count = 0) Then
        RelaySummary.Append(vbCrLf)
        RelaySummary.Append(SytarelMain.oAgora.Translate("@BGT_CCENTRES") & " :" & vbCrLf)
        For x = 0 To CostCentreDeleteList.Count - 1
          RelaySummary.Append(CostCentreDeleteList(x).Name & vbCrLf)
        Next
      End If

      If Not (WorkbookDeleteList.Count = 0) Then
        RelaySummary.Append(vbCrLf)
        RelaySummary.Append(SytarelMain.oAgora.Translate("@WORKBOOKS") & " :" & vbCrLf)
        For x = 0 To WorkbookDeleteList.Count - 1
          ' Workbook entries are named from their File, unlike budgets and cost centres, which
          ' carry a Name of their own.
          RelaySummary.Append(WorkbookDeleteList(x).File.Name & vbCrLf)
        Next
      End If

      ' The metric key ends with the connection index, so each connection's delete report keeps
      ' its own window position and size.
      Dim wmFiltered As New Agora.Needle.WindowMetricDetail("SYTAREL", "wmContactDeleteReport" & Me.Connection.AlchemyConnectionIndex.ToString)
      SytarelMain.oNeedle.Report(SytarelMain.oAgora.Translate("@DEL_REPORT"), wmFiltered, RelaySummary.ToString, AddressOf BudgetHelper.HelpClick)

    End If

    If (SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@RECORD_DELCUR?"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) = System.Windows.Forms.DialogResult.Yes) Then

      ' The transaction is begun only after the user answers Yes, so a No answer needs no
      ' rollback.
      SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)

      Try

        If Me.Connection.Database.TableHandlers.Contact.Delete(EditItem) Then

          If Me.Connection.Database.TableHandlers.Budget.DeleteContactGuid(EditItem.Guid) Then
            If Me.Connection.Database.TableHandlers.BudgetGroup.DeleteContactGuid(EditItem.Guid) Then
              If Me.Connection.Database.TableHandlers.BudgetFile.DeleteContactGuid(EditItem.Guid) Then

                SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
                ' The pack runs after the commit, outside the transaction, once all four deletes
                ' are final.
                FoxProException.PackAfterContactDelete(Me.Connection)

                Return True

              End If
            End If
          End If
        End If

      Catch ex As Exception
        ' An exception is only logged as a warning; control falls through to the rollback and the
        ' False result.
        SytarelMain.oAgora.Debug.Warning(ex.Message)
      End Try

      ' Reached when any delete step returns False or throws, so partial deletes are undone.
      SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)

    End If

    Return False

  End Function

  ''' <summary>
  ''' Deletes the record stored at the current position, not the typed values, and keeps the user's
  ''' edits if the delete does not happen.
  ''' </summary>
  Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    Dim oContact As VbmContact

    SynchroniseEditItemFromForm()
    ' This clone of the edited state is restored if the delete is declined or fails, so unsaved
    ' typing is not lost.
    oContact = EditItem.Clone()

    '-- Get the record to delete
    RecordCurrentChange(_RecordCurrent)
    ' Reloads the stored record from _Item so DeleteHelper works on the stored contact and its
    ' Guid.
    Synchronise()

    Try
      '-- Stop recursive loop
      _IsIgnoreEvents = True

      ' Events stay suppressed through the report, the prompts and the repaint, so selector
      ' handlers raised meanwhile do nothing.
      If DeleteHelper() Then
        '-- Update the dynamic list
        SynchroniseItems()

        '-- Delete the record
        _RecordCurrent = rcsRecordIndex.RecordCurrent
        RecordCurrentChange(_RecordCurrent)
        Synchronise()

      Else
        ' EditItem is the restored clone; Synchronise repaints it without reloading from _Item.
        EditItem = oContact
        Synchronise()

      End If

    Finally
      ' Reset to False, not to an earlier value, once the delete finishes or throws.
      _IsIgnoreEvents = False
    End Try

    Activate()

  End Sub

  ''' <summary>
  ''' After an explicit save of a new contact, the form moves to the last record. For example, with
  ''' 4 contacts before the save, _Item.Count becomes 5 and record 5 is shown, because the helper
  ''' reloads _Item after the add.
  ''' </summary>
  Private Sub rcsRecordIndex_SaveClick(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.SaveClick

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    SaveCurrentRecord(e)
    If e.Cancel Then Exit Sub

    If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
      _RecordCurrent = _Item.Count
      Synchronise()
    End If

  End Sub

  ''' <summary>
  ''' Saves or discards pending edits first, then opens a lookup of contacts with the current one
  ''' preselected and moves to the contact the user picks.
  ''' </summary>
  Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As Agora.Needle.Lookup.DetailBasic) Handles rcsRecordIndex.GotoClick

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    Dim oEventArgs As New Agora.Needle.RecordSelector.EventArgs
    Dim selData As Agora.Needle.LookupBasic

    '-- Save changes before moving to new record
    SaveCurrentRecord(oEventArgs)
    If oEventArgs.Cancel Then Exit Sub

    '-- Set Lookup Data
    Me.Connection.Database.TableHandlers.Contact.GetLookupData(LookupData, "")

    '-- Set currently selected item
    If (_RecordCurrent <> 0) Then LookupData.Item(_RecordCurrent - 1).IsSelected = True

    selData = New Agora.Needle.LookupBasic(LookupData)
    Try
      selData.ShowDialog()

      ' A cancelled lookup exits from inside the Try, so the dialog is still disposed but the
      ' record and display stay as they were.
      If Not selData.IsResultValid Then Exit Sub

      '-- Update the records fields
      RecordCurrentChange(CInt(selData.lvItem.SelectedItems(0).Tag) + 1)
    Finally
      selData.Dispose()
    End Try
    Synchronise()
    ' The picked record is always 1 or more, so the selector is put back in browse mode after the
    ' repaint.
    rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsBrowse

  End Sub
#End Region

#Region "Save Routines"

  ''' <summary>
  ''' Always copies the form into EditItem first; the result compares that with a fresh VbmContact,
  ''' so it is True when nothing has been typed into a new record.
  ''' </summary>
  Private Function IsEmpty() As Boolean

    ' ------------------------------------------------------------------------------
    ' Purpose : Function tests if the form field values are empty, excluding the raw 
    '           field value.
    '           This function is used for the new record when changing the current 
    '           record and must test if the record should be saved.
    ' ------------------------------------------------------------------------------

    Dim oItem As New VbmContact

    SynchroniseEditItemFromForm()
    Return oItem.Equals(EditItem)

  End Function

  ''' <summary>
  ''' The baseline is a fresh VbmContact in IsNew mode, or the stored list entry otherwise; a
  ''' missing stored entry counts as unedited.
  ''' </summary>
  Private Function IsEdited() As Boolean

    ' ------------------------------------------------------------------------------
    ' Purpose : Function tests if the displayed data has been changed
    ' ------------------------------------------------------------------------------

    Dim CheckEdit As VbmContact

    '-- Get the record to be compared against
    If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
      CheckEdit = New VbmContact
    Else
      CheckEdit = _Item(_RecordCurrent - 1)
      If (CheckEdit Is Nothing) Then Return False
    End If

    SynchroniseEditItemFromForm()
    Return Not (CheckEdit.Equals(EditItem))

  End Function

  ''' <summary>
  ''' Does nothing if events are already suppressed, so calls raised inside a save do not repeat it;
  ''' it suppresses them itself until the Finally. An edited record saves on an explicit Save, is
  ''' dropped on Discard, and otherwise asks Yes, No or Cancel, with Cancel setting e.Cancel. An
  ''' unedited record still saves on an explicit Save, skips an empty new record, and otherwise only
  ''' validates.
  ''' </summary>
  Private Sub SaveCurrentRecord(ByRef e As Agora.Needle.RecordSelector.EventArgs)

    ' ------------------------------------------------------------------------------
    ' Purpose : Function tests if the current record form has been change, if so 
    '           the user is prompted to save changed data
    '           Returns "False" to prompt for abort, ie if changes exist in the
    '           current record then the user will be prompted to save the data
    '           with options to ignore changes and discard or as appropriate to
    '           abort the action triggered.
    '           The display refreshes from DB after saving is attempted.
    '           If the save action is OK then this becomes irrelevent.
    ' ------------------------------------------------------------------------------

    If (_IsIgnoreEvents) Then Exit Sub

    Try
      _IsIgnoreEvents = True

      Select Case IsEdited()

        Case True

          '-- Record has been edited
          Select Case e.Style
            Case Agora.Needle.RecordSelector.EventArgActionStyle.Save
              SaveCurrentRecordHelperValidateAndSave(e)

            Case Agora.Needle.RecordSelector.EventArgActionStyle.Discard
              '-- no action

            Case Else
              '-- prompt to save
              Select Case SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@RECORD_SAVECUR"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                Case System.Windows.Forms.DialogResult.Yes
                  SaveCurrentRecordHelperValidateAndSave(e)
                  ' Exit Sub inside the Try still runs the Finally, so _IsIgnoreEvents is reset.
                  Exit Sub

                Case System.Windows.Forms.DialogResult.No
                  '-- Do NOT save, just continue

                Case System.Windows.Forms.DialogResult.Cancel
                  e.Cancel = True

              End Select
          End Select

        Case False
          '-- Wahey, nothing to save
          '-- Check an explicit save was requested
          If (e.Style = Agora.Needle.RecordSelector.EventArgActionStyle.Save) Then
            SaveCurrentRecordHelperValidateAndSave(e)
          ElseIf (rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew) And (IsEmpty()) Then
            '-- don't save if not an explicit save AND the data is empty
          Else
            ' Even an unchanged record must pass validation before the user can move on; no write
            ' takes place.
            SaveCurrentRecordHelperValidateAndCheckToSave(e)
          End If

      End Select

    Finally
      _IsIgnoreEvents = False
    End Try

  End Sub

  ''' <summary>
  ''' Validates without writing, and sets e.Cancel when ValidateFormForContinue refuses to continue.
  ''' </summary>
  Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As Agora.Needle.RecordSelector.EventArgs)

    '-- ------------------------------------------------------------------------------
    '-- Purpose : Perform save without warning or asking user if no change detected
    '--           Error check before saving
    '-- ------------------------------------------------------------------------------

    '-- Error check
    ValidateForm()
    If Not (SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, SytarelMain.ProjectDisplayName, False, False)) Then
      e.Cancel = True
      Exit Sub
    End If

  End Sub

  ''' <summary>
  ''' Validates and writes the record, setting e.Cancel on failed validation or a failed write. A
  ''' BudgetRestructureInProgress system message is added for the duration and cleared with
  ''' DeleteAll in the Finally, whatever the outcome.
  ''' </summary>
  Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As Agora.Needle.RecordSelector.EventArgs)

    '-- ------------------------------------------------------------------------------
    '-- Purpose : Perform save
    '--           Error check before saving
    '-- ------------------------------------------------------------------------------

    Try

      '-- Ensure that no events occur that require us to start saving
      Me.Connection.Database.TableHandlers.SystemMessage.Add(New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress))

      '-- Error check
      ValidateForm()
      ' Same call as the check-only helper except for its last argument, True here.
      If Not (SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, SytarelMain.ProjectDisplayName, False, True)) Then
        e.Cancel = True
        Exit Sub
      End If

      '-- OK - do the save
      If Not (SaveCurrentRecordHelperSave()) Then
        e.Cancel = True
        Exit Sub
      End If

    Finally
      Me.Connection.Database.TableHandlers.SystemMessage.DeleteAll()
    End Try

  End Sub

  ''' <summary>
  ''' Adds the record in IsNew mode, or updates the stored record otherwise, then checks the
  ''' connection and reloads _Item. A failed add returns False, so the caller sets e.Cancel.
  ''' </summary>
  Private Function SaveCurrentRecordHelperSave() As Boolean
    '-- ------------------------------------------------------------------------------
    '-- Purpose : Update Database 
    '-- ------------------------------------------------------------------------------

    '-- Write the values to the database
    If (rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew) Then

      '-- Add a new record
      If Not Me.Connection.Database.TableHandlers.Contact.Add(EditItem) Then
        Return False
      End If

      '-- Update the dynamic list
      SynchroniseItems()

      ' From record 0, the new contact, the last in the list, is loaded.
      If (_RecordCurrent = 0) Then

        '-- Set new current record
        RecordCurrentChange(_Item.Count)
        Synchronise()

      End If

    Else

      '-- Update the current record
      Me.Connection.Database.TableHandlers.Contact.Update(EditItem)

    End If

    ' A stale display aborts the form; Return Nothing in a Boolean function yields False, so the
    ' caller also cancels.
    If Not (Me.Connection.EnsureDisplayIsUpToDate()) Then
      Me.Abort()
      Return Nothing
    End If

    '-- Ensure that the user is aware 
    '-- Data changes will start taking effect 
    Activate()
    ' Reloads _Item so the stored copy matches what was just written, and IsEdited then sees no
    ' difference.
    SynchroniseItems()
    Return True

  End Function

#End Region

#Region "ErrorProvider"

  ''' <summary>
  ''' Puts each error icon at the right of its text box and pulls it 18 pixels inside the box with
  ''' negative padding, stopping icons from blinking.
  ''' </summary>
  Private Sub InitialiseErrorProvider()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    With ErrorProvider1
      .BlinkStyle = ErrorBlinkStyle.NeverBlink
      .SetIconAlignment(txtName, ErrorIconAlignment.MiddleRight)
      .SetIconPadding(txtName, -18)
      .SetIconAlignment(txtDescription, ErrorIconAlignment.MiddleRight)
      .SetIconPadding(txtDescription, -18)
      .SetIconAlignment(txtEmail, ErrorIconAlignment.MiddleRight)
      .SetIconPadding(txtEmail, -18)
      .SetIconAlignment(txtTelephone, ErrorIconAlignment.MiddleRight)
      .SetIconPadding(txtTelephone, -18)
      .SetIconAlignment(txtFacsimile, ErrorIconAlignment.MiddleRight)
      .SetIconPadding(txtFacsimile, -18)
    End With

  End Sub

  ''' <summary>
  ''' The Validating handlers only set or clear error icons and never set e.Cancel, so focus may
  ''' always leave the box.
  ''' </summary>
  Private Sub txtNameFirst_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    ValidateName()

  End Sub

  Private Sub txtEmail_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtEmail.Validating

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    ValidateEmail()

  End Sub

  ''' <summary>
  ''' Runs both checks so every field's error is set on ErrorProvider1 before
  ''' ValidateFormForContinue receives it.
  ''' </summary>
  Private Sub ValidateForm()

    '-- ------------------------------------------------------------------------------
    '-- Purpose : 
    '-- ------------------------------------------------------------------------------

    ValidateName()
    ValidateEmail()

  End Sub

  Private Sub ValidateName()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    If Not (SytarelMain.oNeedle.FormValidation.ValidateMandatory(txtName, lblName.Text, ErrorProvider1)) Then Exit Sub

    ' The duplicate-name lookup runs only for a new contact; an existing contact keeps its name
    ' without a check against itself.
    If (rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew) Then
      If Not (Me.Connection.Database.TableHandlers.Contact.FindByName(txtName.Text) Is Nothing) Then
        ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@ALREADY_EXISTS", New String() {"@CONTACT", txtName.Text}))
        Exit Sub
      End If
    End If

    ' An empty message clears the name's error icon.
    ErrorProvider1.SetError(txtName, "")

  End Sub

  Private Sub ValidateEmail()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    If Not (SytarelMain.oNeedle.FormValidation.ValidateMandatory(txtEmail, lblEmail.Text, ErrorProvider1)) Then Exit Sub
    ' Checks the mandatory address against a 255-character limit; a bad address shows the
    ' translated invalid-value message with the text entered.
    If Not (SytarelMain.oNeedle.CheckEmailAddressBasic(txtEmail.Text, 255, True)) Then
      ErrorProvider1.SetError(txtEmail, SytarelMain.oAgora.Translate("@INVALID_GEN", "@VALUE", txtEmail.Text))
      Exit Sub
    End If

    ErrorProvider1.SetError(txtEmail, "")

  End Sub

#End Region

#Region "Closing"

  ''' <summary>
  ''' Also serves as the handler for the popup menu's Close item. A stale connection aborts, closing
  ''' without the save prompt; otherwise Close leads to Finish and its save check.
  ''' </summary>
  Private Sub cmdClose_Click(sender As Object, e As System.EventArgs) Handles cmdClose.Click

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    If _IsIgnoreEvents Then Exit Sub

    If Not (Me.Connection.EnsureDisplayIsUpToDate()) Then
      Me.Abort()
      Exit Sub
    End If

    Me.Close()

  End Sub

  ''' <summary>
  ''' Returns True when the form may close. Window metrics are saved before the save check, so they
  ''' are kept even when the user cancels the close.
  ''' </summary>
  Private Function Finish() As Boolean

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    Dim e As New Agora.Needle.RecordSelector.EventArgs

    '-- We may have aborted earlier
    If _IsAborting Then Return True

    '-- Save window state etc
    SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

    '-- Save the data
    SaveCurrentRecord(e)
    ' e starts with no Style set, so an edited record goes to the Yes, No or Cancel prompt, and
    ' Cancel keeps the form open.
    Return Not (e.Cancel)

  End Function

#End Region

#Region "Popup Bar Action"
  Private BarItemClose As ToolStripMenuItem
  ''' <summary>
  ''' BarItemHelp is declared WithEvents so its Handles clause applies; BarItemClose is wired with
  ''' AddHandler.
  ''' </summary>
  Private WithEvents BarItemHelp As ToolStripMenuItem

  ''' <summary>
  ''' Builds the popup menu: the selector's own items first, then Help with its image, a separator
  ''' and Close.
  ''' </summary>
  Private Sub InitialisePopupAction()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    Dim img As Image

    '-- Setup the Record bar context menu actions
    rcsRecordIndex.GenerateContextMenuStrip(_ParentBarContextMenu, _ParentBarContextMenuImages)

    With Me.BarItemHelp
      .Text = SytarelMain.oAgora.Translate("@HELP&")
      img = SytarelMain.oNeedle.SystemIcons.ImageList.Images(0)
      _ParentBarContextMenuImages.Images.Add(img)
      ' The help image was just appended, so its index is Count - 1.
      .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
    End With
    _ParentBarContextMenu.Items.Add(Me.BarItemHelp)

    '-- Add the Needle ActionBarMain items to the Bar context menu
    _ParentBarContextMenu.Items.Add(New ToolStripSeparator)
    With Me.BarItemClose
      .Text = SytarelMain.oAgora.Translate("@CLOSE&")
      AddHandler .Click, AddressOf Me.cmdClose_Click
    End With
    _ParentBarContextMenu.Items.Add(Me.BarItemClose)

  End Sub

  ''' <summary>
  ''' Refreshes the record count and shows the popup menu next to the button, after checking that
  ''' the connection is current.
  ''' </summary>
  Private Sub cmdAction_Click(sender As Object, e As System.EventArgs) Handles cmdAction.Click

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    If _IsIgnoreEvents Then Exit Sub

    '-- This check ensures that if the Analysis file being worked on is "kicked-out"
    '-- by another user between components this is detected here rather than later
    '-- (when it may be potentially more difficult to handle gracefully)
    If Not (Me.Connection.EnsureDisplayIsUpToDate()) Then
      Me.Abort()
      Exit Sub
    End If

    Activate()

    SynchroniseRecordIndex()
    Activate()

    ' The menu opens at the button's right edge, vertically centred. For an 80 by 24 button the
    ' point is (68, 16), using integer division for the height.
    _ParentBarContextMenu.Show(cmdAction, New System.Drawing.Point(cmdAction.Width - 12, cmdAction.Height \ 2 + 4))

  End Sub

  Private Sub BarItemHelp_Click(sender As Object, e As System.EventArgs) Handles BarItemHelp.Click

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    SytarelMain.oAgora.HelpDisplay("SYTAREL:ContactManager")

  End Sub

#End Region

#End Region

    ''' <summary>
    ''' Reloads the list after outside changes while keeping the user's typing. In IsNew mode the
    ''' form is left alone. Otherwise the displayed record is found again by Guid; if it is gone the
    ''' form switches to a new record, and if it moved the position follows it. For example, a
    ''' contact at record 4 with an earlier contact deleted elsewhere gives FindIndexByGuid 2 and
    ''' record 3.
    ''' </summary>
    Public Sub RefreshData()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    If (_IsIgnoreEvents) Then Exit Sub

    '-- Update the dynamic list
    SynchroniseItems()

    If rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
      ' leave view unaltered since we are adding a new record
    Else

      '-- Prepare to store the record for potential reuse in its edited state
      SynchroniseEditItemFromForm()
      Dim displayedEditItem As VbmContact = EditItem.Clone()

      '-- Once the update has been completed we need to reset the record position and data record
      Dim resultIndex As Integer = Me.Connection.Database.TableHandlers.Contact.FindIndexByGuid(_Item, EditItem.Guid)

      If resultIndex = -1 Then
        Try
          _IsIgnoreEvents = True
          ' Events are suppressed, so selector handlers raised by DoNewClick exit at once instead
          ' of saving or prompting.
          rcsRecordIndex.DoNewClick()
        Finally
          _IsIgnoreEvents = False
        End Try
      Else
        Dim newRecordCurrent As Integer = resultIndex + 1

        '-- Update the record position
        If newRecordCurrent = _RecordCurrent Then
          ' no need to change
        Else
          RecordCurrentChange(newRecordCurrent)
        End If
      End If

      Synchronise()
      '-- Restore the work in progress
      EditItem = displayedEditItem
      ' The edited clone is put back after Synchronise, so outside reloads do not overwrite
      ' unsaved changes on screen.
      SynchroniseFormFromEditItem(True)
      Activate()
    End If

  End Sub

  ''' <summary>
  ''' Replaces _Item with a fresh list and updates the count only; _RecordCurrent is left untouched,
  ''' so callers adjust the position themselves.
  ''' </summary>
  Private Sub SynchroniseItems()

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    _Item = Me.Connection.Database.TableHandlers.Contact.FindListForManager()
    rcsRecordIndex.RecordCount = _Item.Count

  End Sub

#Region "Fields Private"

    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' Only the index is kept; Connection resolves it on each use.
        _ConnectionIndex = ConnectionIndex
    End Sub

    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' One-based position in _Item; 0 means a new, unsaved contact.
    ''' </summary>
    Private _RecordCurrent As Integer
    Private _SuperFieldIndex As Integer
    ''' <summary>
    ''' A working copy, never the list entry itself, so edits do not change _Item until a save
    ''' reloads it.
    ''' </summary>
    Private EditItem As VbmContact

    Private IsIgnoreEvents As Boolean

    ''' <summary>
    ''' The window position and size record read by LoadToForm on load and written by SaveFromForm
    ''' in Finish.
    ''' </summary>
    Private _WindowMetrics As Agora.Needle.WindowMetricDetail
    ''' <summary>
    ''' The popup menu shown by the action button; its image list holds the icons its items refer
    ''' to.
    ''' </summary>
    Private _ParentBarContextMenu As ContextMenuStrip
    Private _ParentBarContextMenuImages As ImageList

#End Region

    ''' <summary>
    ''' Tells the connection's form controller that the form has closed, clears the shared instance
    ''' and disposes the form.
    ''' </summary>
    Private Sub Form_Closed(sender As Object, e As EventArgs) Handles Me.Closed

    ' ------------------------------------------------------------------------------
    ' Purpose : --
    ' ------------------------------------------------------------------------------

    Connection.FormControllers.ContactManager.FormClosed()
    _Instance = Nothing
    Me.Dispose()

  End Sub

#Region "Fields Shared/Static"
  ''' <summary>
  ''' Set by GetForm and cleared when the form closes.
  ''' </summary>
  Private Shared _Instance As ContactManager
#End Region

  ''' <summary>
  ''' Once True, Finish allows closing without metrics or saving, and record moves are cancelled.
  ''' </summary>
  Private _IsAborting As Boolean


  ''' <summary>
  ''' While True, the selector, button and refresh handlers return early; SaveCurrentRecord and the
  ''' delete handler set it around their work.
  ''' </summary>
  Private _IsIgnoreEvents As Boolean

  ''' <summary>
  ''' The stored contacts in FindListForManager order; record n is _Item(n - 1).
  ''' </summary>
  Private _Item As System.Collections.Generic.List(Of VbmContact)

End Class
