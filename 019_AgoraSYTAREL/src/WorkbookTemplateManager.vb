' Runs a record-by-record dialog for the workbook templates of one connection, where each template
' is a name plus the compressed bytes of a workbook file. The record selector drives navigation.
' Before a move, SaveCurrentRecord compares the form with the stored entry and then saves, prompts
' or validates. After the move, RecordCurrentChange loads the chosen entry into EditItem and
' Synchronise redraws the controls. Record numbers are 1-based positions in _Item, and 0 stands
' for a new record that is not yet saved. Choosing or typing a file runs PrepareEditItem, which
' copies the file to a temp folder, resaves it through oExcel and stores the compressed result in
' EditItem. While the code changes the selector or saves, the _IsIgnoreEvents flag keeps the
' handlers from running again.
Imports Agora.Needle
Imports Agora.Needle.Lookup
Imports System.Windows.Forms
Imports System.IO
Imports Xceed.Compression


Partial Public Class WorkbookTemplateManager
    Inherits Form

#Region "Attributes"
    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' Only the index is kept; the Connection property resolves it through ConnectionData on
        ' every access.
        _ConnectionIndex = ConnectionIndex
    End Sub

    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' 1-based position of the shown record in _Item; 0 means a new record, so _Item(_RecordCurrent
    ''' - 1) is read only when this is above 0.
    ''' </summary>
    Private _RecordCurrent As Integer
    Private _SuperFieldIndex As Integer
    ''' <summary>
    ''' Holds the result of Clone on the list entry, or a fresh item for a new record; IsEdited
    ''' compares it against the list entry to detect changes.
    ''' </summary>
    Private EditItem As VbmWorkbookTemplateItem
    Private IsIgnoreEvents As Boolean
    Private _WindowMetrics As WindowMetricDetail
    Private _ParentBarContextMenu As ContextMenuStrip
    Private _ParentBarContextMenuImages As ImageList
    Private BarItemClose As ToolStripMenuItem
    Private WithEvents BarItemHelp As ToolStripMenuItem
    Private WithEvents BarItemUnload As ToolStripMenuItem
    ''' <summary>
    ''' Set by GetForm and cleared in Form_Closed.
    ''' </summary>
    Private Shared _Instance As WorkbookTemplateManager
    ''' <summary>
    ''' Reloaded by SynchroniseItems after adds, deletes and refreshes; its Count is pushed to the
    ''' selector as RecordCount.
    ''' </summary>
    Private _Item As List(Of VbmWorkbookTemplateItem)
#End Region

#Region "New and Finalise"
    ''' <summary>
    ''' Each call creates a new form and overwrites _Instance; an existing form is not reused.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As WorkbookTemplateManager
        _Instance = New WorkbookTemplateManager(ConnectionIndex)
        Return _Instance
    End Function

    Public Sub Abort()
        ' With the flag set, Finish returns True without saving or storing window metrics, so
        ' validation cannot block this close.
        _IsAborting = True
        Me.Close()
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Finish returns False when the pending save was cancelled or failed validation, which
        ' keeps the form open.
        e.Cancel = Not Finish()
    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Connection.FormControllers.WorkbookTemplateManager.FormClosed()
        _Instance = Nothing
        Dispose()
    End Sub
#End Region

#Region "Properties and Methods"
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Connection = ConnectionData(_ConnectionIndex)
        End Get
    End Property
#End Region

#Region "Controls And Menus"
    ''' <summary>
    ''' InitialiseForm must run first: it loads _Item and sets EditItem, which Synchronise needs in
    ''' order to fill the controls.
    ''' </summary>
    Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitialiseForm()
        Synchronise()
    End Sub

    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState <> FormWindowState.Normal Then Exit Sub
        ' In normal window state the height is forced back to MinimumSize.Height, so a drag can
        ' only change the width.
        If Me.Height <> Me.MinimumSize.Height Then Me.Height = Me.MinimumSize.Height
    End Sub

    Private Sub InitialiseForm()
        ' Translate Captions on the Form - Labels and Buttons
        oAgora.FormTranslate(Me)
        cmdAction.Text = oAgora.Translate("@ACTION_APPLY &A")

        Call SynchroniseItems()
        rcsRecordIndex.RecordCount = _Item.Count

        ' With no templates the form opens on a new record (0); otherwise it opens on record 1,
        ' the first entry.
        If _Item.Count = 0 Then
            Call RecordCurrentChange(0)
        Else
            Call RecordCurrentChange(1)
        End If

        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
        Call InitialisePopupAction()
    End Sub

    Private Sub Synchronise()
        ' Synchronise Form from DB (and the other direction via synchronise record)
        Me.Icon = oNeedle.ResourceManager.IconGet(IconHashTable, "Manage Workbook Templates", IconManager.IconStyle.Normal)
        Me.Text = oAgora.Translate("@WB_TMPLT_MAN") & " [" & Connection.Text & "]"

        ' Record 0 switches the selector into new-record mode; a nonzero position leaves its
        ' display mode unchanged here.
        rcsRecordIndex.RecordCurrent = _RecordCurrent
        If _RecordCurrent = 0 Then
            rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew
        End If

        SynchroniseFormFromEditItem(True)
    End Sub

    Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)
        ' Display values from DB in the Form
        IsIgnoreEvents = True

        With rcsRecordIndex
            ' Delete is offered only while at least one template is stored.
            .IsAllowCommandDelete = Not (_Item.Count = 0)
        End With
        Call SynchronisePopupItems()

        txtName.Enabled = Enabled
        txtName.Text = EditItem.TemplateName

        IsIgnoreEvents = False
    End Sub

    Private Sub SynchroniseEditItemFromForm()
        ' Populate DB with Form details
        EditItem.TemplateName = txtName.Text
    End Sub

    ''' <summary>
    ''' Loads EditItem for position Value (0 = new record) and clears error marks; it does not touch
    ''' the controls, so callers follow it with Synchronise.
    ''' </summary>
    Private Sub RecordCurrentChange(ByVal Value As Integer)
        _RecordCurrent = Value
        If Value = 0 Then
            EditItem = New VbmWorkbookTemplateItem
        Else
            EditItem = CType(_Item.Item(_RecordCurrent - 1).Clone(), VbmWorkbookTemplateItem)
            ' A stored name without an extension gets .xlt, e.g. "Plan" becomes "Plan.xlt".
            ' IsEdited applies the same rule to the list entry, so an untouched record does not
            ' count as changed.
            If (System.IO.Path.GetFileNameWithoutExtension(EditItem.TemplateName) = EditItem.TemplateName) Then
                EditItem.TemplateName = EditItem.TemplateName + ".xlt"
            End If
        End If
        oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)
    End Sub

    Private Sub rcsRecordIndex_BeforeAnything(ByRef e As RecordSelector.EventArgs) _
                                              Handles rcsRecordIndex.BeforeAnything
        If _IsIgnoreEvents Then Exit Sub
        ' If the connection cannot bring its display up to date, the pending selector action is
        ' cancelled and the form is closed through Abort.
        If Not Me.Connection.EnsureDisplayIsUpToDate Then _
             e.Cancel = True : Me.Abort() : Exit Sub
        Me.Activate()
    End Sub

    Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As RecordSelector.EventArgs) _
                     Handles rcsRecordIndex.BeforeCurrentRecordChange
        ' While events are ignored the move goes ahead, and while aborting it is cancelled.
        ' Otherwise SaveCurrentRecord deals with the current record first and may cancel the move.
        If _IsIgnoreEvents Or _IsAborting Then e.Cancel = _IsAborting : Exit Sub
        Call SaveCurrentRecord(e)
    End Sub

    Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange
        If _IsIgnoreEvents Then Exit Sub
        Call RecordCurrentChange(rcsRecordIndex.RecordCurrent)
        Call Synchronise()
    End Sub

    ''' <summary>
    ''' Only EditItem and the controls are reset here; _RecordCurrent keeps its previous value.
    ''' </summary>
    Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick
        If _IsIgnoreEvents Then Exit Sub
        txtName.Focus()
        ' Determine the Settings (if any)
        EditItem = New VbmWorkbookTemplateItem
        Call SynchroniseFormFromEditItem(True)

        oNeedle.FormValidation.ClearErrors(Me.Controls, ErrorProvider1)
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then deletes EditItem inside a connection transaction and returns
    ''' True only after the commit. A No answer returns the default False without touching the
    ''' database.
    ''' </summary>
    Private Function DeleteHelper() As Boolean
        ' Delete current record from DB
        If SafeMessage( _
          oAgora.Translate("@RECORD_DELCUR?"), _
          "", _
          MessageBoxButtons.YesNo, _
          MessageBoxIcon.Question, _
          Nothing) _
          <> _
          DialogResult.Yes Then Exit Function

        oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
        Try
            ' Delete DB Items
            If Not Connection.Database.TableHandlers.Templates.Delete(EditItem) Then GoTo RollbackMe
            ' Finalise
            oAgora.Fenteno.ConnectionCommit(Connection.Object)
        Catch ex As Exception
            oAgora.Debug.Warning(ex.Message)
            GoTo RollbackMe
        End Try
        Return True
        ' Reached only by GoTo, after a failed Delete or an exception; the success path has
        ' already returned.
        RollbackMe:
        oAgora.Fenteno.ConnectionRollback(Connection.Object)
        Return False
    End Function

    Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick
        SynchroniseEditItemFromForm()
        ' KeepEditItem holds the user's unsaved text. The record is then reloaded from _Item so
        ' the delete works on the stored values, and if the delete fails KeepEditItem is put back
        ' so those edits stay on screen.
        Dim KeepEditItem As VbmWorkbookTemplateItem = CType(EditItem.Clone(), VbmWorkbookTemplateItem)
        Call RecordCurrentChange(_RecordCurrent)
        Call Synchronise()

        Try
            _IsIgnoreEvents = True ' ensure no events are processed until the Try Block is completed
            If DeleteHelper() Then
                ' Reloading the list changes RecordCount, and the position is read back from the
                ' selector after that change.
                Call SynchroniseItems()
                _RecordCurrent = rcsRecordIndex.RecordCurrent
                Call RecordCurrentChange(_RecordCurrent)
                Call Synchronise()
            Else
                EditItem = KeepEditItem
                Call Synchronise()
            End If
        Finally
            _IsIgnoreEvents = False ' unignore Events again
        End Try
        Me.Activate()
    End Sub

    Private Sub rcsRecordIndex_SaveClick(ByRef e As RecordSelector.EventArgs) _
                     Handles rcsRecordIndex.SaveClick
        SaveCurrentRecord(e)
        If e.Cancel Then Exit Sub
        ' A new record that saved without a cancel is shown at position _Item.Count, the last
        ' entry of the reloaded list.
        If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
            _RecordCurrent = _Item.Count
            Call Synchronise()
        End If
    End Sub

    Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As DetailBasic) _
                     Handles rcsRecordIndex.GotoClick
        Dim Cancel As RecordSelector.EventArgs
        ' Pending edits are saved or checked before the lookup opens; a cancel leaves the user on
        ' the current record.
        SaveCurrentRecord(Cancel)
        If Cancel.Cancel Then Exit Sub

        ' Fills LookupData with the templates and preselects the current one; lookup rows are
        ' 0-based, so record n is row n - 1.
        Connection.Database.TableHandlers.Templates.GetLookupData(LookupData, "", False)
        If _RecordCurrent <> 0 Then LookupData.Item(_RecordCurrent - 1).IsSelected = True

        Using oLookup As New LookupBasic(LookupData)
            oLookup.ShowDialog()
            If Not oLookup.IsResultValid Then Exit Sub
            ' The selected row's Tag is a 0-based index, so adding 1 gives the record number; e.g.
            ' Tag 2 opens record 3.
            Call RecordCurrentChange(CType(oLookup.lvItem.SelectedItems(0).Tag, Integer) + 1)
            Call Synchronise()
            rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsBrowse
        End Using
    End Sub

    ''' <summary>
    ''' Copies the form text into EditItem and compares it with a blank item, so a new record the
    ''' user never typed into counts as empty.
    ''' </summary>
    Private Function IsEmpty() As Boolean
        Dim EmptyItem As New VbmWorkbookTemplateItem
        SynchroniseEditItemFromForm()
        IsEmpty = EmptyItem.Equals(EditItem)
    End Function

    ''' <summary>
    ''' The baseline is a blank item for a new record, and otherwise the list entry at the current
    ''' position, normalised with .xlt the way RecordCurrentChange normalises EditItem.
    ''' </summary>
    Private Function IsEdited() As Boolean
        Dim DBTempItem As VbmWorkbookTemplateItem
        ' Used ONLY to check for edits in the existing record (if any)
        ' Check for a Change in the Data from Database for Current Record
        If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
            DBTempItem = New VbmWorkbookTemplateItem()
        Else
            DBTempItem = _Item.Item(_RecordCurrent - 1)
            ' A missing list entry counts as not edited.
            If DBTempItem Is Nothing Then Return False
            If (System.IO.Path.GetFileNameWithoutExtension(DBTempItem.TemplateName) = DBTempItem.TemplateName) Then
                DBTempItem.TemplateName = DBTempItem.TemplateName + ".xlt"
            End If
        End If

        SynchroniseEditItemFromForm()
        Return Not DBTempItem.Equals(Me.EditItem)

    End Function

    ''' <summary>
    ''' Chooses how to treat the current record before an action, based on e.Style. An edited record
    ''' is saved directly on Save, left alone for the styles in the second Case, and otherwise the
    ''' user gets a Yes/No/Cancel prompt. An unedited record is still validated, or saved on Save.
    ''' Every failing path sets e.Cancel.
    ''' </summary>
    Private Sub SaveCurrentRecord(ByRef e As RecordSelector.EventArgs)
        If _IsIgnoreEvents Then Exit Sub
        Try
            ' Kept set for the whole decision so that prompts, focus changes and selector updates
            ' raised while saving do not re-enter the handlers; Finally clears it even after an
            ' exception.
            _IsIgnoreEvents = True
            If IsEdited() Then
                Select Case e.Style
                    Case RecordSelector.EventArgActionStyle.Save
                        Call SaveCurrentRecordHelperValidateAndSave(e)
                    Case RecordSelector.EventArgActionStyle.Delete Or _
                         RecordSelector.EventArgActionStyle.Navigate Or RecordSelector.EventArgActionStyle.None Or _
                         RecordSelector.EventArgActionStyle.Navigate
                        ' Do nothing
                    Case Else
                        Select Case SafeMessage( _
                        oAgora.Translate("@RECORD_SAVECUR"), _
                        "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
                            ' Cancel stops the pending action; No drops the edits by letting the
                            ' action go ahead.
                            Case DialogResult.Cancel : e.Cancel = True
                            Case DialogResult.No ' Do nothing
                            Case DialogResult.Yes : Call SaveCurrentRecordHelperValidateAndSave(e)
                        End Select
                End Select
            Else
                Select Case e.Style
                    Case RecordSelector.EventArgActionStyle.Save
                        Call SaveCurrentRecordHelperValidateAndSave(e)
                    Case Else
                        ' A new record with nothing typed skips validation, so leaving it never
                        ' blocks.
                        If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew And IsEmpty() Then Exit Sub
                        Call SaveCurrentRecordHelperValidateAndCheckToSave(e)
                End Select
            End If
        Finally
            _IsIgnoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Validates without saving; a failed check cancels the action, which keeps the user on the
    ''' record.
    ''' </summary>
    Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As RecordSelector.EventArgs)
        Call ValidateForm()
        If Not oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, ProjectDisplayName, False, False) Then
            e.Cancel = True : Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' A system message of style BudgetRestructureInProgress is added for the length of the save.
    ''' Finally removes all system messages, whether validation fails, the save fails or an
    ''' exception escapes.
    ''' </summary>
    Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As RecordSelector.EventArgs)
        ' check if Valid
        'Says, that NO data may be loaded and used
        Try
            Dim changeSysMsgItem As VbmSystemMessageItem = _
                New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
            Connection.Database.TableHandlers.SystemMessage.Add(changeSysMsgItem)

            Call ValidateForm()
            If Not oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, _
                ProjectDisplayName, False, True) Then e.Cancel = True : Exit Sub
            If Not SaveCurrentRecordHelperSave() Then e.Cancel = True
        Finally
            'Delete the System Message: Update in Process
            Connection.Database.TableHandlers.SystemMessage.DeleteAll()
        End Try
    End Sub

    ''' <summary>
    ''' Adds a new record or updates the existing one from EditItem, then reloads _Item. Returns
    ''' False when Add fails, or when the display cannot be refreshed, in which case the form is
    ''' aborted.
    ''' </summary>
    Private Function SaveCurrentRecordHelperSave() As Boolean
        If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
            If Not Connection.Database.TableHandlers.Templates.Add(EditItem) Then Exit Function
            Call SynchroniseItems()
            ' A template added from record 0 becomes the last record.
            If _RecordCurrent = 0 Then Call RecordCurrentChange(_Item.Count) : Call Synchronise()
        Else
            Connection.Database.TableHandlers.Templates.Update(EditItem)
        End If
        If Not Me.Connection.EnsureDisplayIsUpToDate() Then Abort() : Exit Function
        Me.Activate()
        Call Me.SynchroniseItems()
        Return True
    End Function

    Private Sub InitialiseErrorProvider()
        ' Initialise Error Properties and Counters
        With ErrorProvider1
            .BlinkStyle = ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(txtName, ErrorIconAlignment.MiddleRight)
            ' Negative padding draws the error icon inside the right edge of txtName instead of
            ' beside it.
            .SetIconPadding(txtName, -18)
        End With
    End Sub

    ''' <summary>
    ''' Set only by Abort; Finish then skips saving, and BeforeCurrentRecordChange cancels record
    ''' moves.
    ''' </summary>
    Private _IsAborting As Boolean
    ''' <summary>
    ''' Guards against re-entry: most handlers return at once while it is True, and the code sets it
    ''' around saves, deletes and refreshes.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean
    ''' <summary>
    ''' Set when txtName_Leave or PrepareEditItem has already put an error on txtName. The next
    ''' ValidateName then leaves that error on screen instead of overwriting it, and clears the flag
    ''' afterwards.
    ''' </summary>
    Private _IsNameErrorAlreadyReported As Boolean
    ''' <summary>
    ''' Records whether txtName_Leave has run since the last text change, so Validating runs the
    ''' Leave logic only when it was skipped.
    ''' </summary>
    Private _IsLeaveEventHandled As Boolean

    Private Sub txtName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.Leave
        Try
            _IsNameErrorAlreadyReported = False
            If txtName.Text = "" Then Exit Sub
            ' Names without .xls, .xlt or .xltx get .xlt, e.g. "Plan" becomes "Plan.xlt", while
            ' "Plan.XLS" stays as it is because the check ignores case.
            If Not txtName.Text.ToUpper().EndsWith(".XLS") And Not txtName.Text.ToUpper().EndsWith(".XLT") _
                                                           And Not txtName.Text.ToUpper().EndsWith(".XLTX") Then _
                txtName.Text = txtName.Text + ".xlt"

            If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
                Try
                    ' With no content loaded yet, the text must name an existing file. Once
                    ' content is loaded, a bare file name with no folder counts as a rename and
                    ' the file is not read again.
                    If EditItem.FileImage Is Nothing Then
                        If Not File.Exists(txtName.Text) Then
                            ErrorProvider1.SetError( _
                                txtName, oAgora.Translate("@INVALID_GEN", "@FILENAME", txtName.Text))
                            Me.txtName.Text = ""
                            _IsNameErrorAlreadyReported = True
                            Exit Sub
                        End If
                    Else
                        If (System.IO.Path.GetDirectoryName(txtName.Text) = "") Then Exit Sub
                    End If
                Catch ex As Exception
                    ' An exception from the path checks is shown on txtName together with its
                    ' message.
                    ErrorProvider1.SetError( _
                        txtName, oAgora.Translate("@INVALID_GEN", "@FILENAME", txtName.Text) & vbNewLine & ex.Message)
                    _IsNameErrorAlreadyReported = True
                    Exit Sub
                End Try

                ' The file's content is loaded first; then only its file part is kept as the
                ' template name and shown again.
                PrepareEditItem(txtName.Text)
                EditItem.TemplateName = IO.Path.GetFileName(txtName.Text)
                SynchroniseFormFromEditItem(True)
                ValidateForm()

            End If
        Finally
            ' In Finally, so the flag is set even after the early exits above.
            _IsLeaveEventHandled = True
        End Try
    End Sub

    Private Sub txtName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtName.TextChanged
        _IsLeaveEventHandled = False
    End Sub

    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
                                   Handles txtName.Validating
        ' Runs the Leave logic first if the text changed since it last ran, so ValidateName always
        ' sees the normalised name.
        If Not _IsLeaveEventHandled Then txtName_Leave(Nothing, Nothing)
        ValidateName()
    End Sub

    Private Sub ValidateForm()
        ValidateName()
    End Sub

    ''' <summary>
    ''' The folder part is stripped first, so "dir\Plan.xlt" is checked as "Plan.xlt". The checks
    ''' then stop at the first failure: mandatory, at most 40 characters, unique name for a new
    ''' record, and stored content for an existing record. Passing all of them clears the error.
    ''' </summary>
    Private Sub ValidateName()

        If Not txtName.Text = "" Then
            If Not txtName.Text.ToUpper().EndsWith(".XLS") And Not txtName.Text.ToUpper().EndsWith(".XLT") _
                                                           And Not txtName.Text.ToUpper().EndsWith(".XLTX") Then _
                txtName.Text = txtName.Text + ".xlt"
        End If


        ' An error already reported by Leave or PrepareEditItem stays on screen; only the flag is
        ' reset at the end.
        If _IsNameErrorAlreadyReported Then
            '' nothing to do
        Else
            ' Check Mandatory field is filled in
            txtName.Text = IO.Path.GetFileName(txtName.Text)

            If Not oNeedle.FormValidation.ValidateMandatory( _
                      txtName, lblName.Text, ErrorProvider1) Then Exit Sub

            ' Length
            If txtName.Text.Length > 40 Then ErrorProvider1.SetError(txtName, oAgora.Translate( _
                 "@FIELD_TOO_LONG", lblName.Text, "40")) : Exit Sub

            If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew AndAlso _
               Me.Connection.Database.TableHandlers.Templates.FindByName(txtName.Text) IsNot Nothing Then _
               ErrorProvider1.SetError(txtName, oAgora.Translate("@ALREADY_EXISTS", "@WB_TMPLT", _
                                                                 txtName.Text)) : Exit Sub

            ' An existing record without file content is flagged, while a new record may still
            ' lack content at this point.
            If EditItem.FileImage Is Nothing And Not rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
                ErrorProvider1.SetError(txtName, oAgora.Translate("@FILE_LOADNONE"))
            Else
                ErrorProvider1.SetError(txtName, "")
            End If
        End If
        _IsNameErrorAlreadyReported = False
    End Sub

#End Region

#Region "Command Button Handling"

    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdClose.Click
        ' Responds to the [Close] Button (Click Event)
        If _IsIgnoreEvents Then Exit Sub
        ' If the display cannot be refreshed, the form closes through Abort, which skips the save
        ' check.
        If Not Me.Connection.EnsureDisplayIsUpToDate() Then Abort() : Exit Sub
        Me.Close()
    End Sub

    ''' <summary>
    ''' Called from Closing: stores window metrics, then runs the save check, whose Cancel flag
    ''' decides whether the close goes ahead.
    ''' </summary>
    Private Function Finish() As Boolean
        If _IsAborting Then Finish = True : Exit Function
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Dim Cancel As RecordSelector.EventArgs
        Call SaveCurrentRecord(Cancel)
        Finish = Not Cancel.Cancel
    End Function

#End Region

#Region "Command Action Events"

    ''' <summary>
    ''' Builds the Action button's menu from the selector's own commands, followed by Unload, Help
    ''' and Close with separators between them. Close is wired to cmdClose_Click here because it is
    ''' not declared WithEvents.
    ''' </summary>
    Private Sub InitialisePopupAction()
        rcsRecordIndex.GenerateContextMenuStrip( _
            _ParentBarContextMenu, _ParentBarContextMenuImages)
        _ParentBarContextMenu.Items.Add(New ToolStripSeparator)
        With Me.BarItemUnload
            .Text = oAgora.Translate("@UNLOAD_TOFS&")
        End With
        _ParentBarContextMenu.Items.Add(Me.BarItemUnload)

        _ParentBarContextMenu.Items.Add(New ToolStripSeparator)

        With Me.BarItemHelp
            .Text = oAgora.Translate("@HELP&")
            _ParentBarContextMenuImages.Images.Add(oNeedle.SystemIcons.ImageList.Images(0))
            ' The Help icon is appended, so it sits at the last index; e.g. with 5 images already
            ' present it gets index 5.
            .ImageIndex = _ParentBarContextMenuImages.Images.Count - 1
        End With
        _ParentBarContextMenu.Items.Add(Me.BarItemHelp)

        _ParentBarContextMenu.Items.Add(New ToolStripSeparator)

        With BarItemClose
            .Text = oAgora.Translate("@CLOSE&")
            AddHandler .Click, AddressOf cmdClose_Click
        End With
        _ParentBarContextMenu.Items.Add(BarItemClose)
    End Sub

    Private Sub cmdAction_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAction.Click
        ' Responds to the [Action] Button (Click Event)
        If _IsIgnoreEvents Then Exit Sub
        If Not Me.Connection.EnsureDisplayIsUpToDate() Then Abort() : Exit Sub
        Me.Activate()

        ' The menu opens 12 px in from the button's right edge and 4 px below its middle; e.g. a
        ' 90x24 button gives the point (78, 16).
        _ParentBarContextMenu.Show(cmdAction, New Point(cmdAction.Width - 12, cmdAction.Height \ 2 + 4))
    End Sub

    Private Sub BarItemHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BarItemHelp.Click
        oAgora.HelpDisplay("SYTAREL:TemplateManager")
    End Sub

#End Region

#Region "Public Methods"
    ''' <summary>
    ''' Reloads the list after the database changed elsewhere. For a stored record it finds
    ''' EditItem's Guid in the new list: if the Guid is gone it switches to a new record, and if it
    ''' has moved it updates the position. Either way the user's unsaved text is then shown again.
    ''' </summary>
    Public Sub RefreshData()
        If _IsIgnoreEvents Then Exit Sub
        Call SynchroniseItems()

        'is Record there? if yes set selectedrc
        If rcsRecordIndex.DisplayMode <> RecordSelector.DisplayModes.IsNew Then
            SynchroniseEditItemFromForm()
            'This Item could be removed from DB so no Error Handling
            Dim ItemSelected As VbmWorkbookTemplateItem = CType(EditItem.Clone, VbmWorkbookTemplateItem)
            Dim _foundItemIndex As Integer = _
            Connection.Database.TableHandlers.Templates.FindIndexByGuid(_Item, EditItem.Guid)
            If _foundItemIndex = -1 Then
                ' removed by user
                Try
                    _IsIgnoreEvents = True  ' to avoid that the ITemchanged event fires
                    rcsRecordIndex.DoNewClick() 'this reload the item description and reset ErrorProvider, ...
                Finally
                    _IsIgnoreEvents = False
                End Try
            Else
                ' record moved but still there
                If (_foundItemIndex + 1) <> _RecordCurrent Then
                    ' The index found is 0-based, so an item now at index 4 becomes record 5.
                    RecordCurrentChange(_foundItemIndex + 1)
                End If
            End If

            Synchronise() 'update Formfields etc
            ' Puts the clone taken before the reload back, so the user's unsaved edits replace the
            ' freshly loaded values.
            EditItem = ItemSelected
            SynchroniseFormFromEditItem(True)
            Me.Activate()
        End If
    End Sub
#End Region

#Region "Private Methods and Properties"

    Private Sub SynchroniseItems()
        _Item = Connection.Database.TableHandlers.Templates.FindListForManager
        Me.rcsRecordIndex.RecordCount = _Item.Count
    End Sub

    ''' <summary>
    ''' Lets the user pick a template file and loads it through PrepareEditItem; nothing happens if
    ''' oExcel reports that it is not ready.
    ''' </summary>
    Private Sub cmdAssistName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                                    Handles cmdAssistName.Click
        Dim dlgOpenBackup As OpenFileDialog
        Dim _SelectedPath As String

        If Not oExcel.IsExcelReady() Then Exit Sub


        ' Get the Template File Name

        dlgOpenBackup = New OpenFileDialog
        dlgOpenBackup.Filter = oAgora.Translate("@FILE_FILTER1", "@BGT_XLTEMPLATE", "xlt;*.xltx") & "|" & _
                        oAgora.Translate("@FILE_FILTER", "@EXCEL_WORKBOOK", "xls")
        dlgOpenBackup.Multiselect = False
        dlgOpenBackup.RestoreDirectory = True
        dlgOpenBackup.DefaultExt = "xlt"

        ' Display the dialog box, and if name is returned
        If dlgOpenBackup.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            _SelectedPath = dlgOpenBackup.FileName
            ' A file without an accepted extension ends the handler before the form refresh below.
            If Not System.IO.Path.HasExtension(_SelectedPath) Then Exit Sub

            If System.IO.Path.GetExtension(_SelectedPath).ToUpper() <> ".XLS" And _
               System.IO.Path.GetExtension(_SelectedPath).ToUpper() <> ".XLT" And _
               System.IO.Path.GetExtension(_SelectedPath).ToUpper() <> ".XLTX" Then Exit Sub

            Call Me.PrepareEditItem(_SelectedPath)

        End If
        ' Reached after a load, or when the dialog was cancelled; in both cases the form shows
        ' EditItem as it is now.
        Me.SynchroniseFormFromEditItem(True)
        Me.ValidateForm()
    End Sub

    ''' <summary>
    ''' Copies the file to a fixed folder under the system temp path and opens the copy through
    ''' oExcel, as a template for .xlt and .xltx. It then removes the GvbmBookGuid property, saves
    ''' and closes the workbook, and stores the compressed bytes and the file name in EditItem.
    ''' </summary>
    Private Sub PrepareEditItem(ByVal FileName As String)
        Dim _workbookName As String = IO.Path.GetFileName(FileName)
        Dim _TempPath As String = _
              System.IO.Path.GetTempPath() & "Renverex\SYTAREL\" & _workbookName

        ' Files that already sit in the working temp folder are refused, since such a file could
        ' itself be the target of the copy.
        If FileName.ToUpper().IndexOf("\TEMP\RENVEREX\SYTAREL\") <> -1 Then
            ErrorProvider1.SetError(txtName, oAgora.Translate("@FOLDER_NOTTHIS"))
            _IsNameErrorAlreadyReported = True
            Exit Sub
        End If
        ' Workbooks are found by file name alone, so any open workbook with that name must be
        ' closed first. If that fails, or the copy will not open, the open-error message is shown.
        If oExcel.EnsureWorkbookClosed(_workbookName) = True Then
            System.IO.File.Copy(FileName, _TempPath, True)
            Dim _IsTemplateToOpen As Boolean = IO.Path.GetExtension(FileName).ToUpper() = ".XLT" Or _
                                         IO.Path.GetExtension(FileName).ToUpper() = ".XLTX"
            If oExcel.WorkbookOpen(_TempPath, _IsTemplateToOpen) = True Then

                ' Now delete the book Guid Workbook property for easier workbook handling in future
                oExcel.WorkbookPropertiesDelete(_workbookName, "GvbmBookGuid")

                Dim oWb As Excel.Workbook = oExcel.Application.Workbooks.Item(_workbookName)
                oWb.Save()
                ' Dropping the reference and forcing a collection lets the COM workbook object be
                ' released before the file is read and deleted.
                oWb.Saved = True
                oWb.Close(False)
                oWb = Nothing
                GC.Collect()

                EditItem.FileImage = QuickCompression.Compress(oNeedle.FileToByteArray(_TempPath))
                Try
                    ' A failed delete is ignored; the next copy to that path overwrites the file
                    ' anyway.
                    System.IO.File.Delete(_TempPath)
                Catch ex As Exception
                End Try
                EditItem.TemplateName = _workbookName
                Exit Sub
            End If
        End If
        SafeMessage(oAgora.Translate("@FILE_OPEN_ERR", FileName), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
    End Sub

    ''' <summary>
    ''' Reads the template again from the database by Guid, decompresses its bytes and writes them
    ''' to the chosen file, so the stored content is written and not unsaved content held in
    ''' EditItem.
    ''' </summary>
    Private Sub BarItemUnload_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BarItemUnload.Click
        Dim dlgSave As SaveFileDialog

        Dim ItemDetail As VbmWorkbookTemplateItem

        ' Get the File Name to save to
        dlgSave = New SaveFileDialog
        dlgSave.DefaultExt = "xlt"
        dlgSave.FileName = Me.txtName.Text
        ' ".xlt" is added unless the name already ends in it, ignoring case; e.g. "Plan" becomes
        ' "Plan.xlt".
        If Not dlgSave.FileName.ToLower().EndsWith(".xlt") Then dlgSave.FileName = dlgSave.FileName + ".xlt"
        dlgSave.Filter = oAgora.Translate("@FILE_FILTER1", "@BGT_XLTEMPLATE", "xlt") & _
                         "|" & oAgora.Translate("@FILE_FILTER", "@EXCEL_WBOOK", "xls")
        dlgSave.OverwritePrompt = True
        dlgSave.RestoreDirectory = True

        ' Display the dialog box, and if name is returned
        If dlgSave.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            ItemDetail = Connection.Database.TableHandlers.Templates.FindByGuid(Me.EditItem.Guid)
            Dim _bImage As Byte() = ItemDetail.FileImage
            oNeedle.ByteArrayToFile(QuickCompression.Decompress(_bImage), dlgSave.FileName)

            SafeMessage(oAgora.Translate("@BGT_FINISHED"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' FindIndexByGuid returns -1 when EditItem's Guid is not found in _Item.
    ''' </summary>
    Private Sub SynchronisePopupItems()
        ' Export is offered only when the current item is stored and holds file content.
        BarItemUnload.Enabled = Not Connection.Database.TableHandlers.Templates.FindIndexByGuid(_Item, EditItem.Guid) = -1 And Not EditItem.FileImage Is Nothing
    End Sub


#End Region

End Class
