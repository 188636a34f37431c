' Edits a list of user-defined field values in a one-column FarPoint Spread grid. Initialise must
' run first: it keeps the caller's list, clones a baseline for change checks, sets up the grid and
' F2 editing, and fills one row per item. When a cell leaves edit mode, its text is checked
' against the current style and a 254-character database-format limit before it is written back to
' the list. The New and Delete buttons change the list and resync the grid. IsEdited compares the
' list with the baseline, and the default Items property returns renumbered clones tagged with a
' field guid.
Option Explicit On
Option Strict On

Public Class ucUserDefinedFieldValueListEditor

	''' <summary>
	''' Picks the parse rule in ValidateValue and the default value in cmdNew_Click; it is set by
	''' Initialise and StyleChange.
	''' </summary>
	Dim _Style As VbmUdfStyle
	''' <summary>
	''' Index into SytarelMain.ConnectionData, read by the Connection property.
	''' </summary>
	Dim _ConnectionIndex As Integer
	Dim _IsInitialised As Boolean = False

	''' <summary>
	''' Baseline for IsEdited, cloned once in Initialise; RestoreItems and StyleChange do not
	''' refresh it.
	''' </summary>
	Dim _OriginalItems As List(Of VbmUserDefinedFieldValue)
	''' <summary>
	''' This is the caller's own list, not a copy, so adds, removes and edits made here change it;
	''' grid row i shows item i.
	''' </summary>
	Dim _Items As List(Of VbmUserDefinedFieldValue)

	''' <summary>
	''' Clone of the active row's item, taken when editing starts.
	''' </summary>
	Dim EditItem As VbmUserDefinedFieldValue

	Dim _IsIgnoreEvents As Boolean

	Private ReadOnly Property Connection() As TreeItemConnection
		Get
			Return SytarelMain.ConnectionData(_ConnectionIndex)
		End Get
	End Property

	''' <summary>
	''' Returns a new list holding each item's Clone in the same order, so later adds or removes in
	''' _Items leave it intact; _Items must already be set.
	''' </summary>
	Private Function CloneItems() As List(Of VbmUserDefinedFieldValue)

		Dim Collection As New List(Of VbmUserDefinedFieldValue)

		For i As Integer = 0 To _Items.Count - 1
			Collection.Add(CType(_Items(i).Clone, VbmUserDefinedFieldValue))
		Next

		Return Collection

	End Function
	''' <summary>
	''' _Items must be assigned before CloneItems runs, and a Nothing list fails at that call.
	''' </summary>
	Public Sub Initialise(ByVal ConnectionIndex As Integer, ByVal Items As List(Of VbmUserDefinedFieldValue), ByVal Style As VbmUdfStyle)

		_ConnectionIndex = ConnectionIndex
		_Items = Items

		' A copy of the original items is placed in _OriginalItems, which is then checked
		' against to see if a change was actually made.
		_OriginalItems = CloneItems()

		_Style = Style

		cmdNew.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "New").ToBitmap
		cmdNew.Text = ""

		cmdDelete.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Delete").ToBitmap
		cmdDelete.Text = ""

		'set up grid attributes
		InitialiseGrid()

		'bind map F2, enable edit mode
		InitialiseInputMap()

		ColumnFix()

		'set up spread for data or no data UDF
		SynchroniseGridFromItems()

		SynchroniseVisibility()

		_IsInitialised = True

	End Sub
	Private Sub InitialiseGrid()

		fps.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
		fps.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never

		With fpsSheet1

			' A single placeholder row; SynchroniseGridFromItems later sets the row count to the
			' list count.
			.RowCount = 1

			.Columns.Count = 1

			.RowHeader.ColumnCount = 0

			.ColumnHeader.Cells(0, 0).Text = SytarelMain.oAgora.Translate("@VALUE")
			.Columns(0).Width = 128.0F
			Dim txt As New FarPoint.Win.Spread.CellType.TextCellType
			.Columns(0).CellType = txt

			'this is just to insure that the re-size of the lines works. the actual value is taken from the class object

			.Cells(0, 0).Text = "This is a test."

			' The same TextCellType instance serves as both the column cell type and this cell's
			' editor.
			.Cells(0, 0).Editor = txt

			'make sure we use full value of item
			For RowIndex As Integer = 0 To .Rows.Count - 1

				.Rows(RowIndex).Height = .Rows(RowIndex).GetPreferredHeight
			Next

		End With

	End Sub
	Private Sub InitialiseInputMap()

		Dim KeystrokeStartEditing As New FarPoint.Win.Spread.InputMap
		' Put acts on the map that GetInputMap returns, so F2 starts editing in the grid itself
		' while the grid has focus.
		KeystrokeStartEditing = fps.GetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused)

		KeystrokeStartEditing.Put(New FarPoint.Win.Spread.Keystroke(Keys.F2, Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)

	End Sub

#Region "user edit events routines"

	Private Sub fps_ColumnWidthChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs) Handles fps.ColumnWidthChanged

		If _IsIgnoreEvents Then

			Exit Sub

		End If

		ColumnFix()

	End Sub
	Private Sub fps_EditModeOn(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fps.EditModeOn

		EditItem = CType(_Items(fpsSheet1.ActiveRowIndex).Clone, VbmUserDefinedFieldValue)

	End Sub
	Private Sub fps_EditModeOff(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles fps.EditModeOff

		' Text that fails is replaced by the stored value, so invalid text never reaches _Items
		' through this handler; empty text always passes.
		If ValidateValue(fpsSheet1.ActiveCell.Text) = False Then

			'reset value to original value
			fpsSheet1.ActiveCell.Text = _Items(fpsSheet1.ActiveRowIndex).ItemValue

		Else

			_Items(fpsSheet1.ActiveRowIndex).ItemValue = fpsSheet1.ActiveCell.Text

		End If

	End Sub

	''' <summary>
	''' Empty input passes for every style. Otherwise the style decides how the value is parsed, and
	''' the 254 limit applies to the database form rather than the typed text. With style Invalid no
	''' case matches and IsValid stays False, so any non-empty value is rejected.
	''' </summary>
	Private Function ValidateValue(ByVal Value As String) As Boolean

		Dim IsExceedingLength As Boolean

		Dim IsValid As Boolean

		If Value = "" Then

			Return True

		End If

		Select Case _Style

			Case VbmUdfStyle.String

				IsValid = True

				'check the value is not greater than the database limit -- 254 characters
				IsExceedingLength = (VbmUserDefinedField.ConvertValueStringToDatabaseFormat(Value).Length > 254)

			Case VbmUdfStyle.Numeric

				Dim dblValue As Double

				IsValid = Double.TryParse(Value, dblValue)
				' If parsing fails the length is measured on 0, but the IsValid check below
				' rejects the value first.
				IsExceedingLength = (VbmUserDefinedField.ConvertValueNumericToDatabaseFormat(dblValue).Length > 254)

			Case VbmUdfStyle.DateTime

				Dim dtmValue As Date

				IsValid = Date.TryParse(Value, dtmValue)
				IsExceedingLength = (VbmUserDefinedField.ConvertValueDateToDatabaseFormat(dtmValue).Length > 254)

		End Select

		' A parse failure is reported before length, so a bad value gets only the invalid message.
		If IsValid = False Then

			SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@INVALID_GEN", "@VALUE", Value), "", MessageBoxButtons.OK, MessageBoxIcon.Error)

			Return False

		End If

		If IsExceedingLength Then

			SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@FIELD_TOO_LONG", "@VALUE", "254"), "", MessageBoxButtons.OK, MessageBoxIcon.Error)
			Return False

		End If

		Return True

	End Function

#End Region

#Region "button clicks routines"

	''' <summary>
	''' Appends the style's default converted to user format, then selects the new last row and
	''' turns on edit mode so the user types straight into it.
	''' </summary>
	Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click

		Dim Item As New VbmUserDefinedFieldValue

		Item.ItemValue = VbmUserDefinedField.GetDefaultValue(_Style)

		Select Case _Style

			Case VbmUdfStyle.String

				Item.ItemValue = VbmUserDefinedField.ConvertValueStringToUserFormat(Item.ItemValue).ToString

			Case VbmUdfStyle.Numeric

				Item.ItemValue = VbmUserDefinedField.ConvertValueNumericToUserFormat(Item.ItemValue).ToString

			Case VbmUdfStyle.DateTime

				Item.ItemValue = VbmUserDefinedField.ConvertValueDateToUserFormat(Item.ItemValue).ToString

		End Select

		_Items.Add(Item)

		SynchroniseGridFromItems()

		SynchroniseVisibility()

		With fpsSheet1

			.ActiveColumnIndex = 0
			.ActiveRowIndex = _Items.Count - 1

			fps.EditMode = True

		End With

	End Sub
	Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelete.Click

		' Assumes the active row maps to an item; Delete is disabled whenever the list is empty.
		_Items.RemoveAt(fpsSheet1.ActiveRowIndex)

		SynchroniseGridFromItems()

		SynchroniseVisibility()

	End Sub

#End Region

#Region "populate user interface routines"

	Private Sub SynchroniseGridFromItems()

		With fpsSheet1

			' Setting the row count to the list count drops surplus rows after a delete, and then
			' each remaining row is rewritten.
			.Rows.Count = _Items.Count

			For i As Integer = 0 To _Items.Count - 1

				SynchroniseGridFromItemsHelper(_Items(i), i)

			Next

		End With

	End Sub
	Private Sub SynchroniseGridFromItemsHelper(ByVal Item As VbmUserDefinedFieldValue, ByVal RowIndex As Integer)

		With fpsSheet1

			.Cells(RowIndex, 0).Text = Item.ItemValue

			.Rows(RowIndex).Height = .Rows(RowIndex).GetPreferredHeight
			' A zero preferred height falls back to 15 so the row stays visible.
			If .Rows(RowIndex).Height = 0 Then .Rows(RowIndex).Height = 15

		End With

	End Sub

	Private Sub SynchroniseVisibility()

		fps.Visible = True

		cmdNew.Visible = True
		cmdDelete.Visible = True

		cmdNew.Enabled = True

		' Delete is offered only while there is at least one item.
		cmdDelete.Enabled = (_Items.Count <> 0)

	End Sub

#End Region

#Region "re-size columns as change size of control and data size"

	Private Sub ColumnFix()

        With fpsSheet1

            ' The column is the control width minus 40, e.g. a control width of 300 gives a 260
            ' column.
            .Columns(0).Width = CSng(Width - 40)

        End With

	End Sub
	Private Sub ucUserDefinedFieldsEditor_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize

		' No resizing happens before the control sits on a form, or while that form is minimized.
		If Me.ParentForm Is Nothing = True Then

			Exit Sub

		End If


		If Me.ParentForm.WindowState = FormWindowState.Minimized Then

			Exit Sub

		End If

		ColumnFix()

	End Sub

#End Region

	Public Function IsEdited() As Boolean

		Return IsEqualItems() = False

	End Function

	''' <summary>
	''' Items are compared index by index with Equals, so a count change, a changed value or a
	''' reorder each count as an edit.
	''' </summary>
	Private Function IsEqualItems() As Boolean

		If _OriginalItems.Count <> _Items.Count Then

			Return False

		End If

		For Index As Integer = 0 To _OriginalItems.Count - 1

			If _Items(Index).Equals(_OriginalItems(Index)) = False Then

				Return False

			End If

		Next

		Return True

	End Function
	''' <summary>
	''' Hands out clones with ItemId renumbered by position and UdfGuid set to the argument, e.g.
	''' three rows give ids 0 to 2; _Items itself is not changed.
	''' </summary>
	Default Public ReadOnly Property Items(ByVal UdfGuid As String) As List(Of VbmUserDefinedFieldValue)

		Get

			Dim Collection As List(Of VbmUserDefinedFieldValue)

			Collection = CloneItems()

			For Index As Integer = 0 To Collection.Count - 1

				Collection(Index).ItemId = Index
				Collection(Index).UdfGuid = UdfGuid

			Next

			Return Collection

		End Get

	End Property
	Public Sub RestoreItems(ByVal Items As List(Of VbmUserDefinedFieldValue))

		' Replaces the list reference without taking a new snapshot, so IsEdited still compares
		' against the Initialise baseline.
		_Items = Items

		SynchroniseGridFromItems()

		SynchroniseVisibility()

	End Sub
	Public Sub StyleChange(ByVal NewStyle As VbmUdfStyle)

		If _Style = NewStyle Then

			Exit Sub

		End If

		' A new empty list is used, so existing values are dropped rather than converted, and the
		' previous list is no longer held.
		_Items = New List(Of VbmUserDefinedFieldValue)

		SynchroniseGridFromItems()

		SynchroniseVisibility()

		_Style = NewStyle

	End Sub


End Class
