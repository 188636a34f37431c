' Lets the query-definition control check filter-grid edits, keep the output grid's sort cells in
' step with the query engine, enable toolbar buttons from focus and selection, let the user show
' or hide output columns, and save and reload its layout as XML. Each sort event hands the row to
' `_agora.Fenteno.Query`, which changes a fresh query item, and `SortValueChange` then copies the
' resulting sort index and mode back into the stored output item and the grid cell. `Persist`
' writes one `QueryDefinitionControl` element whose section names `Restore` reads back in a single
' forward pass, using flags to know which section it is in. `Restore` hands the `Defaults` section
' to `RestoreDefaults`, which reads on to that section's end tag. Window metrics, colours and the
' filter defaults are shared state that both the dialogs and the persistence code read and
' replace.
Imports System.Xml

Imports Agora.Common.Base
Imports Agora.Common.UI.Controls
Imports Agora.Common.UI
Imports Agora.Gateway
Imports Agora.Engine


Partial Public Class QueryDefinitionControl
    Inherits System.Windows.Forms.UserControl

#Region "declarations"

#End Region

#Region "Filter grid"

    ''' <summary>
    ''' Cancels a filter-cell edit when its text, after reference resolution, is not valid for the
    ''' row's code path, and shows a message. Header cells, read-only cells, non-text cells, empty
    ''' text, unchanged text and rows without a filter item are accepted without checks. Any
    ''' exception is only logged as a warning, so the edit goes through unless Cancel was already
    ''' set.
    ''' </summary>
    Private Sub dgvFilter_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles dgvFilter.CellValidating

        ' While `_ignoreEvents` is set, no validation takes place at all.
        If _ignoreEvents Then Exit Sub
        Dim col As Int32, dr As qdFilterItem
        Dim ir As CommonUIReference
        Dim rowIndex As Integer
        Dim v As String

        Try

            rowIndex = e.RowIndex
            col = e.ColumnIndex

            ' Index -1 means the event came from a row or column header rather than a data cell.
            If rowIndex = -1 Then Exit Sub
            If col = -1 Then Exit Sub
            If dgvFilter(e.ColumnIndex, e.RowIndex).ReadOnly Then Exit Sub
            ' Only cells whose formatted value is a String are validated; other cell types always
            ' pass.
            If dgvFilter.Item(e.ColumnIndex, e.RowIndex).FormattedValueType IsNot GetType(System.String) Then Exit Sub
            ' Empty text is accepted, so clearing a value is always allowed.
            If e.FormattedValue = "" Then Exit Sub

            dr = FilterItemGet(rowIndex)
            ' Query-mode and product rows are not validated here.
            If dr Is Nothing OrElse dr.Category = FilterItemStyle.QueryMode OrElse dr.Category = FilterItemStyle.Product Then Exit Sub

            ' Text equal to the cell's current value is not checked again, so committing an
            ' unchanged cell raises no message.
            If dgvFilter(e.ColumnIndex, e.RowIndex).Value = e.FormattedValue Then Exit Sub

            ir = Nothing
            v = ""

            Select Case dr.Category

                Case FilterItemStyle.Superfield

                    ' For superfield and table rows only the Value1 column is checked. Edits in any other
                    ' column pass.
                    If col <> FilterWindowColumnIndex.Value1 Then Exit Sub
                    v = GetResolvedValue(e.FormattedValue)
                    If IsValidSuperfieldValue(dr.CodePath, v) Then Exit Sub

                    e.Cancel = True

                Case FilterItemStyle.Table

                    If col <> FilterWindowColumnIndex.Value1 Then Exit Sub
                    v = GetResolvedValue(e.FormattedValue)
                    If IsValidTableValue(dr.CodePath, v) Then Exit Sub

                    e.Cancel = True

                ' Unlike superfield and table rows, rows of every other category are validated in
                ' whichever column was edited.
                Case Else

                    v = GetResolvedValue(e.FormattedValue)
                    If IsValidFieldValue(dr.CodePath, v) Then Exit Sub

                    e.Cancel = True

            End Select

            ' The message shows the resolved value: if the typed text names a reference, the user
            ' sees the reference's value, not what they typed.
            If e.Cancel Then SafeMessage(Translate("@INVALID_GEN2", v))

        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' True when the reference provider returns an object for the given text.
    ''' </summary>
    Private Function ValueIsReference(ByVal value As String) As Boolean

        Return _referenceProvider._GetReference(value) IsNot Nothing

    End Function

    ''' <summary>
    ''' Returns the referenced value when the text names a known reference, and the text unchanged
    ''' otherwise. For example, text matching no reference comes back exactly as typed.
    ''' </summary>
    Private Function GetResolvedValue(ByVal value As String) As String

        Dim ir As CommonUIReference
        ir = _referenceProvider._GetReference(value)
        If ir Is Nothing Then Return value
        Return ir.Value

    End Function

    ''' <summary>
    ''' Shows the comment of the cell under the pointer as a tooltip, positioned relative to this
    ''' control, and hides it when the grid signals the tip should close.
    ''' </summary>
    Private Sub dgvFilter_ToolTipInfo(ByVal sender As Object, ByVal e As Agora.Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewCellToolTipEventArgs) Handles dgvFilter.ToolTipInfo

        Dim c As CommonDataGridViewMain.CommonDataGridViewCellCommentValue
        Dim p As Point

        If e.IsShow Then

            c = dgvFilter.Comment(e.ColumnIndex, e.RowIndex)

            c.ApplyToTooltip(_toolTip)
            With e.Location
                ' The tip is offset 15 pixels right of and 45 pixels below the reported location.
                p = New Point(.X + 15, e.Location.Y + 45)
            End With

            _toolTip.Show(c.Text, Me, p)

        Else

            _toolTip.Hide(Me)

        End If

    End Sub

#End Region

#Region "Output grid"

    ''' <summary>
    ''' Builds four lookup tables that map translated display labels to output extract types. The
    ''' numeric table offers all aggregations; the text-and-date table offers only count, min, max
    ''' and distinct count; the third offers only None; the hierarchy table lists level choices.
    ''' Because the keys are translated labels, two labels that translate to the same text make
    ''' `Dictionary.Add` throw an `ArgumentException`.
    ''' </summary>
    Private Sub InitialiseOutputData()

        _outputExtractTypesAggregationsNumeric = New Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
        ' None is stored as the extract type with value 0.
        _outputExtractTypesAggregationsNumeric.Add(Translate("@NONE"), 0)
        _outputExtractTypesAggregationsNumeric.Add(Translate("@SUM"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.Sum)
        _outputExtractTypesAggregationsNumeric.Add(Translate("@COUNT"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.Count)
        _outputExtractTypesAggregationsNumeric.Add(Translate("@AVERAGE"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.Average)
        _outputExtractTypesAggregationsNumeric.Add(Translate("@MIN"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.Min_)
        _outputExtractTypesAggregationsNumeric.Add(Translate("@MAX"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.Max_)
        _outputExtractTypesAggregationsNumeric.Add(Translate("@DISTINCT_SUM"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.SumDistinct)
        _outputExtractTypesAggregationsNumeric.Add(Translate("@DISTINCT_COUNT"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.DistinctCount)
        _outputExtractTypesAggregationsNumeric.Add(Translate("@DISTINCT_AVG"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.AverageDistinct)

        _outputExtractTypesAggregationsTextAndDates = New Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
        _outputExtractTypesAggregationsTextAndDates.Add(Translate("@NONE"), 0)
        _outputExtractTypesAggregationsTextAndDates.Add(Translate("@COUNT"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.Count)
        _outputExtractTypesAggregationsTextAndDates.Add(Translate("@MIN"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.Min_)
        _outputExtractTypesAggregationsTextAndDates.Add(Translate("@MAX"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.Max_)
        _outputExtractTypesAggregationsTextAndDates.Add(Translate("@DISTINCT_COUNT"), csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.DistinctCount)

        _outputExtractTypesNoAggregations = New Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
        _outputExtractTypesNoAggregations.Add(Translate("@NONE"), 0)

        _outputExtractTypesHierarchy = New Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
        ' The level entries are numbered 200 plus the level, e.g. "Level 3" maps to 203.
        _outputExtractTypesHierarchy.Add(Translate("@DRILLDOWN"), 400)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 1", 201)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 2", 202)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 3", 203)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 4", 204)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 5", 205)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 6", 206)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 7", 207)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 8", 208)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL") & " 9", 209)
        _outputExtractTypesHierarchy.Add(Translate("@LEVEL_ALL"), 299)
        _outputExtractTypesHierarchy.Add(Translate("@NODE_TERMINAL"), 399)

    End Sub

    ''' <summary>
    ''' Copies the sort index and mode of the query's output item at rowIndex into the stored output
    ''' item and into the cell in the Sort column. This assumes grid rows and OutputList items are in
    ''' the same order.
    ''' </summary>
    Private Sub SortValueChange(ByVal rowIndex As Integer, ByRef query As csDtoQueryItem)

        Dim item As qdOutputItem = Nothing
        item = OutputItemGet(rowIndex)
        ' The item is passed back through `OutputItemSet` after its Sort is changed, so the stored
        ' output item holds the engine's values.
        item.Sort.Index = query.OutputList.Item(rowIndex).SortIndex
        item.Sort.Mode = query.OutputList.Item(rowIndex).SortMode
        OutputItemSet(item, rowIndex)

        Dim d As CommonDataGridViewSortCell = dgvOutput(OutputWindowColumnIndex.Sort, rowIndex)
        d.SortData.Index = query.OutputList.Item(rowIndex).SortIndex
        d.SortData.Mode = query.OutputList.Item(rowIndex).SortMode
        d = Nothing
        ' Repaints the sort cell so the changed SortData is drawn; the column is given here by
        ' number, not by `OutputWindowColumnIndex.Sort`.
        dgvOutput.InvalidateCell(3, rowIndex)

    End Sub

    ''' <summary>
    ''' A new sort touches only the clicked row, so only that row is refreshed from the query the
    ''' engine has just changed.
    ''' </summary>
    Private Sub dgvOutput_SortNew(ByVal sender As Object, ByVal e As Agora.Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortEventArgs) Handles dgvOutput.SortNew

        Dim query As csDtoQueryItem = GetQueryItem()
        _agora.Fenteno.Query.OutputItemSortNew(query, e.RowIndex)
        SortValueChange(e.RowIndex, query)

    End Sub

    Private Sub dgvOutput_SortModeChanged(ByVal sender As Object, ByVal e As Agora.Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortEventArgs) Handles dgvOutput.SortModeChanged

        Dim query As csDtoQueryItem = GetQueryItem()
        _agora.Fenteno.Query.OutputItemSortModeChange(query, e.RowIndex)
        SortValueChange(e.RowIndex, query)

    End Sub

    ''' <summary>
    ''' Moving a sort changes the order of other sorted items too, so every row with a non-zero
    ''' SortIndex is refreshed. Rows with SortIndex 0 are skipped.
    ''' </summary>
    Private Sub dgvOutput_SortMoveNext(ByVal sender As Object, ByVal e As Agora.Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortEventArgs) Handles dgvOutput.SortMoveNext

        Dim query As csDtoQueryItem = GetQueryItem()
        _agora.Fenteno.Query.OutputItemSortMoveNext(query, e.RowIndex)
        For i As Integer = 0 To query.OutputList.Item.Length - 1
            If query.OutputList.Item(i).SortIndex <> 0 Then SortValueChange(i, query)
        Next

    End Sub

    ''' <summary>
    ''' Same refresh as for moving next: each row with a non-zero SortIndex is copied back from the
    ''' engine's result.
    ''' </summary>
    Private Sub dgvOutput_SortMovePrevious(ByVal sender As Object, ByVal e As Agora.Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortEventArgs) Handles dgvOutput.SortMovePrevious

        Dim query As csDtoQueryItem = GetQueryItem()
        _agora.Fenteno.Query.OutputItemSortMovePrevious(query, e.RowIndex)
        For i As Integer = 0 To query.OutputList.Item.Length - 1
            If query.OutputList.Item(i).SortIndex <> 0 Then SortValueChange(i, query)
        Next

    End Sub

    ''' <summary>
    ''' The cancelled row is refreshed explicitly through `i = e.RowIndex`, so its cell is redrawn
    ''' even if its SortIndex is now 0. The other sorted rows are refreshed as well.
    ''' </summary>
    Private Sub dgvOutput_SortCancelled(ByVal sender As Object, ByVal e As Agora.Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortEventArgs) Handles dgvOutput.SortCancelled

        Dim query As csDtoQueryItem = GetQueryItem()
        _agora.Fenteno.Query.OutputItemSortCancel(query, e.RowIndex)
        For i As Integer = 0 To query.OutputList.Item.Length - 1
            If query.OutputList.Item(i).SortIndex <> 0 Or i = e.RowIndex Then SortValueChange(i, query)
        Next

    End Sub

    ''' <summary>
    ''' Toolbar state follows the selection. The focus handlers below call the same method because
    ''' the add and remove buttons depend on focus.
    ''' </summary>
    Private Sub dgvOutput_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvOutput.SelectionChanged
        SynchroniseOptionsBar()
    End Sub

    ''' <summary>
    ''' Add is enabled only while the selection tree has focus, and remove only while the output
    ''' grid has focus. Top and Up are disabled when the selection starts at row 0. Down and Last
    ''' are disabled for an empty grid or when the selection ends on the last row. Example: with 5
    ''' rows and rows 2–4 selected, Top and Up are enabled, and Down and Last are disabled because
    ''' ToRowIndex 4 equals RowCount − 1.
    ''' </summary>
    Private Sub SynchroniseOptionsBar()

        tsbTableAdd.Enabled = tvSelection.Focused
        tsbTableRemove.Enabled = dgvOutput.Focused

        Dim r As CommonDataGridViewCellRange = dgvOutput.GetSelection()

        tsbNavigateTop.Enabled = r.FromRowIndex <> 0
        tsbNavigateUp.Enabled = r.FromRowIndex <> 0

        tsbNavigateDown.Enabled = dgvOutput.RowCount <> 0 And r.ToRowIndex <> dgvOutput.RowCount - 1
        tsbNavigateLast.Enabled = dgvOutput.RowCount <> 0 And r.ToRowIndex <> dgvOutput.RowCount - 1

    End Sub

    ''' <summary>
    ''' The Icon and Description columns are never listed, so they cannot be hidden here. The
    ''' ReverseSign column is listed under the sign-reverse label rather than its header.
    ''' </summary>
    Private Sub LookupColumnVisibility()

        Dim f As BasicLookupForm
        Dim item As ListViewItem
        Dim colText As String
        Dim w As WindowMetrics = Nothing

        f = New BasicLookupForm(_agora)

        ' Reopens the dialog with the size and position saved under "showHideColumns", if any.
        If _windowMetrics.TryGetValue("showHideColumns", w) Then f.WindowMetrics = w

        f.Text = Translate("@SHOWHIDE_COLS") & "..."
        f.lvItems.CheckBoxes = True
        f.lvItems.Columns.Clear()
        f.lvItems.Columns.Add(Translate("@COLUMNNAME"))

        item = Nothing
        colText = Nothing

        ' Columns that get blank text are left out of the list, so their visibility cannot be
        ' changed here.
        For i As Int32 = 0 To dgvOutput.ColumnCount - 1

            Select Case i
                Case OutputWindowColumnIndex.Icon, OutputWindowColumnIndex.Description
                    colText = ""
                Case OutputWindowColumnIndex.ReverseSign
                    colText = Translate("@SIGN_REVERSE")
                Case Else
                    colText = dgvOutput.Columns(i).HeaderText
            End Select

            If colText <> "" Then
                item = f.lvItems.Items.Add(colText)
                item.Checked = dgvOutput.Columns(i).Visible
                ' The Tag keeps the grid column index, so each checked state is applied back to
                ' the right column.
                item.Tag = i
            End If

        Next

        ' Cancelling discards both the check changes and the dialog's window metrics.
        f.ShowDialog()
        If f.Cancelled Then
            f.Dispose()
            Exit Sub
        End If

        For i As Int32 = 0 To f.lvItems.Items.Count - 1
            dgvOutput.Columns(CInt(f.lvItems.Items(i).Tag)).Visible = f.lvItems.Items(i).Checked
        Next

        ' Stores the dialog's metrics for the next opening, adding the key the first time and
        ' replacing it afterwards.
        If Not _windowMetrics.TryGetValue("showHideColumns", w) Then
            _windowMetrics.Add("showHideColumns", f.WindowMetrics())
        Else
            _windowMetrics("showHideColumns") = f.WindowMetrics()
        End If
        f.Dispose()


    End Sub

    ''' <summary>
    ''' A right-click outside the cells (column headers or empty grid area) opens the output context
    ''' menu, refreshed with no cell; right-clicks on cells return at once.
    ''' </summary>
    Private Sub dgvOutput_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgvOutput.MouseClick

        Dim hti As DataGridView.HitTestInfo

        If e.Button <> MouseButtons.Right Then Exit Sub

        hti = dgvOutput.HitTest(e.X, e.Y)
        If hti.Type = DataGridViewHitTestType.Cell Then Exit Sub

        SynchroniseOutputContextMenu(Nothing)

        _cmsOutput.Show(dgvOutput, e.X, e.Y)

    End Sub

#End Region

#Region "Selection box"

    ''' <summary>
    ''' The grid losing focus disables the remove button, so the toolbar is refreshed.
    ''' </summary>
    Private Sub dgvOutput_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvOutput.LostFocus
        SynchroniseOptionsBar()
    End Sub

    Private Sub tvSelection_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSelection.GotFocus
        SynchroniseOptionsBar()
    End Sub

    Private Sub tvSelection_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSelection.LostFocus
        SynchroniseOptionsBar()
    End Sub

#End Region

#Region "misc"

    ''' <summary>
    ''' Writes a Defaults element only when a product filter exists and its first value is not
    ''' empty. Each superfield becomes an element named after its key, holding v0 and v1. For
    ''' example, key Region with values A and B is written as
    ''' `&lt;Region&gt;&lt;v0&gt;A&lt;/v0&gt;&lt;v1&gt;B&lt;/v1&gt;&lt;/Region&gt;`. The table is
    ''' written only when its first value is not empty.
    ''' </summary>
    Private Sub PersistDefaults(ByVal w As XmlTextWriter)

        If _filterProduct Is Nothing Then Exit Sub
        If _filterProduct.Value(0) = "" Then Exit Sub

        'write defaults
        w.WriteStartElement("Defaults")

        'product
        w.WriteElementString("product", _filterProduct.CodePath)

        'superfields
        If _filterSuperFields IsNot Nothing Then
            ' A non-zero count converts to True, so an empty superfield dictionary writes no
            ' superField element.
            If _filterSuperFields.Count Then
                w.WriteStartElement("superField")
                Dim s As String
                For Each s In _filterSuperFields.Keys
                    w.WriteStartElement(s)
                    w.WriteElementString("v0", _filterSuperFields(s).Value(0))
                    w.WriteElementString("v1", _filterSuperFields(s).Value(1))
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End If
        End If

        'table
        If _filterTable IsNot Nothing Then
            If _filterTable.Value(0) <> "" Then
                w.WriteElementString("table", _filterTable.Value(0))
            End If
        End If

        'end write defaults
        w.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Reads forward from the Defaults start tag up to its end tag, rebuilding `_defaultSuperField`
    ''' from scratch. Inside superField, any element other than v0 and v1 starts a new entry that is
    ''' added when the element with that name closes. Superfield keys named product, superField,
    ''' table, v0 or v1 are therefore not read back as entries. A repeated key makes
    ''' `Dictionary.Add` throw.
    ''' </summary>
    Public Sub RestoreDefaults(ByVal r As XmlTextReader)

        Dim isSuperFields As Boolean = False
        Dim defaultSuperFieldX As String = ""
        Dim defaultSuperFieldV As String() = {"", ""}

        _defaultSuperField = New Dictionary(Of String, String())

        While r.Read

            Select Case r.NodeType
                Case XmlNodeType.Element
                    Select Case r.Name
                        Case "product"
                            _defaultProduct = r.ReadString
                        Case "superField"
                            isSuperFields = True
                        Case "v0"
                            If isSuperFields Then defaultSuperFieldV(0) = r.ReadString
                        Case "v1"
                            If isSuperFields Then defaultSuperFieldV(1) = r.ReadString
                        Case "table"
                            _defaultTable = r.ReadString
                        Case Else
                            If isSuperFields Then
                                defaultSuperFieldX = r.Name
                                defaultSuperFieldV = {"", ""}
                            End If
                    End Select
                Case XmlNodeType.EndElement
                    Select Case r.Name
                        Case defaultSuperFieldX
                            ' A copy of the two values is stored for the entry just closed.
                            _defaultSuperField.Add(defaultSuperFieldX, CType(defaultSuperFieldV.Clone(), String()))
                        Case "superField"
                            isSuperFields = False
                        Case "Defaults"
                            Exit While
                    End Select
            End Select

        End While

    End Sub

    ''' <summary>
    ''' Writes the control's layout under a root element at version 1. Restore relies on the element
    ''' names used here: WindowMetrics with key/Item pairs, OutputColumnVisibility, Splits with n1
    ''' and n2, Colour and Defaults.
    ''' </summary>
    Public Sub Persist(ByVal w As XmlTextWriter)

        w.WriteStartElement("QueryDefinitionControl")
        w.WriteAttributeString("version", "1")


        w.WriteStartElement("WindowMetrics")
        For Each k As String In _windowMetrics.Keys()
            w.WriteStartElement("Item")
            w.WriteElementString("key", k)
            ' Each metrics object writes itself right after its key; Restore reads the key and
            ' then builds the metrics from the reader at that point, so this order must stay.
            _windowMetrics(k).Persist(w)
            w.WriteEndElement()
        Next
        w.WriteEndElement()

        w.WriteStartElement("OutputColumnVisibility")
        Dim enumType As Type = GetType(OutputWindowColumnIndex)
        ' Writes one element per `OutputWindowColumnIndex` member, using the member value as the
        ' column index and the visibility as True or False. Restore maps the i-th name from
        ' `GetNames` to column i, so the two agree only while the members are numbered 0 upward
        ' without gaps.
        For Each a As Int32 In [Enum].GetValues(enumType)
            w.WriteElementString([Enum].GetName(enumType, a), dgvOutput.Columns(a).Visible())
        Next
        w.WriteEndElement()


        ' n1 holds the main splitter's distance and n2 the bottom splitter's distance.
        w.WriteStartElement("Splits")
        w.WriteElementString("n1", _
                        splMain.SplitterDistance.ToString())
        w.WriteElementString("n2", _
                        splBottom.SplitterDistance.ToString())
        w.WriteEndElement()

        w.WriteStartElement("Colour")
        _colours.Persist(w)
        w.WriteEndElement()

        ' Defaults is written inside the root so Restore sees it before the root end tag.
        PersistDefaults(w)

        w.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Applies saved layout in one forward pass, ending at the root end tag. Splitter distances and
    ''' column visibility are converted from the element text, so text that cannot be converted
    ''' throws. Window metrics are replaced wholesale when their section appears.
    ''' </summary>
    Public Sub Restore(ByVal r As XmlTextReader)

        Dim keyWindowMetrics As Boolean = False
        Dim keyColumnVisibility As Boolean = False
        Dim keySplits As Boolean = False

        Dim enumType As Type = Nothing
        Dim enumNames As String() = Nothing

        While r.Read()
            Select Case r.NodeType
                Case XmlNodeType.Element
                    Select Case r.Name

                        Case "QueryDefinitionControl"
                        ' Item elements only wrap a key and its metrics, so nothing is done on
                        ' them.
                        Case "Item"

                        Case "Splits"
                            keySplits = True
                        Case "n1"
                            If keySplits Then splMain.SplitterDistance = r.ReadString
                        Case "n2"
                            If keySplits Then splBottom.SplitterDistance = r.ReadString

                        Case "WindowMetrics"
                            keyWindowMetrics = True
                            _windowMetrics = New Dictionary(Of String, WindowMetrics)
                        Case "key"
                            ' Reads the key text and moves past its end tag, so the
                            ' `WindowMetrics` constructor starts on the metrics content that
                            ' follows.
                            If keyWindowMetrics Then _windowMetrics.Add(r.ReadElementString(), New WindowMetrics(r))

                        Case "OutputColumnVisibility"
                            keyColumnVisibility = True
                            enumType = GetType(OutputWindowColumnIndex)
                            enumNames = [Enum].GetNames(enumType)

                        Case "Colour"
                            ' The colour settings read their own content from the reader.
                            _colours.Restore(r)

                        Case "Defaults"
                            ' Reads through the end of the Defaults section, so this loop
                            ' continues after it.
                            RestoreDefaults(r)

                        Case Else
                            ' Column names are matched only inside OutputColumnVisibility; other
                            ' unknown elements are skipped.
                            If keyColumnVisibility Then
                                For i As Int32 = 0 To enumNames.Length - 1
                                    If r.Name = enumNames(i) Then dgvOutput.Columns(i).Visible = r.ReadElementString()
                                Next
                            End If

                    End Select

                Case XmlNodeType.EndElement
                    Select Case r.Name
                        ' Closing any flagged section clears all three flags.
                        Case "WindowMetrics", "OutputColumnVisibility", "Splits"
                            keyWindowMetrics = False
                            keyColumnVisibility = False
                            keySplits = False
                        Case "QueryDefinitionControl"
                            Exit While

                    End Select
            End Select
        End While

    End Sub

#End Region


End Class
