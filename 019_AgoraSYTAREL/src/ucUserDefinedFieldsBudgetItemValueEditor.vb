' Edits the user-defined field values attached to a budget, budget group or workbook in a
' two-column grid, with a read-only field name and an editable value. Initialise must run before
' the Object property is set. Setting Object loads the values from the database, builds matching
' lists of field definitions and allowed values, sets which controls are visible and enabled, and
' fills the grid. An edited cell is checked when editing ends and is written only to the in-memory
' list. SaveValues writes that list to the database, and IsEdited compares it with what is stored.
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread
Imports Agora.Needle

Public Class ucUserDefinedFieldsBudgetItemValueEditor

#Region "Class Members"

    ''' <summary>
    ''' Drives every database lookup here; an empty Guid means nothing is selected, and the grid and
    ''' buttons are switched off.
    ''' </summary>
    Private _Object As SytarelBudgetObject
    ''' <summary>
    ''' Only the field that matches the selected object's Style is assigned when Object is set.
    ''' </summary>
    Private _Budget As VbmBudgetItem
    Private _Group As VbmBudgetGroupItem
    Private _Workbook As VbmBudgetFileItemHelperWorkbook

    Private _ConnectionIndex As Integer
    Private _IsInitialised As Boolean = False

    ''' <summary>
    ''' Index i here lines up with _Udfs(i), _UdfValueLists(i) and grid row i, so
    ''' SynchroniseUdfDetail must be run again whenever this list is replaced.
    ''' </summary>
    Private _UdfBudgetItemValues As New List(Of VbmUserDefinedFieldBudgetItemValue)  'these are sorted by DisplaySequenceBudgetItem
    Private _Udfs As New List(Of VbmUserDefinedField)
    ''' <summary>
    ''' An empty inner list gives a free-text cell; a non-empty one gives a combo box of those
    ''' entries.
    ''' </summary>
    Private _UdfValueLists As New List(Of List(Of String))

    ''' <summary>
    ''' Holds a Clone of the row's value, taken when editing starts.
    ''' </summary>
    Private EditItem As VbmUserDefinedFieldBudgetItemValue
    ''' <summary>
    ''' While True, the column-width handler returns without refitting the columns.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean

#End Region

#Region "Initialise"

    ''' <summary>
    ''' Looked up by index on every read, so it always returns the current entry in
    ''' SytarelMain.ConnectionData.
    ''' </summary>
    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    ''' <summary>
    ''' Must be called before Object is set; otherwise the setter only logs a warning and loads
    ''' nothing.
    ''' </summary>
    Public Sub Initialise(ByVal ConnectionIndex As Integer)

        'Assign Settings
        _ConnectionIndex = ConnectionIndex

        'Initialise base
        lblItemsNone.Text = SytarelMain.oAgora.Translate("@UDF_NONEDSPLAY")

        cmdAdd.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Plus", IconManager.IconStyle.Small).ToBitmap
        cmdAdd.Text = "" 'Remove former default label value
        cmdRemove.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Minus", IconManager.IconStyle.Small).ToBitmap
        cmdRemove.Text = "" 'Remove former default label value

        ' The grid columns must exist before ColumnFix, which reads the width of column 0.
        InitialiseGrid()

        'Input Map
        SytarelMain.SpreadInputMapInitialise(fps)

        ColumnFix()

        ' Allows the Object setter to load data from now on.
        _IsInitialised = True

    End Sub
#End Region

#Region "Initialise FPS"

    Private Sub InitialiseGrid()

        'Styling
        fps.RowSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never
        fps.ColumnSplitBoxPolicy = FarPoint.Win.Spread.SplitBoxPolicy.Never

        With fpsSheet1

            ' This single row is replaced when SynchroniseGridFromItems sets the row count to the
            ' number of values.
            .RowCount = 1
            .Columns.Count = 2
            .RowHeader.ColumnCount = 0

            .ColumnHeader.Cells(0, 0).Text = SytarelMain.oAgora.Translate("@NAME")
            .Columns(0).Width = 120
            Dim NameCellType As New FarPoint.Win.Spread.CellType.TextCellType
            ' The name column is protected twice: the cell type is read-only, and EditModeOn also
            ' cancels editing in column 0.
            NameCellType.ReadOnly = True
            .Columns(0).CellType = NameCellType
            .Cells(0, 0).Text = "cstest"

            .ColumnHeader.Cells(0, 1).Text = SytarelMain.oAgora.Translate("@VALUE")
            ' This width is overwritten by the ColumnFix call that runs at the end of Initialise.
            .Columns(1).Width = 45
            Dim ValueCellType As New FarPoint.Win.Spread.CellType.TextCellType
            .Columns(1).CellType = ValueCellType
            .Cells(0, 1).Text = "This is a test."
            .Cells(0, 1).Editor = ValueCellType

            'Resize rows
            Dim i As Integer
            For i = 0 To .Rows.Count - 1
                .Rows(i).Height = .Rows(i).GetPreferredHeight
            Next

        End With

    End Sub

    Private Sub fps_ColumnWidthChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs) Handles fps.ColumnWidthChanged
        If _IsIgnoreEvents = True Then Exit Sub
        Dim ColumnExtents As FarPoint.Win.Spread.ColumnWidthChangeExtents = e.ColumnList(0)
        ' After the user drags a column border, the value column is refitted to fill the control.
        ColumnFix()
    End Sub

    Private Sub fps_EditModeOn(ByVal sender As Object, ByVal e As System.EventArgs) Handles fps.EditModeOn

        ' Cancels editing straight away if the user tries to edit the name column.
        If fpsSheet1.ActiveColumnIndex = 0 Then fps.EditMode = False : Exit Sub
        EditItem = _UdfBudgetItemValues(fpsSheet1.ActiveRowIndex).Clone '.. for checks on the edit being defined.

    End Sub

    ''' <summary>
    ''' The row height is refitted first, for either column. For the value column, text that fails
    ''' validation is replaced by the stored value; valid text goes into the list only, and the
    ''' database is not touched until SaveValues.
    ''' </summary>
    Private Sub fps_EditModeOff(ByVal sender As Object, ByVal e As System.EventArgs) Handles fps.EditModeOff

        'Synch to grid+db
        fpsSheet1.ActiveRow.Height = fpsSheet1.ActiveRow.GetPreferredHeight 'Standard content handler

        If fpsSheet1.ActiveColumnIndex = 0 Then Exit Sub

        If ValidateValue(fpsSheet1.ActiveCell.Text) = False Then
            fpsSheet1.ActiveCell.Text = _UdfBudgetItemValues(fpsSheet1.ActiveRowIndex).UdfValue
        Else
            _UdfBudgetItemValues(fpsSheet1.ActiveRowIndex).UdfValue = fpsSheet1.ActiveCell.Text
        End If

    End Sub

    ''' <summary>
    ''' An empty string is always accepted. Otherwise the text is checked against the type of the
    ''' active row's field. For example, "abc" on a numeric field fails Double.TryParse, so IsReal
    ''' is False and the invalid-value message wins over the length check. A field type with no
    ''' matching Case leaves IsReal False and is rejected.
    ''' </summary>
    Private Function ValidateValue(ByVal Value As String) As Boolean
        If Value = "" Then Return True
        'Validate
        Dim IsReal As Boolean 'See if it is the correct data type (by trying to convert it to it)
        Dim IsTooLong As Boolean 'See if it is short enough (as stored as string in database)
        With _Udfs(fpsSheet1.ActiveRowIndex)
            Select Case .UdfType
                Case VbmUdfStyle.String
                    IsReal = True
                    ' The length is measured after conversion to database format, so the 254 limit
                    ' applies to the stored form, not to the typed text.
                    IsTooLong = (VbmUserDefinedField.ConvertValueStringToDatabaseFormat(Value).Length > 254)
                Case VbmUdfStyle.Numeric
                    Dim TestValue As Double
                    IsReal = Double.TryParse(Value, TestValue)
                    IsTooLong = (VbmUserDefinedField.ConvertValueNumericToDatabaseFormat(TestValue).Length > 254)
                Case VbmUdfStyle.DateTime
                    Dim TestValue As Date
                    IsReal = Date.TryParse(Value, TestValue)
                    'as date all same length
                    IsTooLong = (VbmUserDefinedField.ConvertValueDateToDatabaseFormat(TestValue).Length > 254)
            End Select
        End With

        ' The type check comes before the length check, so only one message is shown.
        If IsReal = False Then
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@INVALID_GEN", New String() {"@VALUE", Value}), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            Return False
        End If

        If IsTooLong = True Then
            'Hardcoded size (non-preference).. code to 254 as set
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@FIELD_TOO_LONG", New String() {"@VALUE", "254"}), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
            Return False
        End If

        Return True

    End Function

#End Region

#Region "Object Handling"

#Region "Add/Remove"

    ''' <summary>
    ''' If AddMap returns False nothing changes. Otherwise the list is reloaded, keeping unsaved
    ''' values for fields that were already there, the grid is rebuilt, and the last row's value
    ''' cell opens for editing.
    ''' </summary>
    Private Sub cmdAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        If Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.AddMap(_Object) = False Then Exit Sub
        SynchroniseItemsFromDatabase()
        SynchroniseGridFromItems()
        With fpsSheet1
            .ActiveColumnIndex = 1
            .ActiveRowIndex = _UdfBudgetItemValues.Count - 1
            fps.EditMode = True
        End With
        SynchroniseVisibility()
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        ' Follows the same reload path as Add, so unsaved values on the rows that remain are kept.
        If Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemMap.DeleteMap(_Object) = False Then Exit Sub
        SynchroniseItemsFromDatabase()
        SynchroniseGridFromItems()
        SynchroniseVisibility()
    End Sub

#End Region

#Region "Selection"

    Public Property [Object]() As SytarelBudgetObject
        Get
            Return _Object
        End Get
        Set(ByVal value As SytarelBudgetObject)
            ' The value is stored even before initialisation, so later calls that read
            ' _Object.Guid still find an object.
            _Object = value

            If _IsInitialised = False Then SytarelMain.oAgora.Debug.Warning("User control not initialised") : Exit Property

            If _Object.Guid = "" Then
                _UdfBudgetItemValues = New List(Of VbmUserDefinedFieldBudgetItemValue)
            Else
                Select Case _Object.Style
                    Case VbmBudgetObjectStyle.Budget
                        _Budget = Connection.Database.TableHandlers.Budget.FindByGuid(_Object.Guid)
                    Case VbmBudgetObjectStyle.Group
                        _Group = Connection.Database.TableHandlers.BudgetGroup.FindByGuid(_Object.Guid)
                    Case VbmBudgetObjectStyle.Workbook
                        _Workbook = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(_Object.Guid)
                End Select
                ' The list is emptied first because SynchroniseItemsFromDatabase copies the
                ' current values back by UdfGuid; without this, unsaved values from the previous
                ' object could carry over.
                _UdfBudgetItemValues = New List(Of VbmUserDefinedFieldBudgetItemValue)
                SynchroniseItemsFromDatabase()
            End If

            ' Must run before SynchroniseGridFromItems, which reads _UdfValueLists by row index.
            SynchroniseUdfDetail()
            SynchroniseVisibility()
            SynchroniseGridFromItems()
        End Set
    End Property

    ''' <summary>
    ''' The grid shows only when an object is selected and has at least one value. Add stays enabled
    ''' while the value count differs from the total number of fields; for example, 3 of 5 fields
    ''' gives Add enabled, and 5 of 5 gives Add disabled.
    ''' </summary>
    Private Sub SynchroniseVisibility()

        Dim IsValue As Boolean = False
        If _Object.Guid <> "" Then IsValue = (_UdfBudgetItemValues.Count <> 0)

        'Visibility
        fps.Visible = IsValue

        cmdAdd.Visible = True
        cmdRemove.Visible = True

        If _Object.Guid = "" Then
            cmdAdd.Enabled = False
            cmdRemove.Enabled = False
        Else
            cmdAdd.Enabled = (_UdfBudgetItemValues.Count <> Connection.Database.TableHandlers.UserDefinedFields.FindList.Count)
            cmdRemove.Enabled = (_UdfBudgetItemValues.Count <> 0)
        End If

    End Sub

#End Region

#End Region

#Region "Synchronisation"

    ''' <summary>
    ''' Takes a snapshot of the current items, reloads from the database and rebuilds the details,
    ''' then copies back each snapshot value whose field is still present. Removed fields are
    ''' dropped, and newly added fields keep their database value.
    ''' </summary>
    Private Sub SynchroniseItemsFromDatabase()

        'Maintains user entered value where established (esp when dirty save)

        'Collection
        Dim OriginalClone As List(Of VbmUserDefinedFieldBudgetItemValue)
        OriginalClone = CloneItems()
        _UdfBudgetItemValues = Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.FindListByObject(_Object)

        'Synch data
        SynchroniseUdfDetail()

        'Look for changes .. implement
        Dim i, j As Integer
        For i = 0 To OriginalClone.Count - 1
            ' Returns -1 when the field is not in the reloaded list, and that value is skipped.
            j = VbmUserDefinedFieldBudgetItemValue.FindIndexByGuid(_UdfBudgetItemValues, OriginalClone(i).UdfGuid)
            If j <> -1 Then _UdfBudgetItemValues(j).UdfValue = OriginalClone(i).UdfValue
        Next

    End Sub

    ''' <summary>
    ''' Rebuilt from scratch with one entry per value, in the same order. Each value list comes from
    ''' the field, given the selected object's profile.
    ''' </summary>
    Private Sub SynchroniseUdfDetail()

        'Collection
        _Udfs = New List(Of VbmUserDefinedField)
        _UdfValueLists = New List(Of List(Of String))

        Dim i As Integer
        Dim Udf As VbmUserDefinedField
        For i = 0 To _UdfBudgetItemValues.Count - 1
            Udf = Connection.Database.TableHandlers.UserDefinedFields.FindByGuid(_UdfBudgetItemValues(i).UdfGuid)
            _Udfs.Add(Udf)
            _UdfValueLists.Add(Udf.ValueListGet(_Object.ProfileGuid(Connection), Connection))
        Next

    End Sub

    ''' <summary>
    ''' Returns a new list of each item's Clone, taken before the caller replaces
    ''' _UdfBudgetItemValues.
    ''' </summary>
    Private Function CloneItems() As List(Of VbmUserDefinedFieldBudgetItemValue)
        Dim OriginalClone As New List(Of VbmUserDefinedFieldBudgetItemValue)
        Dim i As Integer
        For i = 0 To _UdfBudgetItemValues.Count - 1
            OriginalClone.Add(_UdfBudgetItemValues(i).Clone)
        Next
        Return OriginalClone
    End Function

    Private Sub SynchroniseGridFromItems()
        'The items must be setup in position first
        Dim i As Integer
        With fpsSheet1
            'Initialise according to selected budget
            .Rows.Count = _UdfBudgetItemValues.Count
            For i = 0 To _UdfBudgetItemValues.Count - 1
                SynchroniseGridFromItemsHelper(_UdfBudgetItemValues(i), i)
            Next
        End With
    End Sub

    Private Sub SynchroniseGridFromItemsHelper(ByVal Item As VbmUserDefinedFieldBudgetItemValue, ByVal RowIndex As Integer)
        'Synchronise to the fps, others via events
        With fpsSheet1
            ' The name is looked up again by UdfGuid rather than taken from _Udfs.
            .Cells(RowIndex, 0).Text = Connection.Database.TableHandlers.UserDefinedFields.FindByGuid(Item.UdfGuid).UdfName
            ' A field with no list of allowed values gets a free-text cell; otherwise it gets a
            ' combo box.
            If _UdfValueLists(RowIndex).Count = 0 Then
                Dim CellType As New FarPoint.Win.Spread.CellType.TextCellType
                .Cells(RowIndex, 1).CellType = CellType
                ' A date equal to SytarelMain.DateTimeDefault is treated as no value and shown blank.
                If Date.TryParse(Item.UdfValue, Nothing) = True Then
                    If CDate(Item.UdfValue) = SytarelMain.DateTimeDefault Then
                        .Cells(RowIndex, 1).Text = ""
                    Else
                        .Cells(RowIndex, 1).Text = Item.UdfValue
                    End If
                Else
                    .Cells(RowIndex, 1).Text = Item.UdfValue
                End If
            Else
                Dim CellType As New FarPoint.Win.Spread.CellType.ComboBoxCellType
                .Cells(RowIndex, 1).CellType = CellType
                CellType.Items = _UdfValueLists(RowIndex).ToArray
                ' The stored value is shown as it is, even if it is not one of the combo box
                ' entries.
                .Cells(RowIndex, 1).Text = Item.UdfValue
            End If
            .Rows(RowIndex).Height = .Rows(RowIndex).GetPreferredHeight 'Standard content handler
        End With
    End Sub

#End Region

#Region "Grid Handling"

    ''' <summary>
    ''' The value column gets the control width minus the name width minus 40. For example, 300 -
    ''' 120 - 40 gives 140. A result of 0 or less, when the control is 160 wide or narrower, leaves
    ''' the width unchanged.
    ''' </summary>
    Private Sub ColumnFix()
        Dim NameWidth As Single
        With fpsSheet1
            'fix size of value column
            NameWidth = Me.Width - .Columns(0).Width - 40
            If NameWidth > 0 Then
                .Columns(1).Width = NameWidth
            End If
        End With
    End Sub

    Private Sub ucUserDefinedFieldsEditor_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Nothing is done with no parent form or while minimized, so the value column keeps its
        ' last width.
        If Me.ParentForm Is Nothing Then Exit Sub
        If Me.ParentForm.WindowState = FormWindowState.Minimized Then Exit Sub
        ColumnFix()
    End Sub

#End Region

#Region "Data Saving"

    ''' <summary>
    ''' With no selection this returns False. Otherwise it reads the database list again and
    ''' compares it with the in-memory values.
    ''' </summary>
    Public Function IsEdited() As Boolean

        'Check if items have been changed in database
        If _Object.Guid = "" Then Return False

        Dim DatabaseItems As List(Of VbmUserDefinedFieldBudgetItemValue)
        DatabaseItems = Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.FindListByObject(_Object)

        Return Not IsEqualItems(DatabaseItems)

    End Function

    Private Function IsEqualItems(ByVal CheckItems As List(Of VbmUserDefinedFieldBudgetItemValue)) As Boolean
        ' Items are compared by position, so the two lists must come back in the same order for
        ' unchanged data to count as equal.
        If CheckItems.Count <> _UdfBudgetItemValues.Count Then Return False
        Dim i As Integer
        For i = 0 To CheckItems.Count - 1
            If _UdfBudgetItemValues(i).Equals(CheckItems(i)) = False Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Updates each value together with its matching field definition and stops at the first
    ''' failure, returning False; rows already updated stay updated. An empty list returns True.
    ''' </summary>
    Public Function SaveValues() As Boolean
        Dim i As Integer
        For i = 0 To _UdfBudgetItemValues.Count - 1
            If Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.Update(_Udfs(i), _UdfBudgetItemValues(i)) = False Then Return False
        Next
        Return True
    End Function

#End Region

End Class
