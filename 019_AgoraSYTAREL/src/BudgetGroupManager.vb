''' <summary>
''' Edits the budget groups of one connection one record at a time: a record selector moves through
''' a list loaded from the BudgetGroup table, and each shown record is copied into a working item.
''' On load the form picks the record that matches the console's selected tree node, pushes the
''' working item into the controls, then applies any preset defaults. Controls feed back into the
''' working item through cached name-to-Guid lookups for parent, profile and contact. These caches
''' are refreshed when a box loses focus or an assist button is used. Record moves, saves, lookups
''' and closing first run a save check that compares the working item with its stored copy,
''' validates it and writes it inside a transaction. Two separate flags suppress events: one for the
''' parent-style combo while controls are filled, and one for the selector handlers while a save or
''' delete runs.
''' </summary>
Public Class BudgetGroupManager
#Region " Windows Form Designer Data"

	''' <summary>
	''' Holds the most recent form made by GetForm; cleared when that form closes.
	''' </summary>
	Private Shared _Instance As BudgetGroupManager

	''' <summary>
	''' Makes a new form on each call and stores it as the shared instance, replacing any earlier
	''' reference; an existing form is not reused here.
	''' </summary>
	Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As BudgetGroupManager

		_Instance = New BudgetGroupManager(ConnectionIndex)
		Return _Instance

	End Function

	''' <summary>
	''' Closes without saving. The flag makes Finish return True at once and makes
	''' BeforeCurrentRecordChange cancel any pending move.
	''' </summary>
	Public Sub Abort()

		_IsAborting = True
		Me.Close()

	End Sub

	''' <summary>
	''' Cancels the close when Finish reports that the user cancelled the save prompt or that
	''' validation failed.
	''' </summary>
	Private Sub Form_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs)

		e.Cancel = (Not Finish())

	End Sub

	''' <summary>
	''' Tells the connection's controller the form has gone, clears the shared instance and disposes
	''' the form.
	''' </summary>
	Private Sub Form_Closed(sender As Object, e As EventArgs)

		Connection.FormControllers.BudgetGroupManager.FormClosed()
		_Instance = Nothing
		Me.Dispose()

	End Sub

	''' <summary>
	''' Looked up afresh on each use from the connection index given at construction.
	''' </summary>
	Private ReadOnly Property Connection As TreeItemConnection
		Get
			return SYTAREL.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	''' <summary>
	''' The dialog for one product connection of the tree.
	''' </summary>
	Public Sub New(ByVal ConnectionIndex As Integer)
	    InitializeComponent()
	    _ConnectionIndex = ConnectionIndex
	End Sub

	Private _ConnectionIndex As integer
	''' <summary>
	''' One-based position of the shown record in _Item; 0 means a new, unsaved record.
	''' </summary>
	Private _RecordCurrent As Integer
	Private _SuperFieldIndex As Integer 
	''' <summary>
	''' Working copy of the shown record. It is a clone, so edits leave _Item untouched until saved,
	''' and IsEdited can compare the two.
	''' </summary>
	Private EditItem As VbmBudgetGroupItem
	''' <summary>
	''' Profile text last resolved by ProfileChange, with its Guid. The Guid is empty when the text
	''' matched no profile, and the Guid, not the text, is what gets saved.
	''' </summary>
	Private LastProfileText As String
	Private LastProfileGuid As String
	''' <summary>
	''' Parent as last resolved by ParentChange or loaded from the record. An unresolved name leaves
	''' the Guid empty and the type Budget.
	''' </summary>
	Private LastParentNameText As String
	Private LastParentGuid As String
	Private LastParentType As VbmBudgetGroupParentType
	''' <summary>
	''' Contact text and Guid, cached the same way as the profile pair.
	''' </summary>
	Private LastContactText As String
	Private LastContactGuid As String
	''' <summary>
	''' Set while controls are filled so the parent-style combo handler does not clear the parent
	''' name. It is a separate flag from _IsIgnoreEvents, which guards the selector handlers.
	''' </summary>
	Private IsIgnoreEvents As Boolean
	Private _WindowMetrics As Needle.WindowMetricDetail

	Private _ParentBarContextMenu As ContextMenuStrip
	Private _ParentBarContextMenuImages As ImageList

	Private BarItemClose As ToolStripMenuItem
	Private WithEvents BarItemHelp As ToolStripMenuItem
#End Region

	''' <summary>
	''' Order matters: InitialiseForm loads the list and chooses the record, Synchronise pushes that
	''' record into the controls, and DefaultValueSet then overrides fields from the preset
	''' properties.
	''' </summary>
	Private Sub Form_Load(ByVal sender As Object, ByVal e As EventArgs)

		InitialiseForm()
		Synchronise()
		DefaultValueSet()

	End Sub

	''' <summary>
	''' Only the width can be resized; the height is forced back to the minimum unless the window is
	''' maximised.
	''' </summary>
	Private Sub Form_Resize(sender As Object, e As EventArgs)

		If Me.WindowState = FormWindowState.Maximized Then

			Exit Sub

		End If

		If (Me.Height <> Me.MinimumSize.Height) Then

			Me.Height = Me.MinimumSize.Height

		End If

	End Sub
	Private Sub InitialiseForm()

		' Translation runs only at run time, so the designer can open the form.
		If Me.DesignMode = False Then

			SYTAREL.oAgora.FormTranslate(Me)
			lblDispatchFilePath.Text = SYTAREL.oAgora.Translate("@DISPATCH%", "@FILEPATH")
			cmdAction.Text = SYTAREL.oAgora.Translate("@ACTION_APPLY &A")

		End If

		tbpDefault.ToolTipText = "General detail"

		' Keeps the combo handler quiet while InitialiseComboParent resets the parent style
		' further down.
		IsIgnoreEvents = True
		udfValues.Initialise(_ConnectionIndex)
		' The list must be loaded before a record is chosen, because record positions are indexes
		' into _Item.
		SynchroniseItems()

		' An empty list opens straight into new-record mode.
		If (_Item.Count = 0) Then

			RecordCurrentChange(0)

		Else

			Try

				' Maps the console's selected tree item to a record: a group shows itself, and a
				' workbook or stored file shows its parent group. FindIndexByGuid gives a
				' zero-based index, so the +1 below converts it; index 2 becomes record 3. A Guid
				' that is not found gives -1, which becomes 0 and opens a new record. Any
				' exception falls back to record 1.
				Dim Item As New SytarelBudgetObject(SYTAREL.oConsole.GetSelectedNode.ConsoleTreeItemGet)
				Dim RecordCurrent As Integer
				Select Case Item.Style

					Case VbmBudgetObjectStyle.Group

						RecordCurrent = Me.Connection.Database.TableHandlers.BudgetGroup.FindIndexByGuid(_Item, Item.Guid)

					Case VbmBudgetObjectStyle.Workbook, VbmBudgetObjectStyle.StoredFile

						RecordCurrent = Me.Connection.Database.TableHandlers.BudgetGroup.FindIndexByGuid(_Item, Item.ParentGuid)

					Case Else

						' unrecognised object

						RecordCurrent = 0

				End Select

				RecordCurrentChange(RecordCurrent + 1)

			Catch

				RecordCurrentChange(1)

			End Try

		End If
		
		With Me.Connection

			Dim CurrentUser As VbmUser
			CurrentUser = .Filter.CurrentUser

			With rcsRecordIndex

				' Initial command rights come from the user's global permission bits; a nonzero
				' result of And with a flag means the right is granted.
				' SynchroniseFormFromEditItem later recomputes these rights from the per-group
				' level. Delete is also refused when the list is empty.
				.IsAllowCommandNew = (Not (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GroupEdit) = 0)
				.IsAllowCommandSave = (Not (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GroupEdit) = 0)
				.IsAllowCommandDelete = ((Not (CurrentUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GroupDelete) = 0) And (Not _Item.Count = 0))
				.Refresh()

			End With

		End With
		
		SYTAREL.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)

		InitialisePopupAction()
		InitialiseComboParent()

		' Recorded after the combo is filled, so the first real change of style is detected by
		' comparing against it.
		LastSelectedParentTypeIndex = cboParentStyle.SelectedIndex
		IsIgnoreEvents = False
		_IsInitialised = True
		
	End Sub

	''' <summary>
	''' Item positions and Tags must agree with the ParentType enum. SynchroniseFormFromEditItem
	''' sets SelectedIndex directly from EditItem.ParentType, and the validators switch on the Tag
	''' as 0 for a budget parent and 1 for a group parent.
	''' </summary>
	Private Sub InitialiseComboParent()

		Dim Item As Needle.ComboBoxItem

		With cboParentStyle

			.DropDownStyle = ComboBoxStyle.DropDownList
			.Items.Clear()
			.DisplayMember = "Text"

			Item = New Needle.ComboBoxItem(SYTAREL.oAgora.Translate("@BGT_BUDGET"))
			Item.Tag = VbmBudgetGroupParentType.Budget
			.Items.Add(Item)

			Item = New Needle.ComboBoxItem(SYTAREL.oAgora.Translate("@BGT_CCENTRE"))
			Item.Tag = VbmBudgetGroupParentType.Group
			.Items.Add(Item)

			.SelectedIndex = 0

		End With

	End Sub

	''' <summary>
	''' Refreshes the title and icon, points the selector at _RecordCurrent, and shows the working
	''' item with editing allowed subject to permissions.
	''' </summary>
	Private Sub Synchronise()

		Me.Icon = SYTAREL.oNeedle.ResourceManager.IconGet(SYTAREL.IconHashTable, "Manage Budget Groups", Needle.IconManager.IconStyle.Root)
		Me.Text = SYTAREL.oAgora.Translate("@BGTG_MANAGE") & " [" & Connection.Text & "]"

		rcsRecordIndex.RecordCurrent = _RecordCurrent

		' Record 0 switches the selector to new-record display.
		If _RecordCurrent = 0 Then

			rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew

		End If

		SynchroniseFormFromEditItem(True)

	End Sub

	''' <summary>
	''' Fills the controls from EditItem and decides which of them are editable. The caller passes
	''' True to allow editing, and that is then narrowed by permission.
	''' </summary>
	Private Sub SynchroniseFormFromEditItem(Enabled As Boolean)

		Me.IsIgnoreEvents = True

		' Level holds the current user's permission bits on this group, and is 0 when the user has
		' no BudgetUser row for its Guid. The super-user profile replaces it with All.
		Dim Level As Integer

		Dim LevelUser As VbmBudgetUser
		Dim CurrentUser As vbmUser = Connection.Filter.CurrentUser
		LevelUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(CurrentUser.UserId, editItem.Guid)

		If LevelUser Is Nothing = False Then

			Level = LevelUser.Permissions

		End If

		If SYTAREL.oAgora.User.ProfileGrantsAccessTo(CurrentUser.UserName, Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then

			Level = SecuritySettings.VbmSecuritySettingsStyle.All

		End If

		If Enabled Then

			' An unsaved new record is editable. _IsSaveInProgressNewRecord makes a just-saved
			' record go to the GroupEdit test instead. Otherwise editing needs the GroupEdit bit
			' in Level, so a level of 0 disables the edit boxes.
			If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew And (_IsSaveInProgressNewRecord = False) Then

				' new record

				Enabled = True

			Else

				Enabled = (Not ((Level And SecuritySettings.VbmSecuritySettingsStyle.GroupEdit) = 0))

			End If

		End If

		Try

			With rcsRecordIndex

				' In demo mode New is refused once two or more groups exist.
				If SYTAREL.IsDemoMode And _Item.Count >= 2 Then

					.IsAllowCommandNew = False

				Else

					.IsAllowCommandNew = True

				End If

				.IsAllowCommandDelete = ((Not (Level And SecuritySettings.VbmSecuritySettingsStyle.GroupDelete) = 0) And (Not _Item.Count = 0))

				.IsAllowCommandSave = Enabled

			End With

			txtName.Enabled = Enabled
			txtName.Text = EditItem.Name

			' The adjustment checkbox follows its own rules in EnableAdjustmentGroup, which are
			' applied only when editing is allowed.
			If Enabled Then

				EnableAdjustmentGroup()

			Else

				chkAdjustmentGroup.Enabled = False

			End If

			chkAdjustmentGroup.Checked = EditItem.IsAdjustmentGroup

			txtParentName.Enabled = Enabled
			cmdAssistParentName.Enabled = Enabled
			cboParentStyle.Enabled = Enabled
			' Relies on the combo items being in enum order, with Budget first.
			cboParentStyle.SelectedIndex = EditItem.ParentType

			Dim BudgetItem As VbmBudgetItem
			Dim BudgetGroupItem As VbmBudgetGroupItem
			Dim Item As VbmProfileItem

			' Resolves the parent Guid to a name and seeds the parent cache, so ParentChange sees
			' no change until the user edits the name. Lookup exceptions are swallowed and treated
			' like a missing parent, which blanks the name and resets the cache to an empty Budget
			' parent.
			Select Case EditItem.ParentType

				Case VbmBudgetGroupParentType.Budget

					BudgetItem = Nothing
					Try
						BudgetItem = Connection.Database.TableHandlers.Budget.FindByGuid(EditItem.ParentGuid)
					Catch Ex As Exception
					End Try

					If BudgetItem Is Nothing Then

						txtParentName.Text = ""
						LastParentNameText = ""
						LastParentGuid = ""
						LastParentType = VbmBudgetGroupParentType.Budget

					Else

						txtParentName.Text = BudgetItem.Name

						If (dtpDateDue.Value = SYTAREL.DateTimeDefault) Then

							dtpDateDue.Value = BudgetItem.DateDue

						End If

						LastParentNameText = BudgetItem.Name
						LastParentGuid = BudgetItem.Guid
						LastParentType = VbmBudgetGroupParentType.Budget

					End If

				Case VbmBudgetGroupParentType.Group

					BudgetGroupItem = Nothing
					Try
						BudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(EditItem.ParentGuid)
					Catch Ex As Exception
					End Try

					If BudgetGroupItem Is Nothing Then

						txtParentName.Text = ""
						txtParentName.Tag = ""
						LastParentNameText = ""
						LastParentGuid = ""
						LastParentType = VbmBudgetGroupParentType.Budget

					Else

						' Text is set before Tag because the TextChanged handler clears the Tag. A
						' group parent is identified by the Guid in the Tag, since several groups
						' can share a name.
						txtParentName.Text = BudgetGroupItem.Name
						txtParentName.Tag = EditItem.ParentGuid

						If (dtpDateDue.Value = SYTAREL.DateTimeDefault) Then

							dtpDateDue.Value = BudgetGroupItem.DateDue

						End If

						LastParentNameText = BudgetGroupItem.Name
						LastParentGuid = BudgetGroupItem.Guid
						LastParentType = VbmBudgetGroupParentType.Group

					End If

			End Select

			txtProfile.Enabled = Enabled
			cmdAssistProfile.Enabled = Enabled

			' Profile and contact are resolved the same way: a found item seeds both the box and
			' the cache, while a missing or failing lookup clears both.
			Item = Nothing
			Try
				Item = Connection.Database.TableHandlers.Profile.FindByGuid(EditItem.ProfileGuid)
			Catch Ex As Exception
			End Try

			If Item Is Nothing Then

				txtProfile.Text = ""
				LastProfileText = ""
				LastProfileGuid = ""

			Else

				txtProfile.Text = Item.Name
				LastProfileText = Item.Name
				LastProfileGuid = Item.Guid

			End If

			txtContact.Enabled = Enabled
			cmdAssistContact.Enabled = Enabled

			Dim ContactItem As VbmContact

			ContactItem = Nothing
			Try
				ContactItem = Connection.Database.TableHandlers.Contact.FindByGuid(EditItem.ContactGuid)
			Catch Ex As Exception
			End Try

			If ContactItem Is Nothing Then

				txtContact.Text = ""
				LastContactText = ""
				LastContactGuid = ""

			Else

				txtContact.Text = ContactItem.DisplayName
				LastContactText = ContactItem.DisplayName
				LastContactGuid = ContactItem.Guid

			End If

			lblDispatchFilePath.Enabled = Enabled
			txtDispatchFilePath.Enabled = Enabled
			txtDispatchFilePath.Text = EditItem.DispatchPath
			cmdAssistDispatchFilePath.Enabled = Enabled

			' The due date stays editable whatever the permission level, and its value is finally
			' taken from EditItem itself.
			lblDateDue.Enabled = True
			dtpDateDue.Enabled = True

			dtpDateDue.Value = EditItem.DateDue

		Catch Ex As Exception
			' A failure while filling is shown to the user, and IsIgnoreEvents is still cleared
			' after it.
			SYTAREL.SafeMessage(Ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
		End Try

		IsIgnoreEvents = False

	End Sub

	''' <summary>
	''' Copies the controls back into EditItem. Parent, profile and contact come from the caches
	''' rather than the raw text, so the change handlers must run first for typed text to count;
	''' IsEdited and the save click do this. A group parent takes the Guid held in the parent box's
	''' Tag.
	''' </summary>
	Private Sub SynchroniseEditItemFromForm()

		EditItem.Name = txtName.Text

		EditItem.ParentType = LastParentType

		If LastParentType = VbmBudgetGroupParentType.Group Then

			EditItem.ParentGuid = txtParentName.Tag

		Else

			EditItem.ParentGuid = LastParentGuid

		End If

		EditItem.ProfileGuid = LastProfileGuid

		EditItem.DateDue = dtpDateDue.Value

		EditItem.ContactGuid = LastContactGuid

		EditItem.DispatchPath = txtDispatchFilePath.Text

		EditItem.IsAdjustmentGroup = chkAdjustmentGroup.Checked

	End Sub

	''' <summary>
	''' Stored records in selector order, where record n is _Item(n - 1). Reloaded by
	''' SynchroniseItems after saves and deletes.
	''' </summary>
	Private _Item As Generic.List(Of VbmBudgetGroupItem)

	''' <summary>
	''' Makes record Value the working item. 0 gives a blank item; otherwise the item is a clone of
	''' _Item(Value - 1), so record 3 clones _Item(2). The user-defined field control gets a
	''' matching object. The parent at this point is remembered as the original, so ValidateParent
	''' can detect a move. Earlier error marks are cleared.
	''' </summary>
	Private Sub RecordCurrentChange(ByVal Value As Integer)

		_RecordCurrent = Value

		If Value = 0 Then

			EditItem = New VbmBudgetGroupItem
			udfValues.Object = New SytarelBudgetObject(Nothing)

		Else

			EditItem = _Item(_RecordCurrent - 1).Clone
			udfValues.Object = New SytarelBudgetObject(EditItem)

		End If

		OriginalParentGuid = EditItem.ParentGuid
		OriginalParentType = EditItem.ParentType

		SYTAREL.oNeedle.FormValidation.ClearErrors(Controls, ErrorProvider1)

	End Sub

	''' <summary>
	''' Runs before any selector command. If the connection's display cannot be brought up to date,
	''' the command is cancelled and the form aborts; otherwise the form is brought to the front.
	''' </summary>
	Private Sub rcsRecordIndex_BeforeAnything(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeAnything

		If _IsIgnoreEvents Then Exit Sub

		If (Not Connection.EnsureDisplayIsUpToDate) Then

			e.Cancel = True
			Abort()
			Exit Sub

		End If

		Activate()

	End Sub

	''' <summary>
	''' While aborting, the move is cancelled. While events are ignored, the move goes ahead
	''' unchecked. Otherwise the save check may cancel it.
	''' </summary>
	Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeCurrentRecordChange

		If _IsIgnoreEvents Or _IsAborting Then

			e.Cancel = _IsAborting
			Exit Sub

		End If

		SaveCurrentRecord(e)

	End Sub

	''' <summary>
	''' After a move, loads the selector's new position and redraws.
	''' </summary>
	Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange

		If _IsIgnoreEvents Then Exit Sub
		RecordCurrentChange(rcsRecordIndex.RecordCurrent)
		Synchronise()

	End Sub

	''' <summary>
	''' Starts a blank working item and a blank field object, and takes the original parent from the
	''' blank item; _RecordCurrent is left as it was.
	''' </summary>
	Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick

		If _IsIgnoreEvents Then Exit Sub
		txtName.Focus()

		EditItem = New VbmBudgetGroupItem
		OriginalParentGuid = EditItem.ParentGuid
		OriginalParentType = EditItem.ParentType

		udfValues.Object = New SytarelBudgetObject(Nothing)
		SynchroniseFormFromEditItem(True)

		SYTAREL.oNeedle.FormValidation.ClearErrors(Controls, ErrorProvider1)

	End Sub

	''' <summary>
	''' Collects unsaved edits into an undo copy, then reloads the stored record so the delete works
	''' on its stored Guid. On success the list is reloaded and the form follows whatever position
	''' the selector now holds. When the delete returns False, the undo copy is put back so the
	''' user's edits reappear. Selector events are suppressed throughout.
	''' </summary>
	Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick

		SynchroniseEditItemFromForm()
		Dim ItemUndo = CType(EditItem.Clone, VbmBudgetGroupItem)
		RecordCurrentChange(_RecordCurrent)
		Synchronise()

		Try

			_IsIgnoreEvents = True

			If BudgetGroupHelper.Delete(Connection, EditItem.Guid, True) Then

				SynchroniseItems()
				_RecordCurrent = rcsRecordIndex.RecordCurrent
				RecordCurrentChange(_RecordCurrent)
				Synchronise()

			Else

				EditItem = ItemUndo
				Synchronise()

			End If

		Finally

			_IsIgnoreEvents = False

		End Try

		Activate()

	End Sub

	Private Sub rcsRecordIndex_SaveClick(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.SaveClick

		' Runs first so a parent name that was typed but not yet left is resolved before the save
		' check reads the cache.
		ParentChange()
		SaveCurrentRecord(e)
		If e.Cancel Then Exit Sub

		' A new record is taken to be last in the reloaded list, so the form moves to position
		' Count; with 5 groups after the save it shows record 5. The flag makes that redraw apply
		' the edit permission rather than the new-record rule.
		If (rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew) Then

			_RecordCurrent = _Item.Count
			_IsSaveInProgressNewRecord = True
			Synchronise()
			_IsSaveInProgressNewRecord = False

		Else

			Me.SynchroniseFormFromEditItem(True)

		End If

	End Sub

	Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As Needle.Lookup.DetailBasic) Handles rcsRecordIndex.GotoClick

		' Saves or prompts first, and a cancel stops the lookup. The lookup list is zero-based, so
		' current record n is preselected as item n - 1, and the chosen item's Tag, also
		' zero-based, is turned back into a record number by adding 1.
		Dim e As New Needle.RecordSelector.EventArgs
		SaveCurrentRecord(e)
		If e.Cancel Then Exit Sub

		Connection.Database.TableHandlers.BudgetGroup.GetLookupData(LookupData, False, "")
		If Not (_RecordCurrent = 0) Then LookupData.Item(_RecordCurrent - 1).IsSelected = True
		LookupData.WindowMetrics.Group = "SYTAREL"
		LookupData.WindowMetrics.KeyId = "wmProfileLookup"

		Using Form As New Needle.LookupBasic(LookupData)
			Form.ShowDialog()

			If Not Form.IsResultValid Then

				Exit Sub

			End If

			RecordCurrentChange(CInt(Form.lvItem.SelectedItems(0).Tag) + 1)
		End Using
		Synchronise()
		rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsBrowse

	End Sub

	''' <summary>
	''' True when the form, copied into EditItem, equals a freshly made item, meaning nothing was
	''' entered. The test copies the controls into EditItem as it runs.
	''' </summary>
	Private Function IsEmpty() As Boolean

		Dim Item As New VbmBudgetGroupItem

		SynchroniseEditItemFromForm()

		Return Item.Equals(EditItem)

	End Function

	''' <summary>
	''' Compares the working item with its stored copy, or with a blank item in new mode. It also
	''' stores that copy in CheckItemForReorderBeforeSave, which the save needs in order to know the
	''' parent before editing, so this must run before SaveCurrentRecordHelperSave. Profile and
	''' contact text are resolved first so typed values count. When the items match, unsaved
	''' user-defined field values still count as an edit.
	''' </summary>
	Private Function IsEdited() As Boolean

		Dim Item As VbmBudgetGroupItem

		If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then

			Item = New VbmBudgetGroupItem

		Else

			Item = _Item(_RecordCurrent - 1)
			If (Item Is Nothing) Then Return False

		End If

		CheckItemForReorderBeforeSave = Item

		ContactChange()
		ProfileChange()

		SynchroniseEditItemFromForm()

		If (Not Item.Equals(EditItem)) Then

			Return True

		Else

			Return udfValues.IsEdited

		End If

	End Function
	''' <summary>
	''' Stored version of the record from before editing, set by IsEdited; its ParentGuid tells the
	''' save whether the group moved.
	''' </summary>
	Private CheckItemForReorderBeforeSave As VbmBudgetGroupItem

	Private _IsAborting As Boolean
	Private _IsInitialised As Boolean
	Private _IsIgnoreEvents As Boolean
	Private _IsSaveInProgressNewRecord As Boolean
	''' <summary>
	''' Set by ValidateParent when it rejects the parent, so ParentChange does not copy defaults
	''' from a rejected parent. Cleared at the start of each ValidateParent.
	''' </summary>
	Private _IsPermissionErrorAlreadyReported As Boolean
	''' <summary>
	''' Set when a move between adjustment and non-adjustment groups is rejected; it keeps the
	''' adjustment checkbox disabled.
	''' </summary>
	Private _IsAdjustmentGroupErrorReported As Boolean

	''' <summary>
	''' Decides what happens to the current record before the selector acts. For an edited record,
	''' Discard drops the edits, Save writes them, and any other style asks Yes/No/Cancel, where
	''' Cancel sets e.Cancel. For an unedited record, Save still writes, a blank new record is let
	''' through, and anything else is validated so an invalid record cannot be left. The Finally
	''' resets _IsIgnoreEvents on every exit path, including the early Exit Sub lines.
	''' </summary>
	Private Sub SaveCurrentRecord(ByRef e As Needle.RecordSelector.EventArgs)

		If _IsIgnoreEvents Then Exit Sub

		Try

			_IsIgnoreEvents = True

			If IsEdited() Then

				Select Case e.Style

					Case Needle.RecordSelector.EventArgActionStyle.Discard

						' do nothing

						Exit Sub

					Case Needle.RecordSelector.EventArgActionStyle.Save

						SaveCurrentRecordHelperValidateAndSave(e)
						Exit Sub

					Case Else
						Dim Response = SYTAREL.SafeMessage(SYTAREL.oAgora.Translate("@RECORD_SAVECUR"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)

						Select Case Response

							Case DialogResult.Yes

								SaveCurrentRecordHelperValidateAndSave(e)
								Exit Sub

							Case DialogResult.No

								Exit Sub

							Case DialogResult.Cancel

								e.Cancel = True

						End Select

						Exit Sub

				End Select

			Else

				Select Case e.Style

					Case Needle.RecordSelector.EventArgActionStyle.Save

						SaveCurrentRecordHelperValidateAndSave(e)
						Exit Sub

				End Select

				If (rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew) And IsEmpty() Then Exit Sub

			End If

			SaveCurrentRecordHelperValidateAndCheckToSave(e)

		Finally

			_IsIgnoreEvents = False

		End Try

	End Sub

	''' <summary>
	''' Validates without writing; any error left on the form cancels the selector action.
	''' </summary>
	Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As Needle.RecordSelector.EventArgs)

		ValidateForm()

		If (Not SYTAREL.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, SYTAREL.ProjectDisplayName, False, False)) Then

			e.Cancel = True

		End If

	End Sub

	''' <summary>
	''' A BudgetRestructureInProgress system message is posted for the whole validate-and-save and
	''' removed in the Finally, whether the save succeeds, fails or throws. A validation or save
	''' failure cancels the selector action.
	''' </summary>
	Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As Needle.RecordSelector.EventArgs)

		Dim SystemMessage As VbmSystemMessageItem

		Try

			' Set the system message to indicate budget restructure in progress

			SystemMessage = New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
			Connection.Database.TableHandlers.SystemMessage.Add(SystemMessage)

			ValidateForm()

			If (Not SYTAREL.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, ErrorProvider1, SYTAREL.ProjectDisplayName, False, True)) Then

				' Form Validation failed - the focus was set in ValidateFormForContinue

				e.Cancel = True
				Exit Sub

			End If

			If (Not SaveCurrentRecordHelperSave()) Then

				e.Cancel = True

			End If

		Finally

			Connection.Database.TableHandlers.SystemMessage.DeleteAll()

		End Try

	End Sub

	''' <summary>
	''' Writes the working item inside a transaction and returns False after a rollback when the
	''' add, default users, field values or budget move fail.
	''' </summary>
	Private Function SaveCurrentRecordHelperSave() As Boolean

		'-- Purpose: Add to the database

		If (rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew) Then

			' New Record

			SYTAREL.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

			' A new group goes to the end of its siblings: if the highest display index under the
			' parent is 4, it gets 5.
			EditItem.DisplayIndex = Connection.Database.TableHandlers.BudgetGroup.GetMaxDisplayIndexByParentGuid(EditItem.ParentGuid)
			EditItem.DisplayIndex += 1

			If (Not Connection.Database.TableHandlers.BudgetGroup.Add(EditItem)) Then

				SYTAREL.oAgora.Fenteno.ConnectionRollback(Connection.Object)
				Return False

			End If

			' Default users are granted on the new group; a failure here undoes the insert as
			' well.
			If (Not Connection.Database.TableHandlers.BudgetUser.AddDefaultUsers(VbmBudgetObjectStyle.Group, EditItem.Guid, EditItem.ParentGuid)) Then

				' We cannot proceed - rollback the transaction

				SYTAREL.oAgora.Fenteno.ConnectionRollback(Connection.Object)
				Return False

			End If

			SYTAREL.oAgora.Fenteno.ConnectionCommit(Connection.Object)

			' Reloads the list so the new group is in _Item.
			SynchroniseItems()

			' This applies when a group is created from record 0, e.g. from an empty list.
			If (_RecordCurrent = 0) Then

				RecordCurrentChange(_Item.Count)
				Synchronise()

			End If

			udfValues.Object = New SytarelBudgetObject(EditItem)

		Else

			' Existing record

			SYTAREL.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

			' User-defined field values are saved inside the same transaction, so their failure
			' also discards the update.
			If (Not udfValues.SaveValues) Then

				SYTAREL.oAgora.Fenteno.ConnectionRollback(Connection.Object)
				Return False

			End If

			' Compares against the pre-edit parent captured by IsEdited. A moved group is placed
			' after the last child of its new parent; an unmoved one keeps the index stored in the
			' table.
			If Not (CheckItemForReorderBeforeSave.ParentGuid = EditItem.ParentGuid) Then

				' change of parent - get new end of display index

				EditItem.DisplayIndex = Connection.Database.TableHandlers.BudgetGroup.GetMaxDisplayIndexByParentGuid(EditItem.ParentGuid)
				EditItem.DisplayIndex += 1

			Else

				' same parent = same display index

				EditItem.DisplayIndex = Connection.Database.TableHandlers.BudgetGroup.GetDisplayIndexByGuid(EditItem.Guid)

			End If

			Connection.Database.TableHandlers.BudgetGroup.Update(EditItem)

			' After a move, the old parent's children are renumbered. When the old and new items,
			' indexed by Connection, give different Guids, the user-defined field values are moved
			' to the new one, and a failure rolls everything back. A synchronisation record is
			' written for any move.
			If Not (CheckItemForReorderBeforeSave.ParentGuid = EditItem.ParentGuid) Then

				' change of parent - reorder original parent

				Connection.Database.TableHandlers.BudgetGroup.OrderFix(CheckItemForReorderBeforeSave.ParentGuid)

				' change of parent - is the new parent in another budget?

				If Not (CheckItemForReorderBeforeSave(Connection).Guid = EditItem(Connection).Guid) Then

					' new budget - update all children

					If (Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.MoveToNewBudget(New SytarelBudgetObject(EditItem), EditItem(Connection).Guid)) Then

						SYTAREL.oAgora.Fenteno.ConnectionRollback(Connection.Object)
						Return False

					End If

				End If

				Connection.WriteSynchronisationRecord()

			End If

			SYTAREL.oAgora.Fenteno.ConnectionCommit(Connection.Object)

		End If

		' If the display cannot be refreshed the form aborts; Exit Function returns the default
		' False, so the caller cancels its action.
		If (Not Connection.EnsureDisplayIsUpToDate) Then

			' If we can't set the display to be current then abort
			Abort()
			Exit Function

		End If

		Activate()
		SynchroniseItems()

		Return True

	End Function

	Private OriginalParentGuid As String
	Private OriginalParentType As VbmBudgetGroupParentType

	''' <summary>
	''' Error icons sit at the right of each box, pulled 18 pixels back over the box's end, and do
	''' not blink.
	''' </summary>
	Private Sub InitialiseErrorProvider()

		With ErrorProvider1

			.BlinkStyle = ErrorBlinkStyle.NeverBlink

			.SetIconAlignment(txtName, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(txtName, -18)

			.SetIconAlignment(txtParentName, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(txtParentName, -18)

			.SetIconAlignment(txtProfile, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(txtProfile, -18)

			.SetIconAlignment(txtDispatchFilePath, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(txtDispatchFilePath, -18)

			.SetIconAlignment(txtContact, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(txtContact, -18)

		End With

	End Sub

	''' <summary>
	''' The Validating handlers only set or clear error marks and leave e.Cancel alone, so focus can
	''' leave an invalid box; the marks are checked when saving.
	''' </summary>
	Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating

		ValidateName()

	End Sub

	Private Sub txtProfile_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtProfile.Validating

		ValidateProfile()

	End Sub

	Private Sub txtParentName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtParentName.Validating

		ValidateParent()

	End Sub

	Private Sub txtDispatchFilePath_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txtDispatchFilePath.Validating

		ValidateDispatchFilePath()

	End Sub

	Private Sub txtContact_Validating(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles txtContact.Validating

		ValidateContact()

	End Sub

	''' <summary>
	''' Runs the five field checks used by a save; each check sets or clears its own error mark.
	''' </summary>
	Private Sub ValidateForm()

		ValidateName()
		validateProfile()
		ValidateParent()
		ValidateDispatchFilePath()
		ValidateContact()

	End Sub

	''' <summary>
	''' The name is mandatory only when the box is editable; a duplicate name under the same parent
	''' also marks the name.
	''' </summary>
	Private Sub ValidateName()

		If txtName.Enabled AndAlso (Not SYTAREL.oNeedle.FormValidation.ValidateMandatory(txtName, lblName.Text, ErrorProvider1)) Then

			Exit Sub

		End If

		If ValidateParentDuplication() Then

			Exit Sub

		End If

		Me.ErrorProvider1.SetError(Me.txtName, "")

	End Sub

	''' <summary>
	''' Returns True when another group under the chosen parent already has the typed name. The
	''' comparison ignores case, so "Sales" clashes with "SALES". Both the name and parent boxes get
	''' the message. A blank name or parent, an unresolved parent, or no sibling groups give False.
	''' Exceptions are shown and also give False.
	''' </summary>
	Private Function ValidateParentDuplication() As Boolean

		Dim BudgetItem As VbmBudgetItem
		Dim BudgetGroupItem As VbmBudgetGroupItem
		Dim Items As Generic.List(Of VbmBudgetGroupItem)
		Dim ItemIsOnScreen As Boolean

		Try

			If (txtParentName.Text.Trim = "") Then

				Return False

			End If

			If (txtName.Text.Trim = "") Then

				Return False

			End If

			Items = Nothing

			' Case 0 and Case 1 follow the Tag values set in InitialiseComboParent. A budget
			' parent is found by name; a group parent is found by the Guid in the Tag.
			Select Case CInt(CType(cboParentStyle.SelectedItem, Needle.ComboBoxItem).Tag)

				Case 0

					BudgetItem = Connection.Database.TableHandlers.Budget.FindByName(txtParentName.Text)
					If (BudgetItem Is Nothing) Then

						Return False

					End If

					Items = Connection.Database.TableHandlers.BudgetGroup.FindArrayBudgetGroup(BudgetItem.Guid)

				Case 1

					BudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(txtParentName.Tag)
					If (BudgetGroupItem Is Nothing) Then

						Return False

					End If

					Items = Connection.Database.TableHandlers.BudgetGroup.FindArrayBudgetGroup(BudgetGroupItem.Guid)

			End Select

			If (Items Is Nothing) Then

				Return False

			End If

			If (Items.Count = 0) Then

				Return False

			End If

			' In new mode every sibling counts. When editing, the record's own row is skipped by
			' Guid so it does not clash with itself.
			For Index = 0 To Items.Count - 1

				ItemIsOnScreen = False

				If (rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew) Then

					ItemIsOnScreen = True

				ElseIf (EditItem.Guid = Items(Index).Guid) Then

					ItemIsOnScreen = False

				Else

					ItemIsOnScreen = True

				End If

				If (ItemIsOnScreen) Then

					If (txtName.Text.ToUpper = Items(Index).Name.ToUpper) Then

						Me.ErrorProvider1.SetError(Me.txtName, SYTAREL.oAgora.Translate("@EXISTS_NAM_AL%", "@BGT_CCENTRE", txtName.Text) & vbNewLine & SYTAREL.oAgora.Translate("@UNIQUE_PARENT"))
						Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@EXISTS_NAM_AL%", "@BGT_CCENTRE", txtName.Text) & vbNewLine & SYTAREL.oAgora.Translate("@UNIQUE_PARENT"))
						Return True

					End If

				End If

			Next

			' No clash was found, so both marks are cleared.
			Me.ErrorProvider1.SetError(Me.txtName, "")
			Me.ErrorProvider1.SetError(Me.txtParentName, "")

		Catch Ex As Exception

			SYTAREL.SafeMessage(Ex.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)

		End Try

		Return False

	End Function

	''' <summary>
	''' A profile is accepted if the box is blank or the name matches a profile; a disabled box is
	''' not checked.
	''' </summary>
	Private Sub ValidateProfile()

		If txtProfile.Enabled And (Not txtProfile.Text = "") Then

			If Connection.Database.TableHandlers.Profile.FindByName(txtProfile.Text) Is Nothing Then

				Me.ErrorProvider1.SetError(Me.txtProfile, SYTAREL.oAgora.Translate("@INVALID_GEN", "@VALUE", txtProfile.Text))
				Exit Sub

			End If

		End If

		Me.ErrorProvider1.SetError(Me.txtProfile, "")

	End Sub

	''' <summary>
	''' Checks that the parent exists, that the user may add under it, and that the group is not
	''' placed under itself, under its descendants or across the adjustment boundary. A failed check
	''' marks the parent box and exits, and the permission flag then blocks ParentChange.
	''' </summary>
	Private Sub ValidateParent()

		_IsPermissionErrorAlreadyReported = False

		If (txtParentName.Enabled) Then

			If (Not SYTAREL.oNeedle.FormValidation.ValidateMandatory(txtParentName, lblParentName.Text, ErrorProvider1)) Then

				Exit Sub

			End If

			If (Not txtParentName.Text = "") Then

				Dim CurrentUser As VbmUser = Connection.Filter.CurrentUser
				Dim LevelUser As VbmBudgetUser
				Dim ProfileGrantsAdminAll As Boolean

				' Super-users skip the add-permission checks below.
				ProfileGrantsAdminAll = SYTAREL.oAgora.User.ProfileGrantsAccessTo(CurrentUser.UserName, Engine.csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER)

				Select Case CInt(CType(cboParentStyle.SelectedItem, Needle.ComboBoxItem).Tag)

					Case 0

						' Parent style is a budget

						Dim BudgetItem As VbmBudgetItem

						BudgetItem = Connection.Database.TableHandlers.Budget.FindByName(txtParentName.Text)
						If (BudgetItem Is Nothing) Then

							Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@INVALID_GEN", "@VALUE", txtParentName.Text))
							Exit Sub

						End If

						' For new groups only, ordinary users need a BudgetUser row on the parent
						' with the GroupAdd bit. Having no row at all is reported as an invalid
						' value.
						If Not ProfileGrantsAdminAll Then

							If (rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew) Then

								LevelUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(CurrentUser.UserId, BudgetItem.Guid)
								If LevelUser Is Nothing Then

									' we're not currently a user - has permission been granted to add

									_IsPermissionErrorAlreadyReported = True
									Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@INVALID_GEN", "@VALUE", txtParentName.Text))
									Exit Sub

								Else

									If (LevelUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GroupAdd) = 0 Then

										_IsPermissionErrorAlreadyReported = True
										Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@SEC_PERM_NOADD"))
										Exit Sub

									End If

								End If

							End If

						End If

					Case 1

						' Parent style is a Budget Group

						If (CStr(txtParentName.Tag) = "") Then

							' With no Guid in the Tag, the typed name is looked up. No match is
							' invalid. Several matches are ambiguous, and the user is pointed to
							' the assist button. Exactly one match fills the Tag and updates the
							' cache.
							Dim GuidList = Connection.Database.TableHandlers.BudgetGroup.FindGuidListByName(txtParentName.Text)
							If (GuidList.Count = 0) Then

								Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@INVALID_GEN", "@VALUE", txtParentName.Text))
								Exit Sub

							ElseIf (GuidList.Count > 1) Then

								Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@VALUE_AMB%", txtParentName.Text) & vbNewLine & SYTAREL.oAgora.Translate("@ASSIST_USE"))
								Exit Sub

							Else

								txtParentName.Tag = GuidList(0)
								ParentChange()

							End If

						End If

						Dim BudgetGroupItem As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(txtParentName.Tag)
						If (BudgetGroupItem Is Nothing) Then

							_IsPermissionErrorAlreadyReported = True
							Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@INVALID_GEN", "@VALUE", txtParentName.Text))
							Exit Sub

						End If

						If (EditItem.Guid = BudgetGroupItem.Guid) Then

							_IsPermissionErrorAlreadyReported = True
							Me.ErrorProvider1.SetError(Me.txtParentName, "A Budget Group cannot be a member of itself")
							Exit Sub

						End If

						' Only a saved group has a Guid and so a hierarchy. The returned list is
						' searched for the proposed parent, and a hit is rejected as a child of
						' this group. If the hierarchy cannot be read, a warning is logged and the
						' check ends without a mark.
						If Not (EditItem.Guid = "") Then

							Dim HeirarchyList As List(Of String) = Nothing
							If (Not Connection.BudgetObjectGuidHeirarchyGet(EditItem.Guid, HeirarchyList)) Then

								SYTAREL.oAgora.Debug.Warning("Can't get object heirarchy")
								Exit Sub

							End If

							If HeirarchyList.Contains(BudgetGroupItem.Guid) Then

								_IsPermissionErrorAlreadyReported = True
								Me.ErrorProvider1.SetError(Me.txtParentName, "A Budget Group cannot be a member of a child of itself")
								Exit Sub

							End If

							If (EditItem.Guid = BudgetGroupItem.Guid) Then

								_IsPermissionErrorAlreadyReported = True
								Me.ErrorProvider1.SetError(Me.txtParentName, "A Budget Group cannot be a member of itself")
								Exit Sub

							End If

						End If

						If Not ProfileGrantsAdminAll Then

							If (rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew) Then

								LevelUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(CurrentUser.UserId, BudgetGroupItem.Guid)
								If LevelUser Is Nothing Then

									' we're not currently a user - has permission been granted to add

									_IsPermissionErrorAlreadyReported = True
									Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@INVALID_GEN", "@VALUE", txtParentName.Text))
									Exit Sub

								Else

									If (LevelUser.Permissions And SecuritySettings.VbmSecuritySettingsStyle.GroupAdd) = 0 Then

										_IsPermissionErrorAlreadyReported = True
										Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@SEC_PERM_NOADD"))
										Exit Sub

									End If

								End If

							End If
							
						End If

						' Applies only to existing records whose cached parent differs from the
						' original, and only to group-to-group moves. A move between an adjustment
						' and a non-adjustment parent is refused in both directions.
						If (Not (rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew)) Then

							' we are not in "New record" mode
							' did the user change the parent?

							If (Not (LastParentGuid = OriginalParentGuid)) Then

								' internally the new parent and old parents are different

								If (LastParentType = VbmBudgetGroupParentType.Group) Then

									' internally the new parent is a budget group
									' it can be a move from budget to group, but we're interested in the group to group move

									Dim CurrentParentBudgetGroupItem As VbmBudgetGroupItem
									CurrentParentBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(LastParentGuid)

									If (OriginalParentType = VbmBudgetGroupParentType.Group) Then

										' the move is a group to group move

										Dim OriginalParentBudgetGroupItem As VbmBudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(OriginalParentGuid)

										If (CurrentParentBudgetGroupItem.IsAdjustmentGroup = False) And (OriginalParentBudgetGroupItem.IsAdjustmentGroup = True) Then

											' Invalid movement
											' current model does not allow objects to be moved from adjust to non-adjust contexts

											_IsPermissionErrorAlreadyReported = True
											_IsAdjustmentGroupErrorReported = True

											' set the control
											Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@MOVE_NONADJ"))

											EnableAdjustmentGroup()
											Exit Sub

										ElseIf (CurrentParentBudgetGroupItem.IsAdjustmentGroup = True) And (OriginalParentBudgetGroupItem.IsAdjustmentGroup = False) Then

											' Invalid movement
											' current model does not allow objects to be moved from non-adjust to adjust contexts

											_IsPermissionErrorAlreadyReported = True
											_IsAdjustmentGroupErrorReported = True

											' set control
											Me.ErrorProvider1.SetError(Me.txtParentName, SYTAREL.oAgora.Translate("@MOVE_ADJTONON"))

											EnableAdjustmentGroup()
											Exit Sub

										End If

									End If

								End If

							End If

						End If

						' The parent passed, so the adjustment error is cleared and the checkbox
						' recomputed.
						_IsAdjustmentGroupErrorReported = False

						EnableAdjustmentGroup()

				End Select

			End If

		End If

		' Also runs for disabled and blank parents. It returns False on a blank parent, and the
		' mark is then cleared.
		If (ValidateParentDuplication()) Then
			Exit Sub
		End If

		Me.ErrorProvider1.SetError(Me.txtParentName, "")

	End Sub

	''' <summary>
	''' A dispatch path, when given, must be an existing directory at validation time.
	''' </summary>
	Private Sub ValidateDispatchFilePath()

		If txtDispatchFilePath.Enabled And (Not txtDispatchFilePath.Text = "") Then

			If (Not System.IO.Directory.Exists(txtDispatchFilePath.Text)) Then

				Me.ErrorProvider1.SetError(Me.txtDispatchFilePath, SYTAREL.oAgora.Translate("@INVALID_GEN", "@FILEPATH", txtDispatchFilePath.Text))
				Exit Sub

			End If

		End If

		Me.ErrorProvider1.SetError(Me.txtDispatchFilePath, "")

	End Sub

	Private Sub ValidateContact()

		If txtContact.Enabled And (Not txtContact.Text = "") Then

			If Connection.Database.TableHandlers.Contact.FindByName(txtContact.Text) Is Nothing Then

				Me.ErrorProvider1.SetError(Me.txtContact, SYTAREL.oAgora.Translate("@INVALID_GEN", "@VALUE", txtContact.Text))
				Exit Sub

			End If

		End If

		Me.ErrorProvider1.SetError(Me.txtContact, "")

	End Sub

	''' <summary>
	''' Closing is allowed only if the display can be refreshed; otherwise the form aborts. Close
	''' then runs Finish through the Closing handler.
	''' </summary>
	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click

		If _IsIgnoreEvents Then Exit Sub

		If (Not Connection.EnsureDisplayIsUpToDate) Then

			' If we can't set the display to be current then abort
			Abort()
			Exit Sub

		End If

		Activate()
		Me.Close()

	End Sub

	''' <summary>
	''' Aborting skips both the save check and saving the window layout. Otherwise the save check
	''' runs with a default event argument, so an edited record prompts, and a cancel keeps the form
	''' open.
	''' </summary>
	Private Function Finish() As Boolean

		If _IsAborting Then

			Return True

		End If

		SYTAREL.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

		Dim e As New Needle.RecordSelector.EventArgs
		Me.SaveCurrentRecord(e)
		Return (Not e.Cancel)

	End Function
	''' <summary>
	''' Combo index seen last, so selecting the same style again does not clear the parent.
	''' </summary>
	Private LastSelectedParentTypeIndex As Integer

	''' <summary>
	''' Builds the action menu from the selector's commands, then appends Help, a separator and
	''' Close. The Help image goes at the end of the menu's image list, so its index is the new
	''' count minus 1. Close shares cmdClose_Click.
	''' </summary>
	Private Sub InitialisePopupAction()

		rcsRecordIndex.GenerateContextMenuStrip(_ParentBarContextMenu, _ParentBarContextMenuImages)

		With BarItemHelp

			.Text = SYTAREL.oAgora.Translate("@HELP&")
			_ParentBarContextMenuImages.Images.Add(SYTAREL.oNeedle.SystemIcons.ImageList.Images(0))
			.ImageIndex = _ParentBarContextMenuImages.Images.Count - 1

		End With

		_ParentBarContextMenu.Items.Add(BarItemHelp)
		_ParentBarContextMenu.Items.Add(New ToolStripSeparator())

		With BarItemClose

			.Text = SYTAREL.oAgora.Translate("@CLOSE&")
			AddHandler .Click, AddressOf cmdClose_Click

		End With

		_ParentBarContextMenu.Items.Add(BarItemClose)

	End Sub

	''' <summary>
	''' Shows the menu near the button's right edge, just below the middle. A 100 by 23 button gives
	''' point (88, 15), since 23 \ 2 is 11.
	''' </summary>
	Private Sub cmdAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAction.Click

		If _IsIgnoreEvents Then Exit Sub

		If (Not Connection.EnsureDisplayIsUpToDate) Then

			' If we can't set the display to be current then abort
			Abort()
			Exit Sub

		End If

		Activate()
		_ParentBarContextMenu.Show(cmdAction, New System.Drawing.Point(cmdAction.Width - 12, (cmdAction.Height \ 2) + 4))

	End Sub

	Private Sub BarItemHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BarItemHelp.Click

		SYTAREL.oAgora.HelpDisplay("SYTAREL:BudgetGroupManager")

	End Sub

	''' <summary>
	''' The lookup returns a Guid, or an empty string when nothing was chosen.
	''' </summary>
	Private Sub cmdAssistProfile_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAssistProfile.Click

		Dim Result = Connection.Database.TableHandlers.Profile.Lookup(LastProfileGuid)

		If Result = "" Then

			Exit Sub

		End If

		txtProfile.Text = Connection.Database.TableHandlers.Profile.FindByGuid(Result).Name
		ProfileChange()

	End Sub

	''' <summary>
	''' Resolves typed profile text to a Guid and skips the work when the text matches the last
	''' resolved text. An unknown name leaves the Guid empty and the error mark untouched for
	''' ValidateProfile to report; a match clears the mark.
	''' </summary>
	Private Sub ProfileChange()

		If txtProfile.Text = LastProfileText Then

			Exit Sub

		End If

		LastProfileText = txtProfile.Text

		Dim ProfileItem As VbmProfileItem

		ProfileItem = Connection.Database.TableHandlers.Profile.FindByName(txtProfile.Text)
		If ProfileItem Is Nothing Then

			LastProfileGuid = ""
			Exit Sub

		End If

		LastProfileGuid = ProfileItem.Guid
		Me.ErrorProvider1.SetError(Me.txtProfile, "")

	End Sub

	Private Sub txtProfile_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProfile.LostFocus

		ProfileChange()

	End Sub

	''' <summary>
	''' Budgets are picked and then resolved by name. Groups are set as Text and then Tag, in that
	''' order because changing the text clears the Tag. They are validated before ParentChange so a
	''' rejected parent's defaults are not copied.
	''' </summary>
	Private Sub cmdAssistParentName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistParentName.Click

		' Pick a valid budget for the selected parent style

		Select Case CInt(CType(cboParentStyle.SelectedItem, Needle.ComboBoxItem).Tag)

			Case 0

				' budget

				Dim GuidOut = Connection.Database.TableHandlers.Budget.Lookup(LastParentGuid, True)

				If (GuidOut = "") Then

					Exit Sub

				End If

				txtParentName.Text = Connection.Database.TableHandlers.Budget.FindByGuid(GuidOut).Name
				ParentChange()

			Case 1

				' budget group

				Dim GuidOut = Connection.Database.TableHandlers.BudgetGroup.Lookup(LastParentGuid, True)

				If (GuidOut = "") Then

					Exit Sub

				End If

				txtParentName.Text = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(GuidOut).Name
				txtParentName.Tag = GuidOut
				ValidateParent()
				ParentChange()

		End Select

		EnableAdjustmentGroup()

	End Sub

	''' <summary>
	''' Acts when the parent name or style differs from the cache and no parent error is already
	''' set. A found parent updates the cache and lends its profile, dispatch path and contact to
	''' boxes that are empty or marked in error. It also lends its due date when the date is still
	''' the default or in error. An unknown parent resets the cache to an empty Budget parent. The
	''' name cache is updated in both cases.
	''' </summary>
	Private Sub ParentChange()

		Dim ParentType As VbmBudgetGroupParentType = CType(cboParentStyle.SelectedItem, Needle.ComboBoxItem).Tag

		If ((Not txtParentName.Text = LastParentNameText) Or (Not (ParentType = LastParentType))) And (_IsPermissionErrorAlreadyReported = False) Then

			' set data related to the parent name

			Dim ProfileGuid As String = ""
			Dim DispatchFilePath As String = ""
			Dim ContactDisplayName As String = ""

			LastParentNameText = txtParentName.Text

			Dim Exists As Boolean = False

			Select Case ParentType

				Case VbmBudgetGroupParentType.Budget

					Dim Item As VbmBudgetItem
					Item = Connection.Database.TableHandlers.Budget.FindByName(txtParentName.Text)

					If (Not Item Is Nothing) Then

						Exists = True
						LastParentGuid = Item.Guid
						LastParentType = VbmBudgetGroupParentType.Budget

						Try
							' Holds the profile's Name; a missing profile throws and leaves it
							' empty.
							ProfileGuid = Connection.Database.TableHandlers.Profile.FindByGuid(Item.ProfileGuid).Name
						Catch Ex As Exception
						End Try

						DispatchFilePath = Item.DispatchPath

						Try
							ContactDisplayName = Connection.Database.TableHandlers.Contact.FindByGuid(Item.ContactGuid).DisplayName
						Catch Ex As Exception
						End Try

						If (dtpDateDue.Value = SYTAREL.DateTimeDefault) Or (Not Me.ErrorProvider1.GetError(dtpDateDue) = "") Then

							' if no date due then set date due
							' or if an error exists in the date due then reset it

							Try

								dtpDateDue.Value = Item.DateDue

							Catch

							End Try

						End If

						EnableAdjustmentGroup()

					End If

				Case VbmBudgetGroupParentType.Group

					Dim Item As VbmBudgetGroupItem
					' A group parent is found through the Guid in the Tag, which is empty after
					' any typing until ValidateParent or the assist button fills it.
					Item = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(txtParentName.Tag)

					If (Not Item Is Nothing) Then

						Exists = True
						LastParentGuid = Item.Guid
						LastParentType = VbmBudgetGroupParentType.Group

						Try
							ProfileGuid = Connection.Database.TableHandlers.Profile.FindByGuid(Item.ProfileGuid).Name
						Catch Ex As Exception
						End Try

						DispatchFilePath = Item.DispatchPath

						Try
							ContactDisplayName = Connection.Database.TableHandlers.Contact.FindByGuid(Item.ContactGuid).DisplayName
						Catch Ex As Exception
						End Try

						If (dtpDateDue.Value = SYTAREL.DateTimeDefault) Or (Not Me.ErrorProvider1.GetError(dtpDateDue) = "") Then

							' if no date due then set date due
							' or if an error exists in the date due then reset it

							Try

								dtpDateDue.Value = Item.DateDue

							Catch

							End Try

						End If

					End If

			End Select

			If Exists Then

				If (txtProfile.Text = "") Or (Not Me.ErrorProvider1.GetError(txtProfile) = "") Then

					txtProfile.Text = ProfileGuid
					ProfileChange()

				End If

				If (txtDispatchFilePath.Text = "") Or (Not Me.ErrorProvider1.GetError(txtDispatchFilePath) = "") Then

					txtDispatchFilePath.Text = DispatchFilePath

				End If

				If (txtContact.Text = "") Or (Not Me.ErrorProvider1.GetError(txtContact) = "") Then

					Try

						txtContact.Text = ContactDisplayName
						ContactChange()

					Catch

					End Try

				End If

				Me.ErrorProvider1.SetError(Me.txtParentName, "")

			Else

				LastParentGuid = ""
				LastParentType = VbmBudgetGroupParentType.Budget

			End If

		End If

	End Sub

	Private Sub txtParentName_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtParentName.LostFocus

		ParentChange()

	End Sub

	''' <summary>
	''' The chosen folder is validated straight away; cancelling leaves the path as it was.
	''' </summary>
	Private Sub cmdAssistDispatchFilePath_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAssistDispatchFilePath.Click

		Dim Dialog As New System.Windows.Forms.FolderBrowserDialog()

		With Dialog

			.Description = SYTAREL.oAgora.Translate("@SELECT_PLS3%", "@DEF_FILE_PATH")
			.ShowNewFolderButton = True
			.SelectedPath = txtDispatchFilePath.Text

			If (.ShowDialog <> Windows.Forms.DialogResult.OK) Then

				Exit Sub

			End If

			txtDispatchFilePath.Text = .SelectedPath
			ValidateDispatchFilePath()

		End With

	End Sub

	Private Sub cmdAssistContact_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAssistContact.Click

		Dim Result = Connection.Database.TableHandlers.Contact.Lookup(LastContactGuid)

		If Result = "" Then

			Exit Sub

		End If

		txtContact.Text = Connection.Database.TableHandlers.Contact.FindByGuid(Result).DisplayName
		ContactChange()

	End Sub

	''' <summary>
	''' Works like ProfileChange for contacts: it matches by name and caches the Guid.
	''' </summary>
	Private Sub ContactChange()

		If txtContact.Text = LastContactText Then

			Exit Sub

		End If

		LastContactText = txtContact.Text

		Dim ContactItem As VbmContact

		ContactItem = Connection.Database.TableHandlers.Contact.FindByName(txtContact.Text)
		If ContactItem Is Nothing Then

			LastContactGuid = ""
			Exit Sub

		End If

		LastContactGuid = ContactItem.Guid
		Me.ErrorProvider1.SetError(Me.txtContact, "")

	End Sub

	Private Sub txtContact_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtContact.LostFocus

		ContactChange()

	End Sub

	''' <summary>
	''' Switching style clears the parent name, which also clears its Tag, and ParentChange then
	''' resets the cache. Selecting the same index again is ignored.
	''' </summary>
	Private Sub cboParentStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboParentStyle.SelectedIndexChanged

		If (IsIgnoreEvents = True) Then

			Exit Sub

		End If

		If Not (cboParentStyle.SelectedIndex = LastSelectedParentTypeIndex) Then

			LastSelectedParentTypeIndex = cboParentStyle.SelectedIndex
			txtParentName.Text = ""
			ParentChange()

		End If

	End Sub

	Public Sub HelpClick(sender As Object, e As EventArgs)

		SYTAREL.oAgora.HelpDisplay("SYTAREL:BudgetGroupManager")

	End Sub

#Region "Form Behaviour (control methods)"
	''' <summary>
	''' Called from outside to follow the console selection. Once the form is initialised the
	''' current record is saved first, and a cancel leaves the form where it was.
	''' </summary>
	Public Sub EditCurrent()

		' Ensure an item is locked in display mode if required
		' Ask the treenode what it is pointing at, get its guid
		' Position currentrecord to the right place

		If (_IsInitialised = True) Then

			Activate()

			Dim e As New Needle.RecordSelector.EventArgs
			SaveCurrentRecord(e)
			If e.Cancel Then Exit Sub

		End If

		Try

			Dim Node = SYTAREL.oConsole.GetSelectedNode.ConsoleTreeItemGet
			
			Dim RecordCurrent As Integer
			
			' A selected group maps to its record, so index 3 becomes record 4. A group not in the
			' list gives -1, which is turned into 0 and so shows record 1. Other nodes show record
			' 1. On an exception, an empty list opens a new record.
			If (TypeOf Node Is TreeItemGroup) Then
	
				RecordCurrent = Connection.Database.TableHandlers.BudgetGroup.FindIndexByGuid(_Item, CType(Node, TreeItemGroup).Guid)

				If (RecordCurrent = -1) Then RecordCurrent = 0

				RecordCurrent += 1

			Else

				' we don't pretend to understand what's selected in the console
				' default to something safe - the first record (often the only)
				RecordCurrent = 1

			End If

			RecordCurrentChange(RecordCurrent)

		Catch

			If _Item.Count = 0 Then

				RecordCurrentChange(0)

			Else

				RecordCurrentChange(1)

			End If

		End Try

		Synchronise()

	End Sub

	''' <summary>
	''' Reloads the list after outside changes while keeping unsaved edits on screen; new records
	''' are left alone. The edits are captured in a clone and the record is looked up again by Guid.
	''' If it is gone, the form switches to a blank new record; if its position changed, the form
	''' moves there. Synchronise then shows the stored data, so the captured clone is put back and
	''' redrawn.
	''' </summary>
	Public Sub RefreshData()

		If _IsIgnoreEvents Then Exit Sub
		SynchroniseItems()

		If rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsNew Then Exit Sub

		SynchroniseEditItemFromForm()
		Dim Record = CType(EditItem.Clone, VbmBudgetGroupItem)

		Dim Index = Connection.Database.TableHandlers.BudgetGroup.FindIndexByGuid(_Item, Record.Guid)
		If Index = -1 Then

			' can't find record - presumably deleted 

			Try

				_IsIgnoreEvents = True
				rcsRecordIndex.DoNewClick()

			Finally

				_IsIgnoreEvents = False

			End Try

		Else

			' Record exists

			If (Index + 1 = _RecordCurrent) Then

				' Not changed

			Else

				' Changed - go to new record

				RecordCurrentChange(Index + 1)

			End If

		End If

		Synchronise()

		' Reset item
		EditItem = Record
		SynchroniseFormFromEditItem(True)
		Me.Activate()
		
	End Sub

#End Region
#Region "Default Values"

	''' <summary>
	''' Any change to the text, typed or set in code, drops the group Guid, so code that sets both
	''' must set the Text first.
	''' </summary>
	Private Sub txtParentName_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtParentName.TextChanged

		txtParentName.Tag = ""

	End Sub

	''' <summary>
	''' Setting True after load switches to a new record at once; before load it takes effect in
	''' DefaultValueSet.
	''' </summary>
	Public Property IsNew As Boolean
		Get
			Return _DefaultIsNew
		End Get
		Set(Value As Boolean)
			_DefaultIsNew = Value
			If (EditItem IsNot Nothing) AndAlso (_DefaultIsNew = True) Then
				rcsRecordIndex.DoNewClick()
			End If
		End Set
	End Property
	Private _DefaultIsNew As Boolean

	''' <summary>
	''' Only stored here and read by DefaultValueSet, so it should be set before ObjectGuid.
	''' </summary>
	Public Property ObjectStyle As VbmBudgetObjectStyle
		Get
			Return _DefaultObjectStyle
		End Get
		Set(Value As VbmBudgetObjectStyle)
			_DefaultObjectStyle = Value
		End Set
	End Property
	Private _DefaultObjectStyle As VbmBudgetObjectStyle

	''' <summary>
	''' After load, setting this reapplies the defaults straight away.
	''' </summary>
	Public Property ObjectGuid As String
		Get
			Return _DefaultObjectGuid
		End Get
		Set(Value As String)
			_DefaultObjectGuid = Value
			If (EditItem IsNot Nothing) Then
				DefaultValueSet()
			End If
		End Set
	End Property
	Private _DefaultObjectGuid As String

	''' <summary>
	''' Applies presets. It optionally starts a new record. For a Budget or Group style, it selects
	''' the matching parent type, fills the parent's name and Guid, and copies a group parent's
	''' adjustment flag. Validation and ParentChange then pull in the parent's defaults, and a round
	''' trip through EditItem redraws under the usual permissions. The Invalid style leaves the
	''' fields alone.
	''' </summary>
	Private Sub DefaultValueSet()

		If _DefaultIsNew Then

			rcsRecordIndex.DoNewClick()
			rcsRecordIndex_NewClick()
		End If

		If _DefaultObjectStyle <> VbmBudgetObjectStyle.Invalid Then

			Dim Item As VbmBudgetGroupItem

			Select Case _DefaultObjectStyle

				Case VbmBudgetObjectStyle.Budget

					cboParentStyle.SelectedIndex = 0
					txtParentName.Text = Connection.Database.TableHandlers.Budget.FindByGuid(_DefaultObjectGuid).Name

				Case VbmBudgetObjectStyle.Group

					cboParentStyle.SelectedIndex = 1
					Item = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(_DefaultObjectGuid)
					txtParentName.Text = Item.Name
					chkAdjustmentGroup.Checked = Item.IsAdjustmentGroup

			End Select

			txtParentName.Tag = _DefaultObjectGuid
			ValidateParent()
			ParentChange()

			SynchroniseEditItemFromForm()
			SynchroniseFormFromEditItem(True)

		End If

		udfValues.Object = New SytarelBudgetObject(EditItem)

	End Sub

#End Region
#Region "Check"

	''' <summary>
	''' The checkbox is enabled only when the connection's current post-transfer method offers
	''' workbook options. It stays disabled under an adjustment-group parent, for a group that
	''' already has workbook files or child groups, and after a rejected adjustment move. The error
	''' flag is cleared only on the paths that run to the end.
	''' </summary>
	Private Sub EnableAdjustmentGroup()

		If (Connection.FentenoConfiguration.PostTransferMethods(Connection.FentenoConfiguration.PostTransferMethodCurrentIndex).IsWorkbookOptionsAvailable) Then

			' budget groups are adjust capable
			' enable/disable the adjust group checkbox

			If (LastParentType = VbmBudgetGroupParentType.Group) Then

				Dim BudgetGroupItem As VbmBudgetGroupItem
				BudgetGroupItem = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(LastParentGuid)
				If (BudgetGroupItem.IsAdjustmentGroup) Then

					Me.chkAdjustmentGroup.Enabled = False
					Exit Sub

				End If

			End If

			If (Not EditItem.ChildCountFile(Connection, VbmBudgetFileType.Workbook) = 0) Or (Not EditItem.ChildCountGroup(Connection) = 0) Then

				' has children
				' then it will remain as is
				' enable or disable the option accordingly

				Me.chkAdjustmentGroup.Enabled = False
				Exit Sub

			End If

			If (_IsAdjustmentGroupErrorReported = True) Then

				Me.chkAdjustmentGroup.Enabled = False
				Exit Sub

			End If

			' no children
			' enable control

			Me.chkAdjustmentGroup.Enabled = True

		Else

			' disable the control
			Me.chkAdjustmentGroup.Enabled = False

		End If

		_IsAdjustmentGroupErrorReported = False

	End Sub

	''' <summary>
	''' Reloads the managed list and keeps the selector's record count in step; record positions may
	''' shift as a result.
	''' </summary>
	Private Sub SynchroniseItems()

		_Item = Connection.Database.TableHandlers.BudgetGroup.FindListForManager()
		rcsRecordIndex.RecordCount = _Item.Count

	End Sub

#End Region

End Class
