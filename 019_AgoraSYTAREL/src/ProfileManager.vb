' Manages the profile records of one connection in a single dialog. A record selector walks the
' list that SynchroniseItems loads. RecordCurrentChange loads a working copy of the chosen profile
' and its extension detail, and the Synchronise methods copy values between those objects and the
' controls. Position 0 means a new, unsaved profile; positions 1 to Count map to _Item at position
' minus one. Leaving a record, saving, closing and deleting all pass through SaveCurrentRecord or
' DeleteHelper, which validate and write inside a connection transaction. While that work runs,
' _IsIgnoreEvents suppresses re-entrant selector and button events.
#Region "Imports"

Imports Agora.Needle
Imports Agora.Console.Library
Imports Agora.Common.Library
Imports Agora.Engine

#End Region

''' <summary>
''' Each instance is bound to one connection index. GetForm replaces the shared instance, and
''' Form_Closed clears it again.
''' </summary>
Public Class ProfileManager

#Region "Class Variables"

	''' <summary>
	''' The dialog for one product connection of the tree.
	''' </summary>
	Public Sub New(ByVal ConnectionIndex As Integer)
	    InitializeComponent()
	    _ConnectionIndex = ConnectionIndex
	End Sub

	''' <summary>
	''' Index into SytarelMain.ConnectionData, read by the Connection property.
	''' </summary>
	Private _ConnectionIndex As Integer
	''' <summary>
	''' 0 means a new record; otherwise a 1-based position, so the profile shown is
	''' _Item(_RecordCurrent - 1).
	''' </summary>
	Private _RecordCurrent As Integer
	''' <summary>
	''' Selects which superfield slot of EditItem txtSuperfield shows and edits.
	''' </summary>
	Private _SuperFieldIndex As Integer ' Assume only 1 superfield
	''' <summary>
	''' Working copy of the shown profile. For stored records it is a clone, so _Item is not changed
	''' until a save reloads the list.
	''' </summary>
	Private EditItem As VbmProfileItem
	Private _TemplateItem As VbmWorkbookTemplateItem
	''' <summary>
	''' GUID of the template named in txtTemplate. It is written into EditItem.TemplateGuid on every
	''' sync, and it is empty when the text is empty or names no template.
	''' </summary>
	Private LastTemplateGuid As String
	''' <summary>
	''' Guards only cboSuperField_SelectedIndexChanged while SynchroniseFormFromEditItem sets the
	''' combo. It is separate from _IsIgnoreEvents.
	''' </summary>
	Private IsIgnoreEvents As Boolean
	Private _WindowMetrics As WindowMetricDetail
	Private _ParentBarContextMenu As System.Windows.Forms.ContextMenuStrip
	Private _ParentBarContextMenuImages As System.Windows.Forms.ImageList
	Private BarItemClose As System.Windows.Forms.ToolStripMenuItem
	Private WithEvents BarItemHelp As System.Windows.Forms.ToolStripMenuItem
	Private Shared _Instance As ProfileManager
	''' <summary>
	''' Set by Abort so that Finish skips saving and BeforeCurrentRecordChange cancels navigation.
	''' </summary>
	Private _IsAborting As Boolean
	''' <summary>
	''' Snapshot of the extension detail as loaded or last saved. IsEdited compares against it, and
	''' ledger checks and ledger deletion use it as the previous state.
	''' </summary>
	Private FentenoProfileDetailOriginal As SytarelExtensionModuleProfileDetail
	Private FentenoProfileDetailEditItem As SytarelExtensionModuleProfileDetail
	''' <summary>
	''' Panel1 holds a header label and then one label per item. Panel2 holds a header label and
	''' then a text box and a button per item, so item i's text box is Panel2 control (i * 2) + 1.
	''' </summary>
	Private FentenoItemPanel As ucPanelRepeaterTwoColumn
	''' <summary>
	''' GEM commands added to the context menu. A non-Nothing value tells Finish to clear the menu
	''' item Tags.
	''' </summary>
	Private _GEMCommands As List(Of Agora.Console.Command)
	''' <summary>
	''' Set while a save, delete or refresh is running, so that record selector events and button
	''' clicks raised meanwhile are ignored.
	''' </summary>
	Private _IsIgnoreEvents As Boolean
	''' <summary>
	''' Set by IsEdited to the stored profile, or to a blank one in new mode, before form values are
	''' copied. IsLedgerChanged and the save Cancel path read it.
	''' </summary>
	Private CheckItemBeforeSave As VbmProfileItem
	''' <summary>
	''' Profiles listed by FindListForManager; its count is the record selector's RecordCount.
	''' </summary>
	Private _Item As List(Of VbmProfileItem)

#End Region

#Region "Public Methods"

	''' <summary>
	''' Always builds a new form and replaces the shared reference; it does not return an existing
	''' instance.
	''' </summary>
	Public Shared Function GetForm(ConnectionIndex As Integer) As ProfileManager
		_Instance = New ProfileManager(ConnectionIndex) : Return _Instance
	End Function

	''' <summary>
	''' The flag is set before Close so that Finish returns True at once, closing without a save
	''' prompt.
	''' </summary>
	Public Sub Abort()
		_IsAborting = True
		Me.Close()
	End Sub

	''' <summary>
	''' Closing is cancelled when Finish reports that SaveCurrentRecord set Cancel.
	''' </summary>
	Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
		e.Cancel = Not Finish()
	End Sub

	''' <summary>
	''' Tells the connection's controller the dialog is gone, then drops the shared reference and
	''' disposes the form.
	''' </summary>
	Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
		Connection.FormControllers.ProfileManager.FormClosed()
		_Instance = Nothing
		Dispose()
	End Sub

	''' <summary>
	''' Looked up on each access, so it follows whatever entry ConnectionData holds for the index.
	''' </summary>
	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

#End Region

#Region " Private Methods "

	''' <summary>
	''' InitialiseForm must run first: it loads _Item and chooses the record that Synchronise then
	''' pushes into the controls.
	''' </summary>
	Private Sub Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
		InitialiseForm()
		Synchronise()
	End Sub

	''' <summary>
	''' Height is pinned to the minimum height, so the user can only change the width. A minimized
	''' window is left alone.
	''' </summary>
	Private Sub Form_Resize(sender As Object, e As EventArgs)
		If WindowState = FormWindowState.Minimized Then Exit Sub
		If Me.Height <> Me.MinimumSize.Height Then
			Me.Height = Me.MinimumSize.Height
		End If
	End Sub

	''' <summary>
	''' Translates the form, picks the starting record, fills the superfield combo, restores window
	''' metrics, builds the action menu and builds the extension item rows.
	''' </summary>
	Private Sub InitialiseForm()
		SytarelMain.oAgora.FormTranslate(Me)
		Me.cmdAction.Text = SytarelMain.oAgora.Translate("@ACTION_APPLY &A")

		' Superfield / record index combo box
		SynchroniseItems()
		' With no profiles the dialog starts in new mode at position 0.
		If _Item.Count = 0 Then
			RecordCurrentChange(0)
		Else
			Try
				' When the selected console node is a workbook, group or budget, the dialog starts
				' on that node's profile. Any exception here falls back to the first profile.
				Dim Budget As New SytarelBudgetObject(SytarelMain.oConsole.GetSelectedNode.ConsoleTreeItemGet)
				Dim ItemIndex As Integer
				Select Case Budget.Style
					Case VbmBudgetObjectStyle.Workbook, VbmBudgetObjectStyle.Group, VbmBudgetObjectStyle.Budget
						' For example, FindIndexByGuid returning 2 selects position 3, while -1
						' becomes 0 and selects position 1.
						ItemIndex = Connection.Database.TableHandlers.Profile.FindIndexByGuid(_Item, Budget.ProfileGuid(Connection))
						If ItemIndex = -1 Then ItemIndex = 0
					Case Else
						ItemIndex = 0
				End Select
				RecordCurrentChange(ItemIndex + 1)
			Catch
				RecordCurrentChange(1)
			End Try
		End If
		' Fills the combo after the record is chosen; Synchronise later sets its SelectedIndex
		' from _SuperFieldIndex.
		InitialiseSuperField()
		SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
		InitialisePopupAction()
		' Item rows are built only for an initialised detail. The Additional Items tab is removed
		' when the detail has no items.
		If FentenoProfileDetailEditItem.IsInitialised Then
			InitialiseFentenoProfileItem()
		End If
		If FentenoProfileDetailEditItem.Item.Count = 0 Then tbcMain.TabPages.Remove(Me.tbpAdditionalItems)
	End Sub

	''' <summary>
	''' Builds the grid of extension items. Adding the header first and then the label, text box and
	''' button per item fixes the control positions that the sync and validation methods index by.
	''' </summary>
	Private Sub InitialiseFentenoProfileItem()
		With FentenoItemPanel
			.Location = New Point(0, 0)
			.Size = pnlFentenoItems.Size
			.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right
			' Fixed width of the item-name column; AddHeader and AddColumn1 size their labels from
			' it.
			.Panel1.Width = 209
			.BackColor = System.Drawing.SystemColors.Window
			.Panel1.BackColor = System.Drawing.SystemColors.Control
			.Panel2.BackColor = System.Drawing.SystemColors.Control
			.Splitter1.BackColor = System.Drawing.SystemColors.Control

			pnlFentenoItems.Controls.Add(FentenoItemPanel)
			AddHeader()
			Dim i As Integer
			For i = 0 To FentenoProfileDetailEditItem.Item.Count - 1
				AddColumn1(i)
				AddColumn2(i)
			Next i
		End With

		' Runs after the rows exist, because it looks the text boxes up by position.
		InitialiseErrorProviderForFentenoProfileItems()
	End Sub

	''' <summary>
	''' The header labels take position 0 in each panel's control collection, which is why item text
	''' boxes start at Panel2 position 1. Rows start at top 24, below these 17-pixel labels.
	''' </summary>
	Private Sub AddHeader()
		Dim lblItem As New System.Windows.Forms.Label
		Dim lblValue As New System.Windows.Forms.Label
		Dim font As New Font(lblItem.Font, FontStyle.Bold)

		' Column1
		lblItem.Top = 3
		lblItem.Left = 2
		lblItem.Width = FentenoItemPanel.Panel1.Width
		lblItem.Height = 17
		lblItem.Text = SytarelMain.oAgora.Translate("@ITEM")
		lblItem.Font = font
		lblItem.Anchor = AnchorStyles.Left Or AnchorStyles.Right
		FentenoItemPanel.Panel1.Controls.Add(lblItem)

		' Column2
		lblValue.Top = 3
		lblValue.Left = 0
		lblValue.Width = FentenoItemPanel.Panel2.Width
		lblValue.Height = 17
		lblValue.Text = SytarelMain.oAgora.Translate("@VALUE")
		lblValue.Font = font
		lblValue.Anchor = AnchorStyles.Left Or AnchorStyles.Right
		FentenoItemPanel.Panel2.Controls.Add(lblValue)
	End Sub

	''' <summary>
	''' A fresh TextBox supplies the row height so that labels line up with AddColumn2's text boxes.
	''' The row top is Index * (height + 1) + 24; with a height of 20, item 2 sits at 40 + 2 + 24 =
	''' 66. Mandatory items get a bold label.
	''' </summary>
	Private Sub AddColumn1(Index As Integer)
		Dim label As New System.Windows.Forms.Label
		Dim textBox As New System.Windows.Forms.TextBox
		Dim font As New Font(label.Font, FontStyle.Bold)
		Dim item As SytarelExtensionModuleProfileItem = FentenoProfileDetailEditItem.Item(Index)

		label.Top = (textBox.Height * Index) + Index + 24
		label.Left = 2
		label.Width = FentenoItemPanel.Panel1.Width - 20
		label.Height = textBox.Height
		label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		label.Anchor = AnchorStyles.Left Or AnchorStyles.Right
		label.Text = item.Name
		label.Tag = Index
		label.BackColor = System.Drawing.SystemColors.Control
		If item.IsMandatory Then label.Font = font

		FentenoItemPanel.Panel1.Controls.Add(label)
	End Sub

	''' <summary>
	''' Adds one read-only value box and its lookup button per item. Values change only through the
	''' button's GEM lookup or the superfield refresh. The text box must be added before the button
	''' to keep the (i * 2) + 1 position.
	''' </summary>
	Private Sub AddColumn2(Index As Integer)
		Dim textBox As New System.Windows.Forms.TextBox
		Dim button As New System.Windows.Forms.Button
		Dim item As SytarelExtensionModuleProfileItem = FentenoProfileDetailEditItem.Item(Index)

		textBox.Top = (textBox.Height * Index) + Index + 24
		textBox.Left = 2
		textBox.Width = FentenoItemPanel.Panel2.Width - 43
		textBox.Height = 23
		textBox.Anchor = AnchorStyles.Left Or AnchorStyles.Right
		textBox.Text = item.Value
		textBox.ReadOnly = True
		textBox.BackColor = System.Drawing.SystemColors.Window
		textBox.ForeColor = System.Drawing.SystemColors.ControlText
		textBox.MaxLength = 40
		FentenoItemPanel.Panel2.Controls.Add(textBox)
		AddHandler textBox.Validating, New System.ComponentModel.CancelEventHandler(AddressOf txtFentenoItemValidating)

		' Command Button
		button.Top = (textBox.Height * Index) + Index + 24
		button.Text = "..."
		button.Size = New System.Drawing.Size(23, 23)
		button.Left = FentenoItemPanel.Panel2.Width - button.Width - 10
		button.Anchor = AnchorStyles.Right
		' The button's Tag carries the item index for cmdAssistFentenoItemClick.
		button.Tag = Index
		button.BackColor = System.Drawing.SystemColors.Control
		FentenoItemPanel.Panel2.Controls.Add(button)
		AddHandler button.Click, New System.EventHandler(AddressOf cmdAssistFentenoItemClick)
		AddHandler button.Validating, New System.ComponentModel.CancelEventHandler(AddressOf cmdAssistFentenoItemValidating)
	End Sub

	''' <summary>
	''' The lookup needs a valid superfield, so a superfield error is shown and stops the click.
	''' Otherwise the form is copied into EditItem and a detail clone, GEM looks up item ItemIndex,
	''' and a found value is written back to the boxes and revalidated.
	''' </summary>
	Private Sub cmdAssistFentenoItemClick(sender As Object, e As EventArgs)
		Dim button As System.Windows.Forms.Button = CType(sender, System.Windows.Forms.Button)
		Dim ItemIndex As Integer = CInt(button.Tag)
		ValidateSuperField()
		If Me.ErrorProvider1.GetError(Me.txtSuperfield) <> "" Then
			SytarelMain.SafeMessage(Me.ErrorProvider1.GetError(Me.txtSuperfield), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
			Exit Sub
		End If

		Dim Detail As SytarelExtensionModuleProfileDetail
		SynchroniseEditItemFromForm()
		Detail = SynchroniseFentenoProfileDetailFromForm()
		Dim IsFound As Boolean = Connection.GEM.Active.LookupProfileItem(EditItem, Detail, ItemIndex)
		' Called after the GEM lookup even when nothing is found.
		SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
		If Not IsFound Then Exit Sub
		SynchroniseFormFromFentenoProfileDetail(Detail)
		ValidateFentenoProfileItems()
	End Sub

	Private Sub txtFentenoItemValidating(sender As Object, e As System.ComponentModel.CancelEventArgs)
		ValidateFentenoProfileItems()
	End Sub

	Private Sub cmdAssistFentenoItemValidating(sender As Object, e As System.ComponentModel.CancelEventArgs)
	End Sub

	''' <summary>
	''' The returned detail is a clone. The item objects in FentenoProfileDetailEditItem are
	''' updated from the text boxes as well.
	''' </summary>
	Private Function SynchroniseFentenoProfileDetailFromForm() As SytarelExtensionModuleProfileDetail
		Dim item As SytarelExtensionModuleProfileItem
		Dim textBox As System.Windows.Forms.TextBox
		Dim Detail As SytarelExtensionModuleProfileDetail

		Detail = CType(FentenoProfileDetailEditItem.Clone, SytarelExtensionModuleProfileDetail)
		For i As Integer = 0 To FentenoProfileDetailEditItem.Item.Count - 1
			item = FentenoProfileDetailEditItem.Item(i)
			' Text box for item i, skipping the header at position 0 and the buttons at even
			' positions.
			textBox = CType(FentenoItemPanel.Panel2.Controls.Item((i * 2) + 1), System.Windows.Forms.TextBox)
			item.Value = textBox.Text
			' The text box Tag holds the item key written by
			' SynchroniseFormFromFentenoProfileDetail.
			item.Key = CStr(textBox.Tag)
			Detail.Item(i) = item
		Next i

		Return Detail
	End Function

	''' <summary>
	''' Writes each item's Value to its box and keeps its Key in the box Tag, where
	''' SynchroniseFentenoProfileDetailFromForm reads it back. Detail must not hold more items than
	''' there are rows.
	''' </summary>
	Private Sub SynchroniseFormFromFentenoProfileDetail(Detail As SytarelExtensionModuleProfileDetail)
		Dim item As SytarelExtensionModuleProfileItem
		Dim textBox As System.Windows.Forms.TextBox

		For i As Integer = 0 To Detail.Item.Count - 1
			textBox = CType(FentenoItemPanel.Panel2.Controls.Item((i * 2) + 1), System.Windows.Forms.TextBox)
			item = Detail.Item(i)
			textBox.Text = item.Value
			textBox.Tag = item.Key
		Next i
	End Sub

	''' <summary>
	''' Used after the superfield changes: current form values are sent to GEM so that it can
	''' recompute the item values, and the boxes are then refilled from the refreshed edit detail.
	''' </summary>
	Private Sub FormFentenoProfileItemRefresh()
		SynchroniseEditItemFromForm()
		SynchroniseFentenoProfileDetailFromForm()
		' The refreshed values are read back from FentenoProfileDetailEditItem.
		Connection.GEM.Active.ProfileDetailItemRefresh(EditItem, FentenoProfileDetailEditItem)
		SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
		SynchroniseFormFromFentenoProfileDetail(FentenoProfileDetailEditItem)
	End Sub

	''' <summary>
	''' Pushes the current record into the controls and the title. Position 0 also switches the
	''' record selector into new mode.
	''' </summary>
	Private Sub Synchronise()
		Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage Profiles", IconManager.IconStyle.Form)
		Me.Text = SytarelMain.oAgora.Translate("@PROFILE_MANAGE") & " [" & Connection.Text & "]"
		Me.rcsRecordIndex.RecordCurrent = _RecordCurrent
		If _RecordCurrent = 0 Then
			rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew
		End If
		SynchroniseFormFromEditItem(True)
		SynchroniseFormFromFentenoProfileDetail(FentenoProfileDetailEditItem)
	End Sub

	''' <summary>
	''' Delete is offered only when at least one profile exists. The template is resolved by GUID,
	''' so a missing template shows empty text and clears LastTemplateGuid.
	''' </summary>
	Private Sub SynchroniseFormFromEditItem(ByVal Enabled As Boolean)
		' Stops cboSuperField_SelectedIndexChanged from writing the old text box value into
		' EditItem while SelectedIndex is set below.
		IsIgnoreEvents = True
		With Me.rcsRecordIndex
			.IsAllowCommandDelete = _Item.Count <> 0
		End With

		Me.txtName.Enabled = Enabled
		Me.txtName.Text = EditItem.Name

		Me.txtTemplate.Enabled = Enabled
		_TemplateItem = Connection.Database.TableHandlers.Templates.FindByGuid(EditItem.TemplateGuid)
		If Me._TemplateItem IsNot Nothing Then
			Me.txtTemplate.Text = _TemplateItem.TemplateName
			LastTemplateGuid = _TemplateItem.Guid
		Else
			Me.txtTemplate.Text = ""
			LastTemplateGuid = ""
		End If

		' With no superfields the combo is cleared and disabled. With one it is selected but
		' disabled. With more it follows the Enabled argument.
		Select Case cboSuperField.Items.Count
			Case 0
				Me.cboSuperField.Enabled = False
				Me.cboSuperField.Text = ""
			Case 1
				Me.cboSuperField.Enabled = False
				Me.cboSuperField.SelectedIndex = _SuperFieldIndex
			Case Else
				Me.cboSuperField.Enabled = Enabled
				Me.cboSuperField.SelectedIndex = _SuperFieldIndex
		End Select
		If Me.cboSuperField.Items.Count < 1 Then
			Me.txtSuperfield.Enabled = False
			Me.txtSuperfield.Text = ""
		Else
			Me.txtSuperfield.Enabled = Enabled
			Me.txtSuperfield.Text = EditItem.SuperFieldValue(_SuperFieldIndex)
		End If
		If cboSuperField.Items.Count < 1 Then Me.txtSuperfield.Enabled = False

		Me.txtTransferName.Text = EditItem.TransferName

		IsIgnoreEvents = False
	End Sub

	''' <summary>
	''' Also replaces FentenoProfileDetailEditItem with a clone built from the item text boxes, so
	''' both working objects reflect the form.
	''' </summary>
	Private Sub SynchroniseEditItemFromForm()
		EditItem.Name = Me.txtName.Text
		EditItem.SuperFieldValue(_SuperFieldIndex) = Me.txtSuperfield.Text
		FentenoProfileDetailEditItem = SynchroniseFentenoProfileDetailFromForm()
		EditItem.TemplateGuid = LastTemplateGuid
		EditItem.TransferName = Me.txtTransferName.Text
	End Sub

	''' <summary>
	''' Loads working copies for a position but does not touch the controls; Synchronise must
	''' follow. Position 0 builds a blank profile with one slot per model superfield and a fresh
	''' detail from GEM.
	''' </summary>
	Private Sub RecordCurrentChange(ByVal Value As Integer)
		_RecordCurrent = Value
		If Value = 0 Then
			EditItem = New VbmProfileItem(Connection.Database.DatabaseModelSuperFieldCount)
			FentenoProfileDetailEditItem = Connection.GEM.Active.ProfileDetailGet()
			SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
		Else
			' Stored records load their saved extension detail. Item names are then taken from
			' GEM's current detail by position, so the saved detail needs at least as many items
			' as GEM returns.
			EditItem = _Item.Item(_RecordCurrent - 1).Clone
			FentenoProfileDetailEditItem = Connection.Database.TableHandlers.ProfileExtend.GetDetail(EditItem.Guid, Connection.FentenoProductCode)
			Dim NewDetail As SytarelExtensionModuleProfileDetail = Connection.GEM.Active.ProfileDetailGet()
			SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
			For i As Integer = 0 To NewDetail.Item.Count - 1
				FentenoProfileDetailEditItem.Item(i).Name = NewDetail.Item(i).Name
			Next i
		End If
		' The snapshot is taken after loading, so IsEdited treats the freshly loaded values as
		' unchanged.
		FentenoProfileDetailOriginal = CType(FentenoProfileDetailEditItem.Clone, SytarelExtensionModuleProfileDetail)
		SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, Me.ErrorProvider1)
	End Sub

	''' <summary>
	''' The combo is a drop-down list, so only listed superfields can be chosen. Each entry's Key
	''' holds the code path that validation and lookup pass on. A Nothing list leaves the combo
	''' unfilled.
	''' </summary>
	Private Sub InitialiseSuperField()
		Dim SuperField As csDtoFieldList
		Dim item As ComboBoxItem
		Dim i As Integer

		SuperField = Connection.DtoSuperField
		If SuperField.Item Is Nothing Then Exit Sub
		With cboSuperField
			.DropDownStyle = ComboBoxStyle.DropDownList
			.Items.Clear()
			.DisplayMember = "Text"
			For i = 0 To SuperField.Item.Length - 1
				item = New ComboBoxItem(SuperField.Item(i).Description)
				item.Key = SuperField.Item(i).CodePath
				.Items.Add(item)
			Next
		End With
	End Sub

	''' <summary>
	''' Before any selector action the connection display must be current; otherwise the action is
	''' cancelled and the dialog aborts without saving.
	''' </summary>
	Private Sub rcsRecordIndex_BeforeAnything(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeAnything
		If _IsIgnoreEvents = True Then Exit Sub

		' Make sure everything is up to date before proceeding
		If Not Connection.EnsureDisplayIsUpToDate Then
			e.Cancel = True : Me.Abort() : Exit Sub
		Else
			Me.Activate()
		End If
	End Sub

	Private Sub rcsRecordIndex_BeforeCurrentRecordChange(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.BeforeCurrentRecordChange
		' While aborting, navigation is cancelled. While events are ignored it proceeds unsaved,
		' because e.Cancel receives _IsAborting, which is False.
		If Me._IsIgnoreEvents = True Or Me._IsAborting = True Then e.Cancel = Me._IsAborting : Exit Sub

		SaveCurrentRecord(e)
	End Sub


	''' <summary>
	''' Loads the record the selector moved to, refreshes the controls and shows its validation
	''' errors at once.
	''' </summary>
	Private Sub rcsRecordIndex_CurrentRecordChange() Handles rcsRecordIndex.CurrentRecordChange
		If Me._IsIgnoreEvents = True Then Exit Sub

		RecordCurrentChange(Me.rcsRecordIndex.RecordCurrent)
		Synchronise()
		ValidateForm()
	End Sub

	''' <summary>
	''' Starts a blank profile and a fresh GEM detail with a new snapshot. _RecordCurrent is not
	''' changed here; save and IsEdited detect a new record from the selector's IsNew mode.
	''' </summary>
	Private Sub rcsRecordIndex_NewClick() Handles rcsRecordIndex.NewClick
		If Me._IsIgnoreEvents = True Then Exit Sub

		txtName.Focus()
		EditItem = New VbmProfileItem(Connection.Database.DatabaseModelSuperFieldCount)
		SynchroniseFormFromEditItem(True)
		FentenoProfileDetailEditItem = Connection.GEM.Active.ProfileDetailGet()
		SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
		FentenoProfileDetailOriginal = CType(FentenoProfileDetailEditItem.Clone, SytarelExtensionModuleProfileDetail)
		SynchroniseFormFromFentenoProfileDetail(FentenoProfileDetailEditItem)
		SytarelMain.oNeedle.FormValidation.ClearErrors(Me.Controls, Me.ErrorProvider1)
	End Sub

	''' <summary>
	''' Deletes the current profile and its dependents. A system message is added for the whole
	''' operation and removed in Finally. The user sees a report of affected workbooks and must
	''' confirm, then workbook files, profile, extension, budgets and groups are deleted in one
	''' transaction.
	''' </summary>
	Private Function DeleteHelper() As Boolean
		Try
			Dim SystemMessageItem As New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
			Connection.Database.TableHandlers.SystemMessage.Add(SystemMessageItem)

			Dim FileList As List(Of VbmBudgetFileItemHelperWorkbook) = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindArrayWorkbookFileByProfileGuid(EditItem.Guid)
			' The report is shown whenever a list comes back, even an empty one, before the
			' confirmation.
			If FileList IsNot Nothing Then
				Dim sb As New System.Text.StringBuilder
				sb.Append(SytarelMain.oAgora.Translate("@DELETED_ALSO") & vbCrLf)
				If FileList IsNot Nothing AndAlso FileList.Count <> 0 Then
					sb.Append(vbCrLf)
					sb.Append(SytarelMain.oAgora.Translate("@WORKBOOKS") & " :" & vbCrLf)
					For row As Integer = 0 To FileList.Count - 1
						sb.Append(FileList(row).File.Name & vbCrLf)
					Next
				End If
				' The report window's metrics are kept per connection index.
				Dim WindowMetric As New WindowMetricDetail("SYTAREL", "wmProfileDeleteReport" & Connection.AlchemyConnectionIndex.ToString)
				SytarelMain.oNeedle.Report(SytarelMain.oAgora.Translate("@DEL_REPORT"), WindowMetric, sb.ToString, New System.EventHandler(AddressOf HelpClick))
			End If

			' Ask the user if they are sure
			If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@RECORD_DELCUR?"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) <> System.Windows.Forms.DialogResult.Yes Then Return False

			Try
				SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

				If FileList IsNot Nothing Then
					For row As Integer = 0 To FileList.Count - 1
						' Any handler returning False jumps out of the inner Try to the rollback
						' below.
						If Not Connection.Database.TableHandlers.BudgetFileWorkbookFile.Delete(FileList(row), True, False) Then GoTo ReturnFalse
					Next
				End If

				If Not Connection.Database.TableHandlers.Profile.Delete(EditItem) Then GoTo ReturnFalse
				If Not Connection.Database.TableHandlers.ProfileExtend.Delete(EditItem.Guid) Then GoTo ReturnFalse
				If Not Connection.Database.TableHandlers.Budget.DeleteProfileGuid(EditItem.Guid) Then GoTo ReturnFalse
				If Not Connection.Database.TableHandlers.BudgetGroup.DeleteProfileGuid(EditItem.Guid) Then GoTo ReturnFalse

				SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

				' Reclaim space after pack
				Agora.SYTAREL.FoxProException.PackAfterProfileDelete(Connection)
				' Runs only after a successful commit and pack, so the connection reloads without
				' the deleted records.
				Connection.Reset(False)
				Return True

			Catch exep As Exception
				SytarelMain.oAgora.Debug.Warning(exep.Message)
				' Fall through to rollback
			End Try

' Reached from any failed delete step or after a caught exception. The transaction is rolled back
' and False returned.
ReturnFalse:
			SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
			Return False

		Finally
			Connection.Database.TableHandlers.SystemMessage.DeleteAll()
		End Try
	End Function

	''' <summary>
	''' Form values are captured into clones first. The stored record is then reloaded into the
	''' controls, so the confirmation shows saved data. On success the list is reloaded and the
	''' selector's position is used; on failure the captured edits are restored.
	''' </summary>
	Private Sub rcsRecordIndex_DeleteClick() Handles rcsRecordIndex.DeleteClick
		SynchroniseEditItemFromForm()
		SynchroniseFentenoProfileDetailFromForm()

		Dim CurrentItem As VbmProfileItem = EditItem.Clone
		Dim CurrentDetail As SytarelExtensionModuleProfileDetail = FentenoProfileDetailEditItem.Clone()
		RecordCurrentChange(_RecordCurrent)
		Synchronise()

		Try
			' Keeps record selector events raised by the list reload from running
			' SaveCurrentRecord.
			_IsIgnoreEvents = True
			If DeleteHelper() Then
				SynchroniseItems()
				_RecordCurrent = rcsRecordIndex.RecordCurrent
				RecordCurrentChange(_RecordCurrent)
				Synchronise()
			Else
				EditItem = CurrentItem
				FentenoProfileDetailEditItem = CurrentDetail
				Synchronise()
			End If
		Finally
			_IsIgnoreEvents = False
		End Try
		Activate()
	End Sub

	''' <summary>
	''' A save that leaves the selector in new mode moves to position _Item.Count; with 4 profiles
	''' before the add, that is position 5.
	''' </summary>
	Private Sub rcsRecordIndex_SaveClick(ByRef e As Needle.RecordSelector.EventArgs) Handles rcsRecordIndex.SaveClick
		SaveCurrentRecord(e)
		If e.Cancel = True Then Exit Sub

		' If still in Add mode then goto the newly added record
		If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
			RecordCurrentChange(_Item.Count)
			Synchronise()
		End If
	End Sub

	''' <summary>
	''' Saves or validates first, then opens a lookup with the current profile preselected. The
	''' chosen row's Tag is a zero-based index, so +1 gives the position, and the selector returns
	''' to browse mode.
	''' </summary>
	Private Sub rcsRecordIndex_GotoClick(ByVal LookupData As Needle.Lookup.DetailBasic) Handles rcsRecordIndex.GotoClick
		Dim enp As RecordSelector.EventArgs
		SaveCurrentRecord(enp)
		If enp.Cancel = True Then Exit Sub

		' Populate code path data for the form
		Me.Connection.Database.TableHandlers.Profile.GetLookupData(LookupData, "")

		If _RecordCurrent <> 0 Then
			LookupData.Item(_RecordCurrent - 1).IsSelected = True
		End If
		Using LookupForm As New LookupBasic(LookupData)
			LookupForm.ShowDialog()

			If LookupForm.IsResultValid = False Then Exit Sub

			RecordCurrentChange(CType(LookupForm.lvItem.SelectedItems.Item(0).Tag, Integer) + 1)
		End Using
		Synchronise()
		rcsRecordIndex.DisplayMode = Needle.RecordSelector.DisplayModes.IsBrowse
	End Sub

	''' <summary>
	''' True when the form, once copied into EditItem, equals a blank profile. This call also
	''' updates EditItem.
	''' </summary>
	Private Function IsEmpty() As Boolean
		Dim item As New VbmProfileItem(Connection.Database.DatabaseModelSuperFieldCount)

		SynchroniseEditItemFromForm()
		Return (item.Equals(EditItem))
	End Function

	''' <summary>
	''' Compares the form against the stored profile, or a blank one in new mode, then compares the
	''' extension detail against its snapshot. Copying the form into EditItem and setting
	''' CheckItemBeforeSave are side effects that the save path relies on.
	''' </summary>
	Private Function IsEdited() As Boolean

		Dim itemBefore As VbmProfileItem
		If Me.rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
			itemBefore = New VbmProfileItem(Connection.Database.DatabaseModelSuperFieldCount)
		Else
			itemBefore = _Item.Item(_RecordCurrent - 1)
			If itemBefore Is Nothing Then Return False
		End If

		'Store current RecordItem before Synchrone EditItem, so we can check if superfield is changed later
		CheckItemBeforeSave = itemBefore

		SynchroniseEditItemFromForm()
		Dim EditChanged = Not itemBefore.Equals(EditItem)
		If EditChanged Then Return True

		SynchroniseFentenoProfileDetailFromForm()
		If Not FentenoProfileDetailEditItem.Equals(FentenoProfileDetailOriginal) Then Return True

		Return False
	End Function

	''' <summary>
	''' Decides whether leaving or saving may go ahead. Edited records are saved on Save, dropped on
	''' Discard, and otherwise the user is asked Yes, No or Cancel. Unedited records are still saved
	''' on Save. Anything else is only validated, and a failure sets e.Cancel.
	''' </summary>
	Private Sub SaveCurrentRecord(ByRef e As RecordSelector.EventArgs)

		If _IsIgnoreEvents = True Then Exit Sub

		Try
			' Held for the whole decision so that selector events raised by prompts or saves do
			' not re-enter. It is reset in Finally on every exit.
			_IsIgnoreEvents = True
			If IsEdited() Then
				Select Case e.Style
					Case Needle.RecordSelector.EventArgActionStyle.Save
						SaveCurrentRecordHelperValidateAndSave(e) : Exit Sub
					Case Needle.RecordSelector.EventArgActionStyle.Discard
						Exit Sub
					Case Else
						Select Case SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@RECORD_SAVECUR"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
							Case DialogResult.Yes
								SaveCurrentRecordHelperValidateAndSave(e) : Exit Sub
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
						SaveCurrentRecordHelperValidateAndSave(e) : Exit Sub
				End Select
			End If
			' An untouched new record may be left without validation.
			If (rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew And IsEmpty()) Then
				Exit Sub 							' Also OK, Must ignore this condition
			End If
			' An unchanged stored record is still validated, so invalid saved data blocks
			' navigation and closing.
			SaveCurrentRecordHelperValidateAndCheckToSave(e)

		Finally
			_IsIgnoreEvents = False
		End Try
	End Sub

	Private Sub SaveCurrentRecordHelperValidateAndCheckToSave(ByRef e As RecordSelector.EventArgs)

		ValidateForm()
		If SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, Me.ErrorProvider1, SytarelMain.ProjectDisplayName, False, False) = False Then
			e.Cancel = True
		End If
	End Sub

	''' <summary>
	''' Validates and writes. Either a validation failure or a failed write cancels the pending
	''' action.
	''' </summary>
	Private Sub SaveCurrentRecordHelperValidateAndSave(ByRef e As RecordSelector.EventArgs)
		ValidateForm()
		If SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(Me.Controls, Me.ErrorProvider1, SytarelMain.ProjectDisplayName, False, True) = False Then
			e.Cancel = True : Exit Sub
		Else
			If SaveCurrentRecordHelperSave() = False Then
				e.Cancel = True : Exit Sub
			End If
		End If
	End Sub

	''' <summary>
	''' Writes the record in a connection transaction and returns True only after the commit and
	''' list reload. New profiles are added, their extension detail is stored under the new GUID and
	''' read back, and the dialog moves to the end if it was at position 0. Any failure reaches
	''' ReturnFalse and the function returns False.
	''' </summary>
	Private Function SaveCurrentRecordHelperSave() As Boolean

		SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)
		If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
			SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

			If Not Connection.Database.TableHandlers.Profile.Add(EditItem) Then GoTo ReturnFalse
			If Not Connection.Database.TableHandlers.ProfileExtend.Update(FentenoProfileDetailEditItem, EditItem.Guid, Connection.FentenoProductCode) Then GoTo ReturnFalse
			FentenoProfileDetailEditItem = Connection.Database.TableHandlers.ProfileExtend.GetDetail(EditItem.Guid, Connection.FentenoProductCode)
			SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

			SynchroniseItems()
			If _RecordCurrent = 0 Then
				RecordCurrentChange(_Item.Count)
				Synchronise()
			End If
		Else

			'If Superfield(s) value change
			If IsLedgerChanged() Then

				'Check if profile is associated to workbook
				Dim affectedWorkbooks As List(Of VbmBudgetFileItemHelperWorkbook)
				affectedWorkbooks = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindListByProfileWhereValidatedOrTransferred(Me.CheckItemBeforeSave.Guid)

				If affectedWorkbooks.Count <> 0 Then

					'Confirm to continue update values on ledger tables
					Select Case SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@LEDGER_CHNGCLR"), "", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, Nothing)
						' Yes removes ledger data for the previous values, invalidates each
						' affected workbook and deletes its transfer values before the profile is
						' updated.
						Case Windows.Forms.DialogResult.Yes

							'Delete existing data:
							If Not Connection.GEM.Active.DeleteLedgerData(Me.CheckItemBeforeSave, Me.FentenoProfileDetailOriginal) Then GoTo ReturnFalse

							For row As Integer = 0 To affectedWorkbooks.Count - 1
								'Update processing status of workbook
								affectedWorkbooks(row).UpdateProcessingStatus(Me.Connection)

								If Not Connection.Database.TableHandlers.BudgetFileWorkbookFile.Update(affectedWorkbooks(row), VbmAuditMessageStyle.IsInvalid, False, Nothing) Then GoTo ReturnFalse
								If Not Connection.Database.TableHandlers.WorkbookTransferValues.Delete(affectedWorkbooks(row).File.Guid) Then GoTo ReturnFalse
							Next row
						' No saves the profile and leaves the affected workbooks unchanged.
						Case Windows.Forms.DialogResult.No

						Case Windows.Forms.DialogResult.Cancel
							' Cancel restores the pre-edit profile and detail into the form and
							' rolls back.
							Me.EditItem = CheckItemBeforeSave.Clone
							Me.FentenoProfileDetailEditItem = CType(Me.FentenoProfileDetailOriginal.Clone, SytarelExtensionModuleProfileDetail)
							Me.Synchronise()
							GoTo ReturnFalse
					End Select
				End If
			End If
			If Not Connection.Database.TableHandlers.Profile.Update(EditItem) Then GoTo ReturnFalse
			If Not Connection.Database.TableHandlers.ProfileExtend.Update(FentenoProfileDetailEditItem, EditItem.Guid, Connection.FentenoProductCode) Then GoTo ReturnFalse
		End If

		' The snapshot moves to the saved detail so that IsEdited sees the record as unchanged.
		FentenoProfileDetailOriginal = CType(FentenoProfileDetailEditItem.Clone, SytarelExtensionModuleProfileDetail)
		SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

		' If the display cannot be brought up to date, the dialog aborts and the function returns
		' False.
		If Not Connection.EnsureDisplayIsUpToDate Then
			Me.Abort() : Exit Function
		Else
			Me.Activate()
		End If

		SynchroniseItems()
		Return True

ReturnFalse:
		SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
	End Function

	''' <summary>
	''' Compares every model superfield slot of the pre-edit profile with EditItem, then lets GEM
	''' compare the original and edited details. It depends on IsEdited having set
	''' CheckItemBeforeSave during the same save.
	''' </summary>
	Private Function IsLedgerChanged() As Boolean

		'Check if Superfields are changed
		For sfIndex As Integer = 0 To Connection.Database.DatabaseModelSuperFieldCount - 1
			If Me.CheckItemBeforeSave.SuperFieldValue(sfIndex) <> Me.EditItem.SuperFieldValue(sfIndex) Then Return True
		Next

		'Check if parameters are changed
		If Connection.GEM.Active.IsProfileLedgerChanged(Me.FentenoProfileDetailOriginal, Me.FentenoProfileDetailEditItem) Then Return True

		Return False
	End Function

	''' <summary>
	''' The -18 padding draws each error icon inside the right edge of its field.
	''' </summary>
	Private Sub InitialiseErrorProvider()
		With Me.ErrorProvider1
			.BlinkStyle = ErrorBlinkStyle.NeverBlink
			.SetIconAlignment(Me.txtName, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(Me.txtName, -18)
			.SetIconAlignment(Me.txtSuperfield, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(Me.txtSuperfield, -18)
			.SetIconAlignment(Me.txtTemplate, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(Me.txtTemplate, -18)
			.SetIconAlignment(Me.txtTransferName, ErrorIconAlignment.MiddleRight)
			.SetIconPadding(Me.txtTransferName, -18)
		End With
	End Sub

	''' <summary>
	''' Puts the same icon placement on each item text box, found at Panel2 position (i * 2) + 1.
	''' </summary>
	Private Sub InitialiseErrorProviderForFentenoProfileItems()
		Dim textBox As System.Windows.Forms.TextBox

		With Me.ErrorProvider1
			.BlinkStyle = ErrorBlinkStyle.NeverBlink
			For i As Integer = 0 To FentenoProfileDetailEditItem.Item.Count - 1
				textBox = CType(FentenoItemPanel.Panel2.Controls.Item((i * 2) + 1), System.Windows.Forms.TextBox)
				.SetIconAlignment(textBox, ErrorIconAlignment.MiddleRight)
				.SetIconPadding(textBox, -18)
			Next i
		End With
	End Sub

	Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating
		ValidateName()
	End Sub

	Private Sub txtTemplate_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtTemplate.Validating
		ValidateTemplate()
	End Sub

	Private Sub txtTransferName_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtTransferName.Validating
		ValidateTransferName()
	End Sub

	''' <summary>
	''' Items are revalidated only when the superfield is valid, because they depend on it.
	''' </summary>
	Private Sub txtSuperfield_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtSuperfield.Validating
		ValidateSuperField()
		If Me.ErrorProvider1.GetError(Me.txtSuperfield) <> "" Then Exit Sub
		ValidateFentenoProfileItems()
	End Sub

	''' <summary>
	''' The superfield is validated before the items, because ValidateFentenoProfileItems copies the
	''' superfield error onto every item.
	''' </summary>
	Private Sub ValidateForm()
		ValidateName()
		ValidateSuperField()
		ValidateFentenoProfileItems()
		ValidateTemplate()
		ValidateTransferName()
	End Sub

	''' <summary>
	''' Resolves the typed template name to a GUID. An unknown name shows an error and clears
	''' LastTemplateGuid, so a save would store no template.
	''' </summary>
	Private Sub ValidateTemplate()
		Me.ErrorProvider1.SetError(Me.txtTemplate, "")
		If Me.txtTemplate.Text = "" Then
			Me.LastTemplateGuid = ""
			Exit Sub
		End If

		Dim _TemplateItem As VbmWorkbookTemplateItem = Connection.Database.TableHandlers.Templates.FindByName(txtTemplate.Text)
		If _TemplateItem Is Nothing Then
			Me.ErrorProvider1.SetError(Me.txtTemplate, SytarelMain.oAgora.Translate("@DOESNOTEXIST", "@TEMPLATE", txtTemplate.Text))
			Me.LastTemplateGuid = ""
		Else
			Me.ErrorProvider1.SetError(Me.txtTemplate, "")
			Me.LastTemplateGuid = _TemplateItem.Guid
		End If
	End Sub

	''' <summary>
	''' The name is mandatory and unique ignoring case among other profiles; "Budget" clashes with a
	''' different profile named "BUDGET", but not with itself.
	''' </summary>
	Private Sub ValidateName()
		If SytarelMain.oNeedle.FormValidation.ValidateMandatory(txtName, lblName.Text, Me.ErrorProvider1) = False Then Exit Sub

		For i As Integer = 0 To _Item.Count - 1
			If _Item.Item(i).Guid <> EditItem.Guid AndAlso _Item.Item(i).Name.ToUpper = txtName.Text.ToUpper Then
				Me.ErrorProvider1.SetError(Me.txtName, SytarelMain.oAgora.Translate("@EXISTS_NAM_AL%", "@PROFILE", txtName.Text))
				Exit Sub
			End If
		Next i

		ErrorProvider1.SetError(Me.txtName, "")
	End Sub

	''' <summary>
	''' An empty transfer name is allowed; a non-empty one must match a budget setup file by name.
	''' </summary>
	Private Sub ValidateTransferName()
		If txtTransferName.Text <> "" AndAlso Connection.Database.TableHandlers.BudgetSetupFile.FindByName(txtTransferName.Text) Is Nothing Then
			Me.ErrorProvider1.SetError(Me.txtTransferName, SytarelMain.oAgora.Translate("@INVALID_GEN", "@VALUE", txtTransferName.Text))
			Exit Sub
		End If
		Me.ErrorProvider1.SetError(Me.txtTransferName, "")
	End Sub

	''' <summary>
	''' The combo text labels the mandatory check. The typed value is passed as both bounds to
	''' CheckValues for the selected superfield's code path, and a True result shows msg as the
	''' error.
	''' </summary>
	Private Sub ValidateSuperField()
		If Not SytarelMain.oNeedle.FormValidation.ValidateMandatory(txtSuperfield, cboSuperField.Text, Me.ErrorProvider1) Then Exit Sub
		Dim msg As String = ""

		With SytarelMain.oAgora.Direct.LocalClient.Alchemy.Filter
			If .CheckValues(CType(cboSuperField.SelectedItem, ComboBoxItem).Key, txtSuperfield.Text, txtSuperfield.Text, msg) Then
				Me.ErrorProvider1.SetError(txtSuperfield, msg)
			Else
				Me.ErrorProvider1.SetError(txtSuperfield, "")
			End If
		End With
	End Sub

	''' <summary>
	''' Copies the form into the working objects first. A superfield error is copied to every item;
	''' otherwise GEM validates each item. An exception leaves the remaining items unchecked.
	''' </summary>
	Private Sub ValidateFentenoProfileItems()
		Dim textBox As System.Windows.Forms.TextBox

		SynchroniseEditItemFromForm()
		Try
			For i As Integer = 0 To FentenoProfileDetailEditItem.Item.Count - 1
				textBox = CType(FentenoItemPanel.Panel2.Controls.Item((i * 2) + 1), System.Windows.Forms.TextBox)
				If Me.ErrorProvider1.GetError(Me.txtSuperfield) <> "" Then
					Me.ErrorProvider1.SetError(textBox, Me.ErrorProvider1.GetError(Me.txtSuperfield))
				Else
					Me.ErrorProvider1.SetError(textBox, Connection.GEM.Active.ValidateProfileDetailItem(EditItem, FentenoProfileDetailEditItem, i))
					SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
				End If
			Next i
		Catch
		End Try
	End Sub

	''' <summary>
	''' The typed value is stored in the old slot before switching. With "A" typed at index 0,
	''' choosing index 1 saves "A" to slot 0 and shows slot 1.
	''' </summary>
	Private Sub cboSuperField_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSuperField.SelectedIndexChanged
		If IsIgnoreEvents = True Then Exit Sub

		EditItem.SuperFieldValue(_SuperFieldIndex) = Me.txtSuperfield.Text
		_SuperFieldIndex = Me.cboSuperField.SelectedIndex
		Me.txtSuperfield.Text = EditItem.SuperFieldValue(_SuperFieldIndex)
	End Sub

	''' <summary>
	''' Also wired to the context menu's Close item. Closing runs Finish through Form_Closing.
	''' </summary>
	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
		If _IsIgnoreEvents = True Then Exit Sub ' Throwaway duplicate click

		' Make sure everything is up to date before closing
		If Not Connection.EnsureDisplayIsUpToDate Then
			Me.Abort() : Exit Sub
		Else
			Me.Activate()
		End If

		Me.Close()
	End Sub

	''' <summary>
	''' Saves window metrics, then runs SaveCurrentRecord with default event arguments. The GEM
	''' command references are cleared from the shared context menu's Tags.
	''' </summary>
	Private Function Finish() As Boolean
		' Managed / called from Form_Closing
		If _IsAborting Then Return True
		SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)

		Dim e As Needle.RecordSelector.EventArgs
		SaveCurrentRecord(e)

		'Reset Tag data in context menu strip before close
		If _GEMCommands IsNot Nothing Then
			For index As Integer = 0 To _ParentBarContextMenu.Items.Count - 1
				_ParentBarContextMenu.Items.Item(index).Tag = Nothing
			Next index
		End If

		Return (e.Cancel = False)
	End Function

	''' <summary>
	''' Fills the shared context menu with the record selector items, then a separator and one entry
	''' per GEM command, then a separator, Help and Close. A GEM failure is logged and the remaining
	''' entries are still added.
	''' </summary>
	Private Sub InitialisePopupAction()

		'Add default record selector item into the parent bar context menu
		Me.rcsRecordIndex.GenerateContextMenuStrip(Me._ParentBarContextMenu, Me._ParentBarContextMenuImages)

		Try
			Me._GEMCommands = Connection.GEM.Active.ProfileActionsGet()
			SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()

			If (Me._GEMCommands IsNot Nothing) Then
				'Add GEM items to the bar parent context menu
				For index As Integer = 0 To Me._GEMCommands.Count - 1
					'Add toolbar separator before GEM items
					If (index = 0) Then
						Me._ParentBarContextMenu.Items.Add(New ToolStripSeparator)
					End If

					Dim barGEMMenuItem As New System.Windows.Forms.ToolStripMenuItem
					Dim GEMCommand As Agora.Console.Command = Me._GEMCommands.Item(index)
					With barGEMMenuItem
						.Text = GEMCommand.Text
						' The Tag carries the command to GEMCommand_Click and is cleared again by
						' Finish.
						.Tag = GEMCommand

						Dim Icon As Drawing.Icon = Nothing
						If GEMCommand.IconManager Is Nothing Then
							Icon = SytarelMain.oNeedle.ResourceManager.IconGet(GEMCommand.IconHashTable, GEMCommand.IconName, Needle.IconManager.IconStyle.Small)
						Else
							Icon = GEMCommand.IconManager.FindIcon(Needle.IconManager.IconStyle.Small)
						End If
						If Icon IsNot Nothing Then
							Me._ParentBarContextMenuImages.Images.Add(Me.Icon)
							.Image = Icon.ToBitmap
						End If
						.Visible = GEMCommand.Visible
						AddHandler .Click, AddressOf GEMCommand_Click
					End With

					Me._ParentBarContextMenu.Items.Add(barGEMMenuItem)
				Next index
			End If
		Catch e As Exception
			SytarelMain.oAgora.Debug.Warning(e.Message)
		End Try

		'Add toolbar separator before last menu items
		Me._ParentBarContextMenu.Items.Add(New System.Windows.Forms.ToolStripSeparator)

		'Add help menu item into the parent context bar menu
		With Me.BarItemHelp
			.Text = SytarelMain.oAgora.Translate("@HELP&")
			Me._ParentBarContextMenuImages.Images.Add(SytarelMain.oNeedle.SystemIcons.ImageList.Images.Item(0))
			.ImageIndex = Me._ParentBarContextMenuImages.Images.Count - 1
		End With
		Me._ParentBarContextMenu.Items.Add(Me.BarItemHelp)

		'Add close menu item into the parent context bar menu
		With Me.BarItemClose
			.Text = SytarelMain.oAgora.Translate("@CLOSE&")
			AddHandler .Click, AddressOf Me.cmdClose_Click
		End With
		Me._ParentBarContextMenu.Items.Add(Me.BarItemClose)
	End Sub

	Private Sub cmdTemplate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistTemplate.Click
		Dim Template As String

		' Lookup returns the chosen template GUID, or an empty string when nothing is chosen.
		Template = Connection.Database.TableHandlers.Templates.Lookup(LastTemplateGuid, False)
		If Template = "" Then Exit Sub

		Me.txtTemplate.Text = Connection.Database.TableHandlers.Templates.FindByGuid(Template).TemplateName
		LastTemplateGuid = Template
	End Sub

	''' <summary>
	''' Shows the shared context menu beside the action button after making sure the display is
	''' current.
	''' </summary>
	Private Sub cmdAction_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAction.Click
		If _IsIgnoreEvents = True Then Exit Sub ' Throwaway duplicate click

		' Make sure everything is up to date before showing the context menu
		If Not Connection.EnsureDisplayIsUpToDate Then
			Me.Abort() : Exit Sub
		Else
			Me.Activate()
		End If

		Me._ParentBarContextMenu.Show(Me.cmdAction, New Point(Me.cmdAction.Width - 12, (cmdAction.Height \ 2) + 4))
	End Sub

	Private Sub BarItemHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarItemHelp.Click
		SytarelMain.oAgora.HelpDisplay("SYTAREL:ProfileManager")
	End Sub

	''' <summary>
	''' A superfield chosen from the lookup replaces the text, clears its error and triggers a GEM
	''' refresh of the item values.
	''' </summary>
	Private Sub cmdAssistSuperField_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAssistSuperField.Click
		Dim Detail As New Agora.Needle.Lookup.DetailBasic
		Detail.HelpKey = "SYTAREL:ProfileManager"
		Dim Result As String = SytarelMain.oAgora.Fenteno.SuperFieldLookup(Connection.FentenoProductCode, CType(Me.cboSuperField.SelectedItem, ComboBoxItem).Key, Me.txtSuperfield.Text, Detail)
		If Result = "" Then Exit Sub

		Me.txtSuperfield.Text = Result
		Me.ErrorProvider1.SetError(Me.txtSuperfield, "")

		FormFentenoProfileItemRefresh()
		ValidateFentenoProfileItems()
	End Sub

	''' <summary>
	''' After a valid manual entry, item values are refreshed and revalidated just as for the
	''' lookup.
	''' </summary>
	Private Sub txtSuperfield_LostFocus(sender As Object, e As System.EventArgs) Handles txtSuperfield.LostFocus
		ValidateSuperField()
		If Me.ErrorProvider1.GetError(Me.txtSuperfield) <> "" Then Exit Sub
		FormFentenoProfileItemRefresh()
		ValidateFentenoProfileItems()
	End Sub

	Sub HelpClick(sender As Object, e As System.EventArgs)
		SytarelMain.oAgora.HelpDisplay("SYTAREL:ProfileManager")
	End Sub

	''' <summary>
	''' Runs a GEM command against the saved profile only. EditItem and the edit detail travel in
	''' the command Tag, and after Execute the Tag holds a status that picks the follow-up message.
	''' Exceptions are logged.
	''' </summary>
	Private Sub GEMCommand_Click(ByVal sender As Object, ByVal e As EventArgs)
		Try
			SynchroniseEditItemFromForm()
			SynchroniseFentenoProfileDetailFromForm()

			' Make sure a record is not in add mode
			If rcsRecordIndex.DisplayMode = RecordSelector.DisplayModes.IsNew Then
				SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SAVE_MUST_GEN", "@PROFILE"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Nothing)
				Exit Sub
			End If

			Dim gemCmd As Agora.Console.Command = CType(CType(sender, System.Windows.Forms.ToolStripMenuItem).Tag, Agora.Console.Command)
			Dim args As New ArrayList
			args.Add(EditItem)
			args.Add(FentenoProfileDetailEditItem)
			gemCmd.Tag = args

			Dim result As Boolean = gemCmd.Execute()
			SytarelMain.oAgora.Fenteno.ConnectionPrimarySet()
			If result = False Then Exit Sub

			Dim returnStatus As SytarelReturnStatus = CInt(gemCmd.Tag)
			Select Case returnStatus
				Case SytarelReturnStatus.Succeeded
					Me.Connection.Reset(False)
					Me.Activate()
					SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@BGT_FINISHED"), "", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, Nothing)
				Case SytarelReturnStatus.Cancelled
					Me.Activate()
				Case Else
					SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@OPERATION_FAIL"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)
			End Select

		Catch exep As Exception
			SytarelMain.oAgora.Debug.Warning(exep.Message)
		End Try
	End Sub

	''' <summary>
	''' Reloads the profile list. When browsing, it follows the shown profile by GUID: a vanished
	''' profile switches to new mode, and one that moved reloads at its new position. The edits made
	''' before the refresh are then put back into the controls.
	''' </summary>
	Public Sub RefreshData()
		Dim ItemIndex As Integer
		Dim ItemBeforeRefresh As VbmProfileItem

		If Me._IsIgnoreEvents = True Then Exit Sub

		SynchroniseItems()
		If Me.rcsRecordIndex.DisplayMode <> RecordSelector.DisplayModes.IsNew Then
			SynchroniseEditItemFromForm()
			ItemBeforeRefresh = EditItem.Clone

			ItemIndex = Connection.Database.TableHandlers.Profile.FindIndexByGuid(_Item, EditItem.Guid)
			If ItemIndex = -1 Then

				Try
					_IsIgnoreEvents = True
					Me.rcsRecordIndex.DoNewClick()
				Finally
					_IsIgnoreEvents = False
				End Try

			ElseIf ItemIndex + 1 <> _RecordCurrent Then ' If replacing a different item, Show it
				RecordCurrentChange(ItemIndex + 1)
			End If
			Synchronise()

			EditItem = ItemBeforeRefresh
			SynchroniseFormFromEditItem(True)
			Activate()
		End If
	End Sub

	Private Sub cmdAssistTransferName_Click(sender As Object, e As EventArgs) Handles cmdAssistTransferName.Click
		' The lookup result goes through FindByName, and that record's Name is shown; an empty
		' result leaves the text unchanged.
		Dim _TransferNameGuid As String = Me.Connection.Database.TableHandlers.BudgetSetupFile.Lookup(Me.txtTransferName.Text)
		If _TransferNameGuid = "" Then Exit Sub
		Me.txtTransferName.Text = Me.Connection.Database.TableHandlers.BudgetSetupFile.FindByName(_TransferNameGuid).Name
	End Sub

	''' <summary>
	''' Must run whenever profiles are added or removed, so that _Item and the selector's
	''' RecordCount stay in step.
	''' </summary>
	Private Sub SynchroniseItems()
		_Item = Me.Connection.Database.TableHandlers.Profile.FindListForManager
		rcsRecordIndex.RecordCount = _Item.Count
	End Sub

#End Region

End Class
