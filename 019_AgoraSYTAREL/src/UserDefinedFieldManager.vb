' Manages the user-defined fields of one connection in a dialog that moves from record to record.
' A record selector steps through the list loaded from the UserDefinedFields table handler. Each
' step clones the chosen field into EditItem, so edits stay off the list until they are saved.
' Positions are one-based, and 0 means a new, unsaved field. Before the record changes, before a
' save or goto, and when the form closes, SaveCurrentRecord checks EditItem and the values control
' against the stored data and then saves, asks the user, or cancels. _IsIgnoreEvents is raised
' around saves, deletes and refreshes so that selector events fired by that work skip the save
' logic.
Imports Agora.Needle
Imports Agora.Engine

Public Class UserDefinedFieldManager

#Region "Window - Initialisation & Setup"
    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' The stored index chooses the connection through the Connection property, and every
        ' database call in the form goes through that property.
        _ConnectionIndex = ConnectionIndex
    End Sub

    Private _ConnectionIndex As Integer

    Private _RecordCurrent As Integer
    Private _SuperFieldIndex As Integer
    Private EditItem As VbmUserDefinedField
    Private IsIgnoreEvents As Boolean
    Private _WindowMetrics As WindowMetricDetail

    Private _ParentBarContextMenu As System.Windows.Forms.ContextMenuStrip
    Private _ParentBarContextMenuImages As System.Windows.Forms.ImageList
    Private BarItemClose As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BarItemHelp As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' GetForm replaces this on every call, and Form_Closed clears it.
    ''' </summary>
    Private Shared _Instance As UserDefinedFieldManager
    Private _IsAborting As Boolean
    Private _IsInitialised As Boolean
    Private _IsIgnoreEvents As Boolean
    Private _IsSaveInProgressNewRecord As Boolean

    ''' <summary>
    ''' Each call builds a new form and overwrites the shared reference. It never returns a form
    ''' that is already open.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As UserDefinedFieldManager
        _Instance = New UserDefinedFieldManager(ConnectionIndex)
        Return _Instance
    End Function

    Public Sub Abort()
        ' This flag is set before closing, so Finish returns True at once: no save prompt and no
        ' window metrics save. BeforeCurrentRecordChange also cancels any pending move.
        _IsAborting = True
        Me.Close()
    End Sub

    Private Sub Form_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs)
        ' Closing is cancelled when Finish reports a Cancel answer at the save prompt or a failed
        ' validation.
        e.Cancel = Not Me.Finish
    End Sub

    Private Sub Form_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The connection's form controller is told the dialog has gone before the shared instance
        ' is cleared and the form is disposed.
        Connection.FormControllers.UserDefinedFieldManager.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub

#End Region

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' The connection is looked up again on each access, by the stored index into
            ' SytarelMain.ConnectionData.
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        InitialiseForm()
        Synchronise()
    End Sub

    Private Sub Form_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Me.WindowState = FormWindowState.Maximized Then
            Exit Sub
        End If
        If Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        ' In the normal window state the height is pinned to the minimum height, so only the width
        ' can be changed by resizing.
        If Me.Height <> Me.MinimumSize.Height Then Me.Height = Me.MinimumSize.Height
    End Sub

#Region "Window Handlers"
    Private Sub InitialiseForm()

        SytarelMain.oAgora.FormTranslate(Me)

        cmdAction.Text = SytarelMain.oAgora.Translate("@ACTION_APPLY &A")

        ' The list must be loaded before RecordCount is set and a record is chosen. An empty list
        ' starts on record 0 (a blank new field); otherwise the form starts on record 1.
        SynchroniseItems()

        rcsRecordIndex.RecordCount = _Item.Count
        If _Item.Count = 0 Then
            RecordCurrentChange(0)
        Else
            RecordCurrentChange(1)
        End If
        InitialiseCombo()
        udfValuesInitialise()

        ' Window metrics are loaded into the form here, and Finish saves them back when the form
        ' closes without aborting.
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

        InitialisePopupAction()

        _IsInitialised = True

    End Sub

    Private Sub Synchronise()
        Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage User Defined Fields", IconManager.IconStyle.Medium)
        Me.Text = SytarelMain.oAgora.Translate("@BGT_UDF") & " [" & Me.Connection.Text & "]"

        ' Record 0 marks a new field, so the selector switches to its new-record display. For
        ' other positions the mode is left as the selector has it.
        rcsRecordIndex.RecordCurrent = _RecordCurrent
        If _RecordCurrent = 0 Then
            rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew
        End If
        Me.SynchroniseFormFromEditItem(True)
    End Sub

    ''' <summary>
    ''' Copies EditItem into the name and style controls and sets the selector commands. Enabled
    ''' decides whether the name, the style and Save can be edited; every call here passes True.
    ''' PermissionsSubject takes the current user's stored permissions for this field, or All for a
    ''' super-user profile.
    ''' </summary>
    Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)

        Dim BudgetUserItem As VbmBudgetUser
        Dim PermissionsSubject As Integer

        IsIgnoreEvents = True

        Dim User As VbmUser = Me.Connection.Filter.CurrentUser

        ' A user with no BudgetUser row for this field leaves PermissionsSubject at 0 unless the
        ' profile check below grants All.
        BudgetUserItem = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(User.Userid, Me.EditItem.Guid)
        If BudgetUserItem IsNot Nothing Then
            PermissionsSubject = BudgetUserItem.Permissions
        End If
        If SytarelMain.oAgora.User.ProfileGrantsAccessTo(User.Username, (csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER)) Then
            PermissionsSubject = SecuritySettings.VbmSecuritySettingsStyle.All
        End If

        Try
            With rcsRecordIndex
                .IsAllowCommandNew = True
                ' Delete is offered only when at least one field is stored.
                .IsAllowCommandDelete = Not (_Item.Count = 0)
                .IsAllowCommandSave = Enabled
            End With

            txtName.Text = EditItem.UdfName
            txtName.Enabled = Enabled

            SynchroniseComboBox()
            cboStyle.Enabled = Enabled

        Catch ex As Exception

        End Try

        IsIgnoreEvents = False

    End Sub

    ''' <summary>
    ''' Selects the combo entry whose Tag equals EditItem.UdfType. If no entry matches, the previous
    ''' selection stays.
    ''' </summary>
    Private Sub SynchroniseComboBox()
        Dim index As Integer

        For index = 0 To cboStyle.Items.Count - 1
            If CInt(CType(cboStyle.Items(index), ComboBoxItem).Tag) = EditItem.UdfType Then
                cboStyle.SelectedIndex = index
                Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' Reads the controls back into EditItem, so that comparisons and deletes see what the user has
    ''' typed. It relies on a style being selected in the combo.
    ''' </summary>
    Private Sub SynchroniseEditItemFromForm()
        EditItem.UdfName = txtName.Text
        EditItem.UdfType = CInt(CType(cboStyle.SelectedItem, ComboBoxItem).Tag)

    End Sub

    ''' <summary>
    ''' Positions are one-based, so value 3 clones _Item(2). Cloning keeps edits off the loaded
    ''' list, which lets IsEdited compare EditItem with the untouched entry. Value 0 starts a blank
    ''' field. The values control is reloaded and validation errors are cleared for the new record.
    ''' </summary>
    Private Sub RecordCurrentChange(ByVal Value As Integer)
        _RecordCurrent = Value

        If Value = 0 Then
            EditItem = New VbmUserDefinedField()
        Else
            EditItem = _Item(_RecordCurrent - 1).Clone
        End If

        udfValuesInitialise()

        SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)

    End Sub

    Private Sub udfValuesInitialise()
        Dim item As List(Of VbmUserDefinedFieldValue)

        ' The values control receives the values stored for EditItem, along with the connection
        ' index and the field's type.
        item = Connection.Database.TableHandlers.UserDefinedFieldsValues.FindListByUdfGuid(EditItem)
        udfValues.Initialise(_ConnectionIndex, item, EditItem.UdfType)

    End Sub

    ''' <summary>
    ''' Runs before any selector command. If the connection display cannot be brought up to date,
    ''' the command is cancelled and the form closes without saving.
    ''' </summary>
    Private Sub rcsRecordIndex_BeforeAnything(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeAnything
        If _IsIgnoreEvents Then Exit Sub
        If Not Connection.EnsureDisplayIsUpToDate Then
            e.Cancel = True
            Abort()
            Exit Sub
        End If

        Activate()
    End Sub

    Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeCurrentRecordChange
        ' While events are suppressed the move goes ahead, unless the form is aborting, in which
        ' case it is cancelled.
        If (_IsIgnoreEvents Or _IsAborting) Then
            e.Cancel = _IsAborting
            Exit Sub
        End If

        ' Saves or prompts before leaving the record. A Cancel answer or a failed validation sets
        ' e.Cancel, which keeps the selector on this record.
        Me.SaveCurrentRecord(e)
    End Sub
    Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange
        If (_IsIgnoreEvents) Then Exit Sub
        ' Loads the record the selector has moved to, then refreshes the title and the controls.
        Me.RecordCurrentChange(rcsRecordIndex.RecordCurrent)
        Me.Synchronise()
    End Sub


    ''' <summary>
    ''' Starts a blank field without changing _RecordCurrent. The selector's display mode, not the
    ''' position, is what IsEdited and the save path use to treat the record as new.
    ''' </summary>
    Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick
        If (_IsIgnoreEvents) Then Exit Sub
        txtName.Focus()

        EditItem = New VbmUserDefinedField
        Me.SynchroniseFormFromEditItem(True)
        udfValuesInitialise()

        SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)

    End Sub

    Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick
        Dim PrevEditItem As VbmUserDefinedField
        Dim prevUdfValues As List(Of VbmUserDefinedFieldValue)

        ' The current edits and the values are captured first, so they can be put back if the user
        ' declines or the delete fails.
        Me.SynchroniseEditItemFromForm()

        prevUdfValues = udfValues(EditItem.Guid)
        PrevEditItem = EditItem.Clone  ' Store this incase they decide to abort

        ' Reloads the stored copy of the record, so the confirmation message shows the saved name
        ' rather than the edited one.
        RecordCurrentChange(_RecordCurrent)
        Synchronise()

        If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@DELETE_GEN?", "@BGT_UDF&", "&-", EditItem.UdfName), _
                               , _
                           MessageBoxButtons.YesNo, _
                           MessageBoxIcon.Warning) = DialogResult.Yes Then
            Try
                ' Selector events are suppressed while the list is reloaded and the form moves to
                ' another record.
                _IsIgnoreEvents = True
                If Connection.Database.TableHandlers.UserDefinedFields.Delete(EditItem) Then

                    SynchroniseItems()
                    ' After the delete, the selector's own current position becomes the record to
                    ' show.
                    _RecordCurrent = rcsRecordIndex.RecordCurrent

                    RecordCurrentChange(_RecordCurrent)
                    Synchronise()
                    Me.Activate()
                    Exit Sub
                End If
            Finally
                _IsIgnoreEvents = False
            End Try
        End If

        ' Reached when the user answers No or the delete fails: the edits and values from before
        ' the delete are restored.
        EditItem = PrevEditItem
        Synchronise()
        udfValues.RestoreItems(prevUdfValues)

    End Sub

    Private Sub rcsRecordIndex_SaveClick(ByRef e As Agora.Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.SaveClick
        SaveCurrentRecord(e)
        If e.Cancel Then Exit Sub
        ' After a successful save of a new record, the position becomes the last stored record.
        ' For example, with 5 fields stored after the save, record 5 is shown.
        If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then
            _RecordCurrent = _Item.Count
            _IsSaveInProgressNewRecord = True
            Me.Synchronise()
            _IsSaveInProgressNewRecord = False
        End If
    End Sub

    ''' <summary>
    ''' Saves or prompts first, then fills LookupData with every field and preselects the current
    ''' one at index _RecordCurrent - 1. The chosen row's Tag is zero-based, so tag 4 opens record
    ''' 5, and the selector is then put into browse mode.
    ''' </summary>
    Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As Agora.Needle.Lookup.DetailBasic) Handles rcsRecordIndex.GotoClick
        Dim ef As New Agora.Needle.RecordSelector.EventArgs
        Me.SaveCurrentRecord(ef)
        If ef.Cancel Then Exit Sub

        Me.Connection.Database.TableHandlers.UserDefinedFields.GetLookupData(LookupData, "")

        If Not (_RecordCurrent = 0) Then LookupData.Item(_RecordCurrent - 1).IsSelected = True

        LookupData.WindowMetrics.Group = "SYTAREL"
        LookupData.WindowMetrics.KeyId = "wmUdfLookup"
        Using Lookup As New LookupBasic(LookupData)
            Lookup.ShowDialog()
            ' If the lookup closes without a valid choice, the record stays as it was and no
            ' refresh is done.
            If Not Lookup.IsResultValid Then Exit Sub
            Me.RecordCurrentChange(CInt(Lookup.lvItem.SelectedItems.Item(0).Tag) + 1)
        End Using
        Me.Synchronise()
        rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsBrowse


    End Sub
#End Region


#Region "Save Functionality"
    ''' <summary>
    ''' Treats the form as empty when its content equals a freshly built field. An untouched new
    ''' record therefore passes without a prompt.
    ''' </summary>
    Private Function IsEmpty() As Boolean
        Dim EmptyItem As New VbmUserDefinedField

        SynchroniseEditItemFromForm()

        Return EmptyItem.Equals(EditItem)

    End Function

    ''' <summary>
    ''' Compares the form with a blank field for a new record, or with the stored list entry
    ''' otherwise. If the field itself is unchanged, the answer comes from the values control's own
    ''' edit flag.
    ''' </summary>
    Private Function IsEdited() As Boolean
        Dim EditedItem As VbmUserDefinedField

        If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then
            EditedItem = New VbmUserDefinedField
        Else
            ' _RecordCurrent is one-based, so entry _RecordCurrent - 1 is the stored original.
            EditedItem = _Item(_RecordCurrent - 1)
            If EditedItem Is Nothing Then
                Return False
            End If
        End If

        Me.SynchroniseEditItemFromForm()

        If Not EditedItem.Equals(EditItem) Then Return True

        Return udfValues.IsEdited
    End Function

    ''' <summary>
    ''' When edited: Save validates and saves; Delete does nothing, so no save prompt comes before a
    ''' delete; any other action asks Yes/No/Cancel. When not edited: Save still validates and
    ''' saves; any other action only validates, except that a blank new record passes silently.
    ''' </summary>
    Private Sub SaveCurrentRecord(ByRef e As Needle.RecordSelector.EventArgs)
        ' Guards against re-entry, because saving fires selector events of its own. The Finally
        ' block always resets the flag.
        If _IsIgnoreEvents Then Exit Sub

        Try
            _IsIgnoreEvents = True

            If IsEdited() Then
                Select Case e.Style
                    Case Needle.RecordSelector.EventArgActionStyle.Save
                        Me.SaveCurrentRecordHelperValidateAndSave(e)
                    Case Needle.RecordSelector.EventArgActionStyle.Delete
                        ' do nothing so delete happens without asking about save
                    Case Else
                        Select Case SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@RECORD_SAVECUR"), , _
                                           MessageBoxButtons.YesNoCancel, _
                                           MessageBoxIcon.Question)
                            Case Windows.Forms.DialogResult.Yes
                                SaveCurrentRecordHelperValidateAndSave(e)
                            Case Windows.Forms.DialogResult.No
                                ' Do nothing - we just get dumped without saving
                            Case Windows.Forms.DialogResult.Cancel
                                ' cancels both insert/delete new record and current record change
                                e.Cancel = True
                        End Select
                End Select
            Else
                Select Case e.Style
                    Case Needle.RecordSelector.EventArgActionStyle.Save
                        Me.SaveCurrentRecordHelperValidateAndSave(e)
                    Case Else
                        ' Dont need to check for delete here because to get to this 'Else' condition
                        ' the record can't both have to be able to be saved and deleted
                        If (rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew And IsEmpty()) Then
                            ' no need to ask this question as an empty new record is to be expected
                            ' and will be handled later processing wise
                        Else
                            Me.SaveCurrentRecordHelperValidateAndCheckToSave(e)
                        End If
                End Select
            End If
        Finally
            _IsIgnoreEvents = False
        End Try

    End Sub

    ''' <summary>
    ''' Validation without saving: an unedited record that fails validation still blocks the move.
    ''' Only the last flag passed differs from the save path.
    ''' </summary>
    Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As Needle.RecordSelector.EventArgs)
        ValidateForm()
        If Not SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, SytarelMain.ProjectDisplayName, False, False) Then
            e.Cancel = True
            Return
        End If
    End Sub

    Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As Needle.RecordSelector.EventArgs)
        Try
            ' A system message is posted while the save runs. It is removed in Finally whether the
            ' save succeeds, fails validation or throws.
            Dim SystemMessage As New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
            Connection.Database.TableHandlers.SystemMessage.Add(SystemMessage)

            ValidateForm()
            If Not SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, SytarelMain.ProjectDisplayName, False, True) Then
                e.Cancel = True
                Return
            End If
            ' A failed write cancels the selector action, so the user stays on the record.
            If Not SaveCurrentRecordHelperSave() Then e.Cancel = True
        Finally
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()
        End Try
    End Sub

    ''' <summary>
    ''' New records are added and existing ones updated. In both cases the field row and its values
    ''' are written in one transaction, and the first failed step jumps to Err, which rolls back and
    ''' returns False. After the commit, the list and the values control are reloaded.
    ''' </summary>
    Private Function SaveCurrentRecordHelperSave() As Boolean

        If Me.rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then
            SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
            If Not Connection.Database.TableHandlers.UserDefinedFields.Add(EditItem) Then GoTo Err
            If Not Connection.Database.TableHandlers.UserDefinedFieldsValues.Write(EditItem, udfValues(EditItem.Guid)) Then GoTo Err

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)

            SynchroniseItems()
            ' A record inserted from position 0 moves the form to the new record, the last one.
            If _RecordCurrent = 0 Then
                ' If the reload returns 5 fields, record 5 is shown.
                RecordCurrentChange(_Item.Count)
                Synchronise()
            End If

        Else
            SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Me.Connection.Object)
            If Not Connection.Database.TableHandlers.UserDefinedFields.Update(EditItem) Then GoTo Err
            If Not Connection.Database.TableHandlers.UserDefinedFieldsValues.Write(EditItem, udfValues(EditItem.Guid)) Then GoTo Err

            SytarelMain.oAgora.Fenteno.ConnectionCommit(Me.Connection.Object)
        End If
        udfValuesInitialise()


        ' If the display cannot be refreshed, the form aborts. The function then returns the
        ' Boolean default, False, so the caller cancels the action.
        If Not Connection.EnsureDisplayIsUpToDate Then
            Abort()
            Exit Function
        End If

        Activate()
        SynchroniseItems()

        Return True

Err:
        ' Every failed write comes here after its transaction has begun, so the rollback always
        ' matches an open transaction.
        SytarelMain.oAgora.Fenteno.ConnectionRollback(Me.Connection.Object)
        Return False

    End Function

#End Region


#Region "Window Specific"

#Region " Error Provider "

    ''' <summary>
    ''' Places the error icons inside the right edge of the name and style controls by using a
    ''' negative padding.
    ''' </summary>
    Private Sub InitialiseErrorProvider()
        With ErrorProvider1
            .BlinkStyle = ErrorBlinkStyle.NeverBlink

            .SetIconAlignment(txtName, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(txtName, -18)

            .SetIconAlignment(cboStyle, ErrorIconAlignment.MiddleRight)
            .SetIconPadding(cboStyle, -18)

        End With
    End Sub

#End Region

 
#Region " Basic "

#Region " Name "
    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
        ' Validates when focus leaves the name box, so errors show before any save.
        Me.ValidateName()
    End Sub

#End Region


#Region "Form Events - Validation"

    Private Sub ValidateForm()
        Me.ValidateName()

    End Sub

    ''' <summary>
    ''' Checks the name only while the box is enabled. A missing name leaves the mandatory error in
    ''' place. In new-record mode, a stored field with the same name sets a duplicate error. In
    ''' every other case the error is cleared.
    ''' </summary>
    Private Sub ValidateName()
        If Me.txtName.Enabled Then
            If Not SytarelMain.oNeedle.FormValidation.ValidateMandatory(txtName, lblName.Text, ErrorProvider1) Then Exit Sub
            If Me.rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then
                If Connection.Database.TableHandlers.UserDefinedFields.FindByName(Me.txtName.Text) IsNot Nothing Then
                    Me.ErrorProvider1.SetError(txtName, SytarelMain.oAgora.Translate("@EXISTS_NAM_AL%", "@BGT_UDF& &-", txtName.Text))
                    Exit Sub
                End If
            End If
        End If
        ErrorProvider1.SetError(txtName, "")
    End Sub
#End Region

#End Region


#End Region

#Region " Closing & Menus "

    ''' <summary>
    ''' The Close button and the popup menu's Close item share this handler. InitialisePopupAction
    ''' hooks up the menu item.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles cmdClose.Click

        If _IsIgnoreEvents Then Exit Sub

        If Not Connection.EnsureDisplayIsUpToDate Then
            Abort()
            Exit Sub
        End If

        Activate()
        Me.Close()

    End Sub
    ''' <summary>
    ''' Returns True to allow closing. When aborting, everything is skipped. Otherwise the window
    ''' metrics are saved and the record goes through SaveCurrentRecord with fresh event args, so a
    ''' Cancel answer or a failed validation keeps the form open.
    ''' </summary>
    Private Function Finish() As Boolean
        If _IsAborting Then Return True

        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

        Dim ef As New Agora.Needle.RecordSelector.EventArgs
        Me.SaveCurrentRecord(ef)
        Return Not ef.Cancel
    End Function

#End Region

#Region " Popup Menu "

    ''' <summary>
    ''' Builds the action popup: the selector's own commands first, then Help, a separator and
    ''' Close. Help's icon is appended to the shared image list and referenced as its last entry.
    ''' </summary>
    Private Sub InitialisePopupAction()

        rcsRecordIndex.GenerateContextMenuStrip(_ParentBarContextMenu, _ParentBarContextMenuImages)

        With BarItemHelp
            .Text = SytarelMain.oAgora.Translate("@HELP&")
            _ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.SystemIcons.ImageList.Images(0))
            .ImageIndex = (_ParentBarContextMenuImages.Images.Count - 1)
        End With

        _ParentBarContextMenu.Items.Add(BarItemHelp)
        _ParentBarContextMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        With BarItemClose
            .Text = SytarelMain.oAgora.Translate("@CLOSE&")
            AddHandler .Click, AddressOf cmdClose_Click
        End With

        _ParentBarContextMenu.Items.Add(BarItemClose)
    End Sub

    Private Sub cmdAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAction.Click
        If _IsIgnoreEvents Then Exit Sub

        If Not Connection.EnsureDisplayIsUpToDate Then
            Abort()
            Exit Sub
        End If

        Activate()

        ' Shows the popup 12 pixels in from the button's right edge and 4 pixels below its middle.
        ' For example, a 100x24 button gives the point (88, 16).
        _ParentBarContextMenu.Show(cmdAction, New System.Drawing.Point(cmdAction.Width - 12, (cmdAction.Height \ 2) + 4))
    End Sub

    Private Sub BarItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarItemHelp.Click
        SytarelMain.oAgora.HelpDisplay("SYTAREL:UserDefinedFields")
    End Sub
#End Region

    ''' <summary>
    ''' Reloads the list after outside changes while keeping the user's unsaved edits. In browse
    ''' mode the edits are captured and the record is found again by Guid in the new list. If that
    ''' Guid is gone, the selector switches to a new record with its events suppressed. In
    ''' new-record mode only the list is reloaded.
    ''' </summary>
    Public Sub RefreshData()

        Dim NewIndex As Integer
        Dim KeptItem As VbmUserDefinedField

        If _IsIgnoreEvents Then Exit Sub

        SynchroniseItems()

        If rcsRecordIndex.DisplayMode <> (Needle.RecordSelector.DisplayModes.IsNew) Then

            SynchroniseEditItemFromForm()

            KeptItem = EditItem.Clone
            NewIndex = Me.Connection.Database.TableHandlers.UserDefinedFields.FindIndexByGuid(_Item, Me.EditItem.Guid)
            If NewIndex = -1 Then
                ' Record no longer exists on file
                Try
                    _IsIgnoreEvents = True
                    rcsRecordIndex.DoNewClick()
                Finally
                    _IsIgnoreEvents = False
                End Try
            Else
                ' FindIndexByGuid is zero-based, so index 2 is record 3. The form moves only when
                ' that differs from the current position.
                If NewIndex + 1 <> _RecordCurrent Then
                    Me.RecordCurrentChange(NewIndex + 1)
                End If
            End If
            Synchronise()

            ' Whichever path ran above, the captured edits are put back into EditItem and shown in
            ' the controls.
            Me.EditItem = KeptItem
            SynchroniseFormFromEditItem(True)

            Activate()
        End If

    End Sub

    ''' <summary>
    ''' Adds one entry for each VbmUdfStyle value except Invalid. The text comes from
    ''' ConvertStyleToString and the enum value goes in Tag, which the combo sync and the read-back
    ''' both match on.
    ''' </summary>
    Private Sub InitialiseCombo()
        Dim item As ComboBoxItem

        With cboStyle
            .DropDownStyle = ComboBoxStyle.DropDownList
            .Items.Clear()
            .DisplayMember = "Text"

            Dim style As VbmUdfStyle
            style = Nothing
            For Each c As Integer In [Enum].GetValues(GetType(VbmUdfStyle))
                style = CType(c, VbmUdfStyle)
                If style <> VbmUdfStyle.Invalid Then
                    item = New ComboBoxItem(VbmUserDefinedField.ConvertStyleToString(style))
                    item.Tag = style
                    .Items.Add(item)
                End If
            Next

            .SelectedIndex = 0
        End With
    End Sub

    Private Sub cboStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboStyle.SelectedIndexChanged
        ' Passes the new type to the values control on every selection change, including changes
        ' made by SynchroniseComboBox.
        udfValues.StyleChange(CInt(CType(cboStyle.SelectedItem, ComboBoxItem).Tag))
    End Sub

    ''' <summary>
    ''' Reloads the stored fields and the selector's record count. _RecordCurrent positions refer to
    ''' this list.
    ''' </summary>
    Private Sub SynchroniseItems()
        _Item = Connection.Database.TableHandlers.UserDefinedFields.FindList()
        rcsRecordIndex.RecordCount = _Item.Count
    End Sub

    Private _DefaultIsNew As Boolean
    ''' <summary>
    ''' The stored fields in selector order: record n is _Item(n - 1).
    ''' </summary>
    Private _Item As List(Of VbmUserDefinedField)

End Class
