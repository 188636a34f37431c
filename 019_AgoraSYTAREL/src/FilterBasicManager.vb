''' <summary>
''' A form for browsing, adding, editing, deleting and copying the basic filters of one connection,
''' chosen by an index into SytarelMain.ConnectionData. The record selector rcsRecordIndex numbers
''' filters from 1, and _RecordCurrent mirrors it: 0 means a new item not yet stored, and any other
''' value N maps to Connection.Filter.Filters(N - 1). EditItem is a clone of the chosen filter.
''' SynchroniseFormFromEditItem pushes it into the controls, and the description flows back through
''' TextChanged and SynchroniseEditItemFromForm. Before a record change, a goto or a close,
''' SaveCurrentRecord compares EditItem with the stored filter, prompts and validates, and writes
''' through Filter.Add or Update. It then resynchronises the connection's filter list with
''' IsIgnoreFilterPrompting raised. Load must run InitialiseForm before Synchronise, because
''' EnablePopupItems looks up by name the menu items that InitialiseForm creates.
''' </summary>
Public Class FilterBasicManager

    ''' <summary>
    ''' Index into SytarelMain.ConnectionData and FilterComboMenu; it is also passed to every
    ''' FilterExpression this form creates.
    ''' </summary>
    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' 1-based position of the shown record in Connection.Filter.Filters; 0 means a new item that
    ''' has no stored slot yet.
    ''' </summary>
    Private _RecordCurrent As Integer
    Private _SuperFieldIndex As Integer
    ''' <summary>
    ''' Working copy cloned from the stored list, so edits leave the stored filter untouched until a
    ''' save writes a further clone.
    ''' </summary>
    Private EditItem As VbmFilterBasic
    Private IsIgnoreEvents As Boolean
    Private _WindowMetrics As Agora.Needle.WindowMetricDetail
    Private _ParentBarContextMenu As System.Windows.Forms.ContextMenuStrip
    Private _ParentBarContextMenuImages As System.Windows.Forms.ImageList
    Private BarItemClose As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents BarItemHelp As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Expression clipboard shared by the Copy and Paste menu items and the expression builder,
    ''' which receives it and hands back its own, possibly changed, copy.
    ''' </summary>
    Private FilterCopy As FilterExpression

#Region " Class Methods "
    ''' <summary>
    ''' Private, so forms are made only through GetForm; registering with WindowMetrics gives the
    ''' handle used to load and save size and position.
    ''' </summary>
    Private Sub New(ByVal ConnectionIndex As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

        _ConnectionIndex = ConnectionIndex
        _WindowMetrics = SytarelMain.oNeedle.WindowMetrics.Add(Me)
    End Sub

    ''' <summary>
    ''' Always builds a new form and overwrites _Instance, even if an earlier form still exists; the
    ''' caller is left to show it.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) _
            As FilterBasicManager
        _Instance = New FilterBasicManager(ConnectionIndex)
        Return _Instance
    End Function

    Private Shared _Instance As FilterBasicManager
    Private _IsAborting As Boolean
    ''' <summary>
    ''' The flag makes Finish skip saving and makes the record selector cancel any pending move, so
    ''' the close goes ahead without prompts.
    ''' </summary>
    Public Sub Abort()
        _IsAborting = True
        Me.Close()
    End Sub
    Private Sub Form_Closing(ByVal sender As Object, _
            ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles MyBase.Closing
        ' The close is cancelled whenever Finish returns False, for example when the user picks
        ' Cancel on the save prompt or validation fails.
        e.Cancel = Not Finish()
    End Sub
    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.Closed
        ' Runs only after a close that was not cancelled: it tells the connection's controller,
        ' clears the shared instance and disposes the form.
        Me.Connection.FormControllers.FilterBasicManager.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' The connection is looked up by index on each access rather than cached.
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property
    Private ReadOnly Property FilterCombo() As Agora.Console.ConsoleMenuBarItemComboBox
        Get
            Return SytarelMain.FilterComboMenu(_ConnectionIndex)
        End Get
    End Property
#End Region

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load
        ' InitialiseForm must come first: it sets EditItem and builds the popup menu that
        ' Synchronise reads.
        InitialiseForm()
        Synchronise()
    End Sub
    'THIS SETS THE HEIGHT
    Private Sub Form_Resize(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MyBase.Resize
        If Me.WindowState = FormWindowState.Maximized Then Exit Sub
        ' The height is locked to MinimumSize.Height unless the form is maximised, so the user can
        ' change only the width.
        If (Me.Height <> Me.MinimumSize.Height) Then Me.Height = Me.MinimumSize.Height
    End Sub
    Private Sub InitialiseForm() 'load items into when form is loaded, ie called
        SytarelMain.oAgora.FormTranslate(Me)
        Me.cmdAction.Text = SytarelMain.oAgora.Translate("@ACTION_APPLY" & " &A")
        Me.rcsRecordIndex.RecordCount = Me.Connection.Filter.Filters.Count
        ' With no filters, record 0 gives a blank item with no expression; otherwise record 1 is
        ' chosen.
        If Me.Connection.Filter.Filters.Count = 0 Then
            Me.RecordCurrentChange(0)
        Else
            Me.RecordCurrentChange(1)
        End If

        ' This second choice overrides the first: it moves to the connection's current filter
        ' (CurrentIndex is 0-based, so 2 gives record 3, Filters(2)). If that throws, it falls
        ' back to record 1.
        If Me.Connection.Filter.Filters.Count = 0 Then
            Me.RecordCurrentChange(0)
        Else
            Try
                Me.RecordCurrentChange(Me.Connection.Filter.CurrentIndex + 1)
            Catch
                Me.RecordCurrentChange(1)
            End Try
        End If
        ' Restores saved size and position after the record is set, just before the menu is built.
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics) 'LOADS WINDOW METRICS
        InitialisePopupAction()

    End Sub
    Private Sub Synchronise()
        Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet( _
                SytarelMain.IconHashTable, "Manage Filters", _
                Needle.IconManager.IconStyle.Small)
        Me.Text = SytarelMain.oAgora.Translate("@FILTER_MANAGE") & _
                " [" & Me.Connection.Text & "]"
        ' A record of 0 also switches the selector into IsNew mode, which later makes the save
        ' path add rather than update.
        Me.rcsRecordIndex.RecordCurrent = Me._RecordCurrent
        If Me._RecordCurrent = 0 Then
            Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew
        End If
        SynchroniseFormFromEditItem(True)
        Me.EnablePopupItems()
    End Sub
    Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)
        Me.IsIgnoreEvents = True
        With Me.rcsRecordIndex
            ' Delete is offered only from record 2 on, which matches the check in DeleteClick;
            ' Save needs an expression to exist.
            .IsAllowCommandDelete = (Me.EditItem.Expression IsNot Nothing) _
                    And (.RecordCurrent > 1)
            .IsAllowCommandSave = (Me.EditItem.Expression IsNot Nothing)
        End With
        Me.txtDescription.Text = Me.EditItem.Description
        ' An item without an expression, such as the blank one for record 0, is shown read-only
        ' with a placeholder until New or the expression builder supplies one.
        If Me.EditItem.Expression Is Nothing Then
            Me.txtDescription.Enabled = False
            Me.cmdAssistExpression.Enabled = False
            Me.rtbExpression.BackColor = System.Drawing.SystemColors.Control
            Me.rtbExpression.Text = SytarelMain.oAgora.Translate("@EXPR_NOEDIT")
        Else
            Me.txtDescription.Enabled = Enabled
            Me.cmdAssistExpression.Enabled = Enabled
            Me.rtbExpression.BackColor = System.Drawing.SystemColors.Window
            ' The expression is drawn as coloured RTF instead of plain text.
            Me.rtbExpression.Rtf = Me.EditItem.Expression.DisplayTextRtf( _
                    New FilterExpressionColours)
        End If
        Me.IsIgnoreEvents = False
    End Sub
    Private Sub SynchroniseEditItemFromForm()
        Me.EditItem.Description = Me.txtDescription.Text
    End Sub
    ''' <summary>
    ''' Value 0 gives a blank item; any other value clones the stored filter, e.g. 3 gives
    ''' Filters(2). Error icons left from the previous record are cleared either way.
    ''' </summary>
    Private Sub RecordCurrentChange(ByVal Value As Integer)
        Me._RecordCurrent = Value
        If Value = 0 Then
            Me.EditItem = New VbmFilterBasic
        Else
            Me.EditItem = Me.Connection.Filter.Filters(Me._RecordCurrent - 1).Clone
        End If
        SytarelMain.oNeedle.FormValidation.ClearErrors( _
                Me.Controls, Me.ErrorProvider1)
    End Sub
    Private Sub rcsRecordIndex_BeforeCurrentRecordChange _
            (ByRef e As Agora.Needle.RecordSelector.EventArgs) _
            Handles rcsRecordIndex.BeforeCurrentRecordChange
        ' While aborting, moves are cancelled silently; otherwise SaveCurrentRecord may prompt the
        ' user and set e.Cancel to keep the selector where it is.
        If Me._IsAborting Then
            e.Cancel = Me._IsAborting
        Else
            Me.SaveCurrentRecord(e)
        End If
    End Sub
    Private Sub rcsRecordIndex_CurrentRecordChange() _
            Handles rcsRecordIndex.CurrentRecordChange
        ' Runs once the selector has moved: it reloads EditItem from the new position and redraws
        ' the form.
        Me.RecordCurrentChange(Me.rcsRecordIndex.RecordCurrent)
        Me.Synchronise()
    End Sub
    Private Sub rcsRecordIndex_NewClick() _
            Handles rcsRecordIndex.NewClick
        Me.txtDescription.Focus()
        ' An empty but initialised expression makes the item editable; _RecordCurrent is left as
        ' is, since the save path chooses add or update from the selector's DisplayMode.
        Me.EditItem = New VbmFilterBasic
        Me.EditItem.Expression = New FilterExpression(Me._ConnectionIndex, FilterExpressionStyleValue.Filter)
        Me.EditItem.Expression.ExpressionLogical.InitialiseExpressions()
        Me.SynchroniseFormFromEditItem(True)
        SytarelMain.oNeedle.FormValidation.ClearErrors( _
                Me.Controls, Me.ErrorProvider1)
    End Sub
    Private Sub rcsRecordIndex_DeleteClick() _
            Handles rcsRecordIndex.DeleteClick
        ' Records 0 and 1 cannot be deleted; an information message is shown instead.
        If Me._RecordCurrent < 2 Then
            SytarelMain.SafeMessage( _
                    SytarelMain.oAgora.Translate("@DEL_CAN_NOTSYS"), "", _
                    System.Windows.Forms.MessageBoxButtons.OK, _
                    System.Windows.Forms.MessageBoxIcon.Information, Nothing)
            Exit Sub
        End If
        ' The form's edits are kept in a clone. The stored version is then reloaded and shown, so
        ' the user confirms against what is actually stored. If they decline, the edited copy is
        ' put back.
        SynchroniseEditItemFromForm()
        Dim SaveEditItem As VbmFilterBasic = CType(Me.EditItem.Clone, VbmFilterBasic)
        Me.RecordCurrentChange(Me._RecordCurrent)
        Me.Synchronise()
        If (SytarelMain.SafeMessage( _
                SytarelMain.oAgora.Translate("@RECORD_DELCUR?"), "", _
                System.Windows.Forms.MessageBoxButtons.YesNo, _
                System.Windows.Forms.MessageBoxIcon.Question, Nothing) = _
                System.Windows.Forms.DialogResult.Yes) Then
            ' The delete uses the 0-based index. _RecordCurrent is then read back from the
            ' selector after its count shrinks.
            Me.Connection.Filter.Delete(Me._RecordCurrent - 1)
            Me.rcsRecordIndex.RecordCount = Me.Connection.Filter.Filters.Count
            Me._RecordCurrent = Me.rcsRecordIndex.RecordCurrent
            Me.RecordCurrentChange(Me._RecordCurrent)
            Me.Synchronise()
        Else
            Me.EditItem = SaveEditItem
            Me.Synchronise()
        End If
        ' The connection's filter list is rebuilt and refreshed whether or not the user confirmed.
        Me.Connection.SynchroniseFilterBasic( _
                Me.Connection.Filter.ConvertFiltersToList)

        Connection.Filter.Refresh()
        Me.Activate()
    End Sub
    Private Sub rcsRecordIndex_SaveClick _
            (ByRef e As Agora.Needle.RecordSelector.EventArgs) _
            Handles rcsRecordIndex.SaveClick
        Me.SaveCurrentRecord(e)
        ' Stops if the user cancelled or validation failed.
        If e.Cancel Then Exit Sub
        If Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
            ' After an add, the new filter is last, so its record number equals Count, e.g. 4
            ' filters gives record 4.
            Me._RecordCurrent = Me.Connection.Filter.Filters.Count
            Me.Synchronise()
        End If
    End Sub
    Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As Agora.Needle.Lookup.DetailBasic) _
            Handles rcsRecordIndex.GotoClick
        Dim e As New Agora.Needle.RecordSelector.EventArgs
        ' Pending edits are handled first with a default-style argument, which takes the prompting
        ' path; a cancel aborts the goto.
        Me.SaveCurrentRecord(e)
        If e.Cancel Then Exit Sub
        Me.Connection.Filter.GetLookupData(LookupData)
        ' The current record is pre-selected in the lookup at its 0-based position.
        LookupData.Item(Me._RecordCurrent - 1).IsSelected = True
        Using Lookup As New Agora.Needle.LookupBasic(LookupData)
            Lookup.ShowDialog()
            If Not Lookup.IsResultValid Then Exit Sub
            ' The chosen row's Tag holds a 0-based index, so adding 1 gives the record number. An
            ' invalid result leaves the form on its current record.
            Me.RecordCurrentChange( _
                    CType(Lookup.lvItem.SelectedItems(0).Tag, Integer) + 1)
        End Using
        Me.Synchronise()
        ' After a jump the selector is forced into browse mode, leaving any new-record state.
        Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsBrowse
    End Sub

    ''' <summary>
    ''' True when EditItem, with the typed description pulled in, equals a freshly initialised blank
    ''' filter, meaning a new record the user never touched.
    ''' </summary>
    Private Function IsEmpty() As Boolean
        Dim EmptyItem As New VbmFilterBasic
        EmptyItem.Expression = New FilterExpression(Me._ConnectionIndex, FilterExpressionStyleValue.Filter)
        EmptyItem.Expression.ExpressionLogical.InitialiseExpressions()
        Me.SynchroniseEditItemFromForm()
        Return (EmptyItem.Equals(Me.EditItem))
    End Function
    Private Function IsEdited() As Boolean
        Dim DbItem As VbmFilterBasic
        ' A new record is compared with a blank initialised filter, a stored one with its slot in
        ' the list; an empty slot counts as not edited.
        If Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
            DbItem = New VbmFilterBasic
            DbItem.Expression = New FilterExpression(Me._ConnectionIndex, FilterExpressionStyleValue.Filter)
            DbItem.Expression.ExpressionLogical.InitialiseExpressions()
        Else
            DbItem = Me.Connection.Filter.Filters(Me._RecordCurrent - 1)
            If DbItem Is Nothing Then Return (False)
        End If
        Me.SynchroniseEditItemFromForm()
        Return Not (DbItem.Equals(Me.EditItem))
    End Function
    ''' <summary>
    ''' With edits present: Save style validates and writes, Discard drops them, and any other style
    ''' asks Yes/No/Cancel, where Cancel sets e.Cancel. With no edits: Save style still validates
    ''' and writes, an untouched new record is skipped, and anything else is only validated.
    ''' </summary>
    Private Sub SaveCurrentRecord(ByRef e As Agora.Needle.RecordSelector.EventArgs)
        If Me.IsEdited Then
            Select Case e.Style
                Case Agora.Needle.RecordSelector.EventArgActionStyle.Save
                    Me.SaveCurrentRecordHelperValidateAndSave(e)
                Case Agora.Needle.RecordSelector.EventArgActionStyle.Discard
                Case Else
                    Select Case SytarelMain.SafeMessage( _
                            SytarelMain.oAgora.Translate("@RECORD_SAVECUR"), "", _
                            System.Windows.Forms.MessageBoxButtons.YesNoCancel, _
                            System.Windows.Forms.MessageBoxIcon.Question, Nothing)
                        Case System.Windows.Forms.DialogResult.Yes
                            Me.SaveCurrentRecordHelperValidateAndSave(e)
                        Case System.Windows.Forms.DialogResult.No
                        Case System.Windows.Forms.DialogResult.Cancel
                            e.Cancel = True
                    End Select
            End Select
        Else
            Select Case e.Style
                Case Agora.Needle.RecordSelector.EventArgActionStyle.Save
                    Me.SaveCurrentRecordHelperValidateAndSave(e)
                Case Else
                    If (Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew) And Me.IsEmpty Then Exit Sub
                    Me.SaveCurrentRecordHelperValidateAndCheckToSave(e)
            End Select
        End If
    End Sub
    Private Sub SaveCurrentRecordHelperValidateAndCheckToSave _
            (ByRef e As Agora.Needle.RecordSelector.EventArgs)
        ' Validates without writing; this ValidateFormForContinue call differs from the one in the
        ' save helper only in its last argument.
        Me.ValidateForm()
        If Not (SytarelMain.oNeedle.FormValidation.ValidateFormForContinue( _
                Me.Controls, Me.ErrorProvider1, SytarelMain.ProjectDisplayName, False, False)) Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    Private Sub SaveCurrentRecordHelperValidateAndSave _
            (ByRef e As Agora.Needle.RecordSelector.EventArgs)
        Me.ValidateForm()
        If Not (SytarelMain.oNeedle.FormValidation.ValidateFormForContinue( _
                Me.Controls, Me.ErrorProvider1, SytarelMain.ProjectDisplayName, False, True)) Then
            e.Cancel = True
            Exit Sub
        End If
        ' A failed write also cancels the pending action.
        If Not (Me.SaveCurrentRecordHelperSave) Then e.Cancel = True
    End Sub
    Private Function SaveCurrentRecordHelperSave() As Boolean
        ' A clone is stored rather than EditItem itself.
        Dim SaveItem As VbmFilterBasic = CType(Me.EditItem.Clone, VbmFilterBasic)
        If SaveItem Is Nothing Then Return (False)
        If Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then

            Me.Connection.Filter.Add(SaveItem)
            ' EditItem is re-cloned from the appended last entry. If the form was on record 0, it
            ' moves to that new last record.
            Me.EditItem = Me.Connection.Filter.Filters(Me.Connection.Filter.Filters.Count - 1).Clone

            Me.rcsRecordIndex.RecordCount = Me.Connection.Filter.Filters.Count
            If Me._RecordCurrent = 0 Then
                Me.RecordCurrentChange(Me.Connection.Filter.Filters.Count)
                Me.Synchronise()
            End If
            ' IsIgnoreFilterPrompting is raised only while the list is resynchronised and
            ' refreshed, then lowered again.
            Connection.IsIgnoreFilterPrompting = True
            Me.Connection.SynchroniseFilterBasic( _
                    Me.Connection.Filter.ConvertFiltersToList)
            Connection.Filter.Refresh()
            Connection.IsIgnoreFilterPrompting = False

        Else

            ' Read before Update, since the update may change the description. It tells whether
            ' the edited filter is the one whose description shows in the connection's filter
            ' combo.
            Dim IsCurrentFilter As Boolean = (Me.FilterCombo.Extender.Text = _
                    Me.Connection.Filter.Filters(Me._RecordCurrent - 1).Description)

            Me.Connection.Filter.Update(Me._RecordCurrent - 1, SaveItem)

            Me.Connection.IsIgnoreFilterPrompting = True
            If IsCurrentFilter Then
                ' For the filter shown in the combo, its 0-based index is passed and the filter is
                ' refreshed; otherwise only the list is resynchronised.
                Me.Connection.SynchroniseFilterBasic( _
                        Me.Connection.Filter.ConvertFiltersToList, _
                        Me._RecordCurrent - 1)

                Connection.Filter.Refresh()
            Else
                Me.Connection.SynchroniseFilterBasic( _
                    Me.Connection.Filter.ConvertFiltersToList)

            End If
            Me.Connection.IsIgnoreFilterPrompting = False

        End If

        Me.Activate()
        Return (True)
    End Function
    Private Sub InitialiseErrorProvider()
        With Me.ErrorProvider1
            .BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink
            .SetIconAlignment(Me.txtDescription, _
                    System.Windows.Forms.ErrorIconAlignment.MiddleRight)
            ' Negative padding draws the error icon inside the right edge of the text box.
            .SetIconPadding(Me.txtDescription, -18)
        End With
    End Sub
    Private Sub txtDescription_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
            Handles txtDescription.Validating
        Me.ValidateDescription()
    End Sub
    Private Sub ValidateForm()
        Me.ValidateDescription()
    End Sub
    ''' <summary>
    ''' Stops when the mandatory check fails. Otherwise it compares descriptions case-insensitively
    ''' against every stored filter; for a stored record it skips that record's own slot, so keeping
    ''' a description is not a clash. E.g. typing "open" on record 3 while Filters(0) is "OPEN" sets
    ''' the error.
    ''' </summary>
    Private Sub ValidateDescription()
        If Not (SytarelMain.oNeedle.FormValidation.ValidateMandatory( _
                Me.txtDescription, Me.lblDescription.Text, _
                Me.ErrorProvider1)) Then Exit Sub
        For Index As Integer = 0 To Me.Connection.Filter.Filters.Count - 1
            Dim Validate As Boolean = False
            If Me.rcsRecordIndex.DisplayMode = Agora.Needle.RecordSelector.DisplayModes.IsNew Then
                Validate = True
            Else
                Validate = (Index <> (Me._RecordCurrent - 1))
            End If
            If Validate Then
                If (Me.Connection.Filter.Filters(Index).Description.ToUpper = _
                        Me.EditItem.Description.ToUpper) Then
                    Me.ErrorProvider1.SetError( _
                            Me.txtDescription, _
                            SytarelMain.oAgora.Translate( _
                            "@ALREADY_EXISTS", _
                            New String() {"@DESCRIPTION", Me.Connection.Filter.Filters(Index).Description}))
                    Exit Sub
                End If
            End If
        Next Index
        ' No clash was found, so any duplicate error is cleared.
        Me.ErrorProvider1.SetError(Me.txtDescription, "")
    End Sub
    Private Sub cmdClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cmdClose.Click
        ' If the connection cannot bring its display up to date, the form aborts and closes
        ' without a save prompt.
        If Not Me.Connection.EnsureDisplayIsUpToDate Then
            Me.Abort()
            Exit Sub
        End If
        Me.Close()
    End Sub
    ''' <summary>
    ''' Returns True at once when aborting. Otherwise it saves window metrics and runs the save
    ''' logic with a default-style argument, so unsaved edits prompt; a cancel returns False and
    ''' blocks the close.
    ''' </summary>
    Private Function Finish() As Boolean

        ' can try to make close from a dialog box
        If Me._IsAborting Then Return (True)

        ' windows
        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, Me._WindowMetrics)

        Dim e As New Agora.Needle.RecordSelector.EventArgs
        Me.SaveCurrentRecord(e)
        Return Not (e.Cancel)

    End Function

#Region " Popup Actions "
    ''' <summary>
    ''' Builds the Action button's menu: the selector's own commands, then Copy, Paste, Edit, Help
    ''' and Close. EnablePopupItems finds items by their Name, so those names must stay in step with
    ''' it. Each icon is appended to the image list and gets the last index.
    ''' </summary>
    Private Sub InitialisePopupAction()
        'Menu items
        Dim BarItem As New System.Windows.Forms.ToolStripMenuItem

        Me.rcsRecordIndex.GenerateContextMenuStrip(Me._ParentBarContextMenu, Me._ParentBarContextMenuImages)
        Me._ParentBarContextMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        'Add an Copy item
        BarItem = New System.Windows.Forms.ToolStripMenuItem()
        With BarItem
            .Text = SytarelMain.oAgora.Translate("@COPY&")
            .Name = "Copy"
            AddHandler .Click, AddressOf Me.BarItemClickCopy

            'Create and fill the ImageList with icons for corresponding commands
            Me._ParentBarContextMenuImages.Images.Add( _
                    SytarelMain.oNeedle.ResourceManager.IconGet( _
                    SytarelMain.IconHashTable, "Copy"))
            .ImageIndex = Me._ParentBarContextMenuImages.Images.Count - 1
        End With

        'Add the submenu item to the parent menu
        Me._ParentBarContextMenu.Items.Add(BarItem)

        'Add an Paste item
        BarItem = New System.Windows.Forms.ToolStripMenuItem()
        With BarItem
            .Text = SytarelMain.oAgora.Translate("@PASTE&")
            .Name = "Paste"
            AddHandler .Click, AddressOf Me.BarItemClickPaste

            'Create and fill the ImageList with icons for corresponding commands
            Me._ParentBarContextMenuImages.Images.Add( _
                    SytarelMain.oNeedle.ResourceManager.IconGet( _
                    SytarelMain.IconHashTable, "Paste"))
            .ImageIndex = Me._ParentBarContextMenuImages.Images.Count - 1
        End With

        'Add the submenu item to the parent menu
        Me._ParentBarContextMenu.Items.Add(BarItem)

        'add an edit expression item
        BarItem = New System.Windows.Forms.ToolStripMenuItem()
        With BarItem
            .Text = SytarelMain.oAgora.Translate("@EDIT&")
            .Name = "EditExpression"
            AddHandler .Click, AddressOf Me.BarItemClickEditExpression
        End With

        'Add the submenu item to the parent menu
        Me._ParentBarContextMenu.Items.Add(BarItem)
        Me._ParentBarContextMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)

        'Add an Help item
        With Me.BarItemHelp
            .Text = SytarelMain.oAgora.Translate("@HELP&")
            Me._ParentBarContextMenuImages.Images.Add( _
                    SytarelMain.oNeedle.SystemIcons.ImageList.Images(0))
            .ImageIndex = Me._ParentBarContextMenuImages.Images.Count - 1
        End With

        'Add the submenu item to the parent menu
        Me._ParentBarContextMenu.Items.Add(Me.BarItemHelp)

        'Add an Close item
        With Me.BarItemClose
            .Text = SytarelMain.oAgora.Translate("@CLOSE&")
            AddHandler .Click, AddressOf Me.cmdClose_Click
        End With

        'Add the submenu item to the parent menu
        Me._ParentBarContextMenu.Items.Add(Me.BarItemClose)
    End Sub


    Private Sub BarItemClickCopy(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Items without an expression have nothing to copy. A clone is stored, so later edits do
        ' not change the clipboard.
        If Me.EditItem.Expression Is Nothing Then Exit Sub
        Me.FilterCopy = Me.EditItem.Expression.Clone()
        Me.EnablePopupItems()
    End Sub
    Private Sub BarItemClickPaste(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The clipboard is cloned again on paste, so it can be pasted more than once; the
        ' description is left as it was.
        Me.EditItem.Expression = Me.FilterCopy.Clone()
        Me.Synchronise()
    End Sub
    Private Sub BarItemClickEditExpression(ByVal sender As Object, ByVal e As System.EventArgs)
        cmdAssistExpression_Click(sender, e)
    End Sub
    Private Sub EnablePopupItems()
        With CType(Me._ParentBarContextMenu.Items("Copy"), System.Windows.Forms.ToolStripMenuItem)
            ' Copy and EditExpression are disabled only on record 1; Paste needs something copied.
            .Enabled = (Me.rcsRecordIndex.RecordCurrent <> 1)
        End With
        With CType(Me._ParentBarContextMenu.Items("Paste"), System.Windows.Forms.ToolStripMenuItem)
            .Enabled = Me.FilterCopy IsNot Nothing
        End With
        With CType(Me._ParentBarContextMenu.Items("EditExpression"), System.Windows.Forms.ToolStripMenuItem)
            .Enabled = (Me.rcsRecordIndex.RecordCurrent <> 1)
        End With
    End Sub
    Private Sub cmdAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAction.Click
        ' The menu opens near the button's right edge, a little below its vertical centre.
        Me._ParentBarContextMenu.Show( _
                    Me.cmdAction, _
                    New System.Drawing.Point(Me.cmdAction.Width - 12, Me.cmdAction.Height \ 2 + 4))
    End Sub
    Private Sub BarItemHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarItemHelp.Click
        SytarelMain.oAgora.HelpDisplay("SYTAREL:FilterManager")
    End Sub


    Private Sub cmdAssistExpression_Click _
            (ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles cmdAssistExpression.Click
        ' An empty initialised expression is created first, so the builder always receives one.
        If Me.EditItem.Expression Is Nothing Then
            Me.EditItem.Expression = New FilterExpression(Me._ConnectionIndex, FilterExpressionStyleValue.Filter)
            Me.EditItem.Expression.ExpressionLogical.InitialiseExpressions()
        End If

        'Pass the copied expression over
        Dim ExpressionBuilder As FilterExpressionBuilder = _
                New FilterExpressionBuilder(Me._ConnectionIndex, Me.EditItem.Expression, Me.FilterCopy)

        ' Shown modally; its result replaces the expression, and its clipboard replaces
        ' FilterCopy, so copies made inside the builder carry over.
        ExpressionBuilder.ShowDialog()
        Me.EditItem.Expression = ExpressionBuilder.Result

        Me.FilterCopy = ExpressionBuilder.FilterCopy
        ExpressionBuilder.Dispose()

        Me.Synchronise()
    End Sub


#End Region


    Private Sub txtDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged
        ' Keeps EditItem.Description in step with the text box, so validation and IsEdited compare
        ' what was typed.
        Me.EditItem.Description = Me.txtDescription.Text
    End Sub
End Class
