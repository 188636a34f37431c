' Handles the grid events of the query definition control. The output grid (dgvOutput) supports
' in-place edits, sort ordering, moving rows and adding or removing whole tables of fields. The
' filter grid (dgvFilter) supports lookups, a value visualiser and edits that can rebuild the
' query. Output edits are written back to the row's qdOutputItem from OutputItemGet, and
' OutputDisplay redraws the affected rows. Row moves rewrite the OutputList of the query from
' GetQueryItem in place, with grid row i matched to list entry i. Filter edits that change query
' mode, product, table or a superfield pass the query through ValidateAndClean and then
' QueryDisplay. The shared _ignoreEvents flag makes the change and click handlers return at once.
Imports Agora.Gateway
Imports Agora.Engine
Imports Agora.Common.Base
Imports Agora.Common.Base.CommonBase
Imports Agora.Common.UI.Controls
Imports Agora.Common.UI.Controls.CommonDataGridView
Imports Agora.Common.UI.Base

Partial Public Class QueryDefinitionControl
    Inherits UserControl


#Region "Form event handlers"

    ''' <summary>
    ''' Handles a right click in the output grid. If the clicked cell is not already selected, the
    ''' clicked cell becomes the current cell, so the context menu acts on what was clicked. A
    ''' single selected data cell in column 3 gets no menu. Otherwise SynchroniseOutputContextMenu
    ''' adjusts the menu to the selection before it is shown at the pointer. Exceptions end the
    ''' handler without any message.
    ''' </summary>
    Private Sub dgvOutput_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvOutput.CellMouseUp

        Dim selection As CommonDataGridViewCellRange
        Dim displayRectangle As Rectangle
        Dim offset As Point

        Try

            Select Case e.Button

                Case MouseButtons.Right

                    ' Make sure that the selection follows the right click, if not already part of selection.

                    If Not dgvOutput.Item(e.ColumnIndex, e.RowIndex).Selected Then
                        ' Moving the current cell makes the following GetSelection reflect the
                        ' right-clicked position instead of the earlier range.
                        dgvOutput.CurrentCell = dgvOutput.Item(e.ColumnIndex, e.RowIndex)
                    End If

                    ' Get currently selected cells.

                    selection = dgvOutput.GetSelection()

                    ' Row index -1 is the header row, so a header cell in column 3 still reaches
                    ' the menu. All three comparisons are evaluated because of And, but none has
                    ' side effects.
                    If (selection.CellCount = 1 And selection.FromColumnIndex = 3 And selection.FromRowIndex <> -1) Then
                        Exit Sub
                    End If

                    ' Show output contextmenu popup function list.

                    SynchroniseOutputContextMenu(selection)

                    ' e.X and e.Y are relative to the clicked cell, so the cell's display
                    ' rectangle origin is added to get grid client coordinates for Show. For
                    ' example, a cell at Left 120, Top 40 clicked at (15, 6) opens the menu at
                    ' (135, 46).
                    displayRectangle = dgvOutput.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                    offset = New Point(displayRectangle.Left + e.X, displayRectangle.Top + e.Y)

                    _cmsOutput.Show(dgvOutput, offset)

            End Select

        Catch

        End Try

    End Sub


    ''' <summary>
    ''' Copies the edited cell of one row back into that row's qdOutputItem, choosing the property
    ''' by column index. Columns 4, 7, 2, 5 and 3 are written, and column 6 is deliberately left
    ''' untouched here. Read-only cells are ignored. Any exception is logged as a warning rather
    ''' than raised.
    ''' </summary>
    Private Sub OutputValueChange(ByVal row As Integer, ByVal column As Integer)

        Dim outputItem As qdOutputItem
        Dim newStringValue As String
        Dim newExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE

        Dim newNumValue As Double

        Try

            ' Ignore if column is readonly.  Readonly can be forced by event or explicitly.

            If dgvOutput.Item(column, row).ReadOnly = True Then Exit Sub

            outputItem = OutputItemGet(row)
            newStringValue = dgvOutput.Item(column, row).Value

            ' An empty cell gives Nothing; turning it into "" lets Trim, StartsWith and the
            ' dictionary lookup below run on a real string.
            If newStringValue Is Nothing Then newStringValue = ""

            Select Case column

                Case 4
                    outputItem.NumberFormat = newStringValue.Trim

                Case 7
                    outputItem.DisplayName = newStringValue

                Case 2
                    ' The displayed text is the key into AvailableExtractTypes. Text that is not a
                    ' key falls back to ACT_VALUE, so the item always ends up with some extract
                    ' type.
                    If outputItem.AvailableExtractTypes.TryGetValue(newStringValue, newExtractType) Then
                        outputItem.ExtractType = newExtractType
                    Else
                        outputItem.ExtractType = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.ACT_VALUE
                    End If

                Case 5
                    ' Reads the cell's raw Value rather than the string copy, so the cell's own
                    ' value is converted into ReverseSign.
                    outputItem.ReverseSign = dgvOutput.Item(column, row).Value

                Case 6
                    ' Move out of select function to avoid overwriting

                Case 3

                    ' Scaling is accepted only as an operator followed by a number. "/1000" or
                    ' "*2.5" parse once the first character is stripped and are stored as the full
                    ' text. "1000" or "/abc" leave Scaling unchanged.
                    If newStringValue.StartsWith("/") Or newStringValue.StartsWith("*") Then
                        If Double.TryParse(newStringValue.Substring(1), newNumValue) Then outputItem.Scaling = newStringValue
                    End If

                    ' Move out of select function to avoid overwriting

            End Select

        Catch ex As Exception

            _agora.Debug.Warning(ex.Message)

        End Try


    End Sub


    Private Sub dgvOutput_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvOutput.CellValueChanged

        ' Check if programmatically changed, if so exit.

        If _ignoreEvents Then Exit Sub

        ' LOAD: Programmatically changed column names can cause event activation

        If e.ColumnIndex = -1 Then Exit Sub

        ' LOAD: Programmatically changed cell contents can cause event activation

        If e.RowIndex = -1 Then Exit Sub

        ' The row and column come from CurrentCell, not from e, so the changed cell is taken to be
        ' the current cell.
        OutputValueChange(dgvOutput.CurrentCell.RowIndex, dgvOutput.CurrentCell.ColumnIndex)

    End Sub

    ''' <summary>
    ''' Gives one output row a new sort position and renumbers the other sorted rows around it. Rows
    ''' with Sort.Index 0 are unsorted, and sortOpenList holds every row with a non-zero index.
    ''' Positions past count + 1, or equal to the present one, are stored directly, as is an append
    ''' at count + 1. Otherwise the row is removed from the ordered list, reinserted, and every row
    ''' gets its new 1-based position. For example, with A=1, B=2 and C=3, setting C to 1 gives
    ''' [A,B], then [C,A,B], so C=1, A=2 and B=3.
    ''' </summary>
    Private Sub OutputSortValueChange(ByVal row As Integer, ByVal value As String)

        Dim outputItem As qdOutputItem
        Dim outputItemloop As qdOutputItem
        Dim sortItem As qdSortItem
        Dim sortOpenList As List(Of qdOutputItem)
        Dim m As Integer

        Dim q As Integer
        Dim i As Integer

        outputItem = OutputItemGet(row)
        If outputItem Is Nothing Then Exit Sub

        sortItem = outputItem.ResolveSort(value)
        If sortItem Is Nothing Then Exit Sub

        outputItemloop = Nothing

        sortOpenList = New List(Of qdOutputItem)
        For q = 0 To dgvOutput.RowCount - 1
            outputItemloop = OutputItemGet(q)
            If outputItemloop.Sort.Index <> 0 Then sortOpenList.Add(outputItemloop)
        Next

        ' If new sort list position is the same as the current or bigger than list, exit sub.

        If (sortItem.Index > sortOpenList.Count + 1) Or (sortItem.Index = outputItem.Sort.Index) Then

            outputItem.Sort = sortItem
            Call OutputDisplay(outputItem, row)

            Exit Sub

        End If

        ' If new sort list position is equal to the end of the list

        If sortItem.Index = sortOpenList.Count + 1 Then

            ' Appending at count + 1 needs no shift of the other rows, so only this row is updated
            ' and redrawn.
            outputItem.Sort = sortItem
            Call OutputDisplay(outputItem, row)

            Exit Sub

        End If

        ' List.Sort uses the default comparer of qdOutputItem. The removal and insertion below
        ' then work by position in that order.
        sortOpenList.Sort()

        ' Remove from sortlist.

        If outputItem.Sort.Index <> 0 Then sortOpenList.RemoveAt(FindOutputItem(sortOpenList, outputItem.CodePath))

        ' Insert into sortlist.

        If sortItem.Index <> 0 Then
            ' Sort indexes are 1-based, so Index - 1 is the list position. Index count + 1,
            ' measured after the removal, means append at the end.
            If sortItem.Index = sortOpenList.Count + 1 Then
                sortOpenList.Add(outputItem)
            Else
                sortOpenList.Insert(sortItem.Index - 1, outputItem)
            End If
        End If

        ' Update the Outputlist with the new sort values.

        For i = 0 To dgvOutput.RowCount - 1
            outputItemloop = OutputItemGet(i)
            ' FindOutputItem gives -1 for rows not in the list, so m becomes 0. Those rows,
            ' including one whose sort was just cleared to 0, are reset to the unsorted index 0.
            ' Rows in the list get their 1-based position.
            m = FindOutputItem(sortOpenList, outputItemloop.CodePath) + 1
            If m <> -1 Then
                outputItemloop.Sort.Index = m
                Call Me.OutputDisplay(outputItemloop, i)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Linear search by CodePath, returning the first match's position or -1. CodePath is used as
    ''' the identity of an output item.
    ''' </summary>
    Private Function FindOutputItem(ByVal list As List(Of qdOutputItem), ByVal codePath As String) As Integer

        Dim i As Integer

        For i = 0 To list.Count - 1
            If list.Item(i).CodePath = codePath Then Return i
        Next

        Return -1

    End Function


    ''' <summary>
    ''' Moves the selected block so it starts at the first row.
    ''' </summary>
    Private Sub NavigateTop(ByVal selections As CommonDataGridViewCellRange)

        OutputItemMove(selections, 0)

    End Sub


    ''' <summary>
    ''' Moves the selected block so it ends at the last row.
    ''' </summary>
    Private Sub NavigateBottom(ByVal selections As CommonDataGridViewCellRange)

        OutputItemMove(selections, dgvOutput.RowCount - 1)

    End Sub


    ''' <summary>
    ''' On the top row this gives -1, which OutputItemMove ignores.
    ''' </summary>
    Private Sub NavigateUp(ByVal selections As CommonDataGridViewCellRange)

        OutputItemMove(selections, selections.FromRowIndex - 1)

    End Sub


    ''' <summary>
    ''' On the bottom row this gives RowCount, which OutputItemMove ignores.
    ''' </summary>
    Private Sub NavigateDown(ByVal selections As CommonDataGridViewCellRange)

        OutputItemMove(selections, selections.ToRowIndex + 1)

    End Sub


    ''' <summary>
    ''' Moves the contiguous selected block (rowCount rows from FromRowIndex) so it ends at
    ''' targetIndex when moving down, or starts there when moving up. The new order is built in
    ''' targetList, copied back into query.OutputList.Item and redrawn row by row, and the selection
    ''' follows the block. For example, with [A,B,C,D,E], selecting B..C and targeting 3 gives
    ''' [A],[D],[B,C],[E], which is A,D,B,C,E, with rows 2..3 selected.
    ''' </summary>
    Private Sub OutputItemMove(ByVal selections As CommonDataGridViewCellRange, ByVal targetIndex As Integer)

        Dim i As Integer
        Dim targetList As List(Of csDtoQueryOutputItem)
        Dim query As csDtoQueryItem
        Dim sourceIndex As Integer
        Dim rowCount As Integer

        query = GetQueryItem()

        sourceIndex = selections.FromRowIndex
        rowCount = selections.RowCount

        ' Check if start position equals the start of the list.

        If sourceIndex = targetIndex Then Exit Sub

        ' Check if the target lies outside the list.

        If targetIndex = -1 Then Exit Sub
        If targetIndex >= dgvOutput.RowCount Then Exit Sub

        ' The argument is only the initial capacity; the list starts empty and is filled by the
        ' four loops.
        targetList = New List(Of csDtoQueryOutputItem)(query.OutputList.Item.Length)

        ' Moving down: the rows between the block and the target, target included, shift up ahead
        ' of the block.
        If sourceIndex < targetIndex Then

            ' Adding lower unmovedrows

            For i = 0 To (sourceIndex - 1)
                targetList.Add(query.OutputList.Item(i))
            Next

            ' Adding row in between sourceIndex & targetIndex

            For i = (sourceIndex + rowCount) To targetIndex
                targetList.Add(query.OutputList.Item(i))
            Next

            ' Adding current row

            For i = sourceIndex To sourceIndex + rowCount - 1
                targetList.Add(query.OutputList.Item(i))
            Next

            ' Adding high unmoved row

            For i = targetIndex + 1 To query.OutputList.Item.Length - 1
                targetList.Add(query.OutputList.Item(i))
            Next

            ' The current cell is set first and the selection after it, so the block that ends
            ' highlighted is the moved range.
            dgvOutput.CurrentCell = dgvOutput.Item(selections.FromColumnIndex, targetIndex)
            dgvOutput.SetSelection(New CommonDataGridViewCellRange(selections.FromColumnIndex, targetIndex - rowCount + 1, selections.ToColumnIndex, targetIndex))

        Else

            ' Adding high unmovedrow

            For i = 0 To targetIndex - 1
                targetList.Add(query.OutputList.Item(i))
            Next

            ' Adding current row

            For i = sourceIndex To sourceIndex + rowCount - 1
                targetList.Add(query.OutputList.Item(i))
            Next

            ' Adding row in between sourceIndex & targetIndex

            For i = targetIndex To sourceIndex - 1
                targetList.Add(query.OutputList.Item(i))
            Next

            ' Adding lower unamoved row

            For i = sourceIndex + rowCount To query.OutputList.Item.Length - 1
                targetList.Add(query.OutputList.Item(i))
            Next

            dgvOutput.CurrentCell = dgvOutput.Item(selections.FromColumnIndex, targetIndex)
            dgvOutput.SetSelection(New CommonDataGridViewCellRange(selections.FromColumnIndex, targetIndex, selections.ToColumnIndex, targetIndex + rowCount - 1))

        End If

        ' Overwrites the existing array slot by slot, then redraws each row from a fresh
        ' qdOutputItem built from the reordered DTO.
        For i = 0 To targetList.Count - 1
            query.OutputList.Item(i) = targetList.Item(i)
            Call Me.OutputDisplay(ConvertOutputItemFromDtoToQd(targetList.Item(i)), i)
        Next

        dgvOutput.Focus()

    End Sub

    ''' <summary>
    ''' Builds a display item from a stored output DTO. It combines the DTO's own settings with
    ''' field details from GetFieldItem, which supply the description, the field item and the icon.
    ''' Some names differ between the two types: Alaise feeds DisplayName, Format feeds
    ''' NumberFormat, and ScalingOutsideAggregations feeds Scaling.
    ''' </summary>
    Private Function ConvertOutputItemFromDtoToQd(ByVal dtoOutputItem As csDtoQueryOutputItem) As qdOutputItem

        Dim fieldItem As csDtoFieldItem
        Dim outputItem As qdOutputItem

        outputItem = New qdOutputItem
        fieldItem = GetFieldItem(dtoOutputItem.CodePath)

        outputItem.ExtractType = dtoOutputItem.ExtractType
        outputItem.CodePath = dtoOutputItem.CodePath
        outputItem.Comment = dtoOutputItem.Comment
        outputItem.Description = fieldItem.DescriptionWithPath
        outputItem.DisplayName = dtoOutputItem.Alaise
        ' The field's data type picks an image key, and that key selects the icon from _icons.
        outputItem.Icon = _icons.Item(ConvertFieldItemDataTypeToImageKey(fieldItem.DataType))
        outputItem.FieldItem = fieldItem
        outputItem.Sort.Index = dtoOutputItem.SortIndex
        outputItem.Sort.Mode = dtoOutputItem.SortMode
        outputItem.ReverseSign = dtoOutputItem.ReverseSign
        outputItem.NumberFormat = dtoOutputItem.Format
        outputItem.SegmentOffset = dtoOutputItem.SegmentOffset
        outputItem.SegmentLength = dtoOutputItem.SegmentLength
        outputItem.ApplyFunction = dtoOutputItem.ApplyFunction
        outputItem.Tag = dtoOutputItem.Tag
        outputItem.Scaling = dtoOutputItem.ScalingOutsideAggregations

        Return outputItem

    End Function

    ''' <summary>
    ''' Each of the four navigation buttons passes the grid's current selection to its matching
    ''' Navigate method.
    ''' </summary>
    Private Sub tsbNavigateTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNavigateTop.Click

        NavigateTop(dgvOutput.GetSelection)

    End Sub


    Private Sub tsbNavigateUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNavigateUp.Click

        NavigateUp(dgvOutput.GetSelection)

    End Sub


    Private Sub tsbNavigateDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNavigateDown.Click

        NavigateDown(dgvOutput.GetSelection)

    End Sub


    Private Sub tsbNavigateLast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbNavigateLast.Click

        NavigateBottom(dgvOutput.GetSelection)

    End Sub


    Private Sub tsbTableAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbTableAdd.Click

        OutputTableAdd()

    End Sub


    ''' <summary>
    ''' Adds the fields of a tree branch to the output, based on the node selected in tvSelection. A
    ''' childless node with no parent is the top level, so the top-level list is fetched with
    ''' ListGet. A childless node with a parent is replaced by that parent. A node with children is
    ''' used as is. Every case except the top level expands the node and fetches its branch with
    ''' ListBranchGet. Clicking a field leaf under table node T therefore adds all of T's entries.
    ''' </summary>
    Private Sub OutputTableAdd()

        Dim result As csDtoQueryFeedBackList
        Dim treelist As csDtoTreeList
        Dim selection As TreeNode
        Dim query As csDtoQueryItem
        Dim resultFlag As Boolean

        Dim existingNode As TreeNode

        Try

            ' Check if there is a node selection otherwise exit.
            selection = tvSelection.SelectedNode
            If selection Is Nothing Then Exit Sub

            ' Initialise variables.

            treelist = New csDtoTreeList
            query = Nothing
            result = Nothing
            resultFlag = False
            existingNode = Nothing

            ' If node has no subnodes, retrieve the top level list with top level SMA flag, 
            ' otherwise get list with branch group flag on true.
            ' The flag resultFlag indicates to the retrieve of new treenodes if the original
            ' treenodes where the toplevel or not.  This is in order not to replaces
            ' these.

            If selection.Nodes.Count = 0 Then

                If selection.Parent Is Nothing Then
                    query = GetQueryItem()
                    result = _agora.Fenteno.Tree.ListGet(query, treelist)
                    resultFlag = True
                Else
                    ' Moving to the parent makes a leaf click add its whole branch instead of only
                    ' itself.
                    selection = selection.Parent
                End If

            End If

            ' If branch group flag is on true, expand clicked node.

            If resultFlag = False Then
                selection.Expand()

                query = GetQueryItem()
                ' The node's Name is the branch key sent to the tree service.
                result = _agora.Fenteno.Tree.ListBranchGet(query, selection.Name, treelist)

                existingNode = selection
            End If

            ' Check return value.

            If CheckFeedback(result) Then Exit Sub

            ' Process tree list.

            OutputTableAdd(query, treelist, existingNode)

        Catch ex As Exception

            _agora.Debug.Warning(ex.Message)

        End Try

    End Sub


    ''' <summary>
    ''' Collects the code paths of the entries in a fetched tree list and adds them to the output in
    ''' one OutputAdd call. FIELD, FIELD_AG, FIELD_ETS and FIELD_PAR entries are skipped, and every
    ''' other entry has its details fetched. A failed details call ends the method before OutputAdd,
    ''' so none of the collected paths are added. A null or empty list also adds nothing.
    ''' </summary>
    Private Sub OutputTableAdd(ByRef query As csDtoQueryItem, ByVal treelist As csDtoTreeList, ByVal parentNode As TreeNode)

        Dim i As Integer
        Dim stack As List(Of String)
        Dim fieldData As csDtoFieldItem

        If query Is Nothing Then Exit Sub
        If treelist Is Nothing Then Exit Sub
        If treelist.Item Is Nothing Then Exit Sub
        If treelist.Item.Length = 0 Then Exit Sub

        fieldData = Nothing
        stack = New List(Of String)

        For i = 0 To treelist.Item.Length - 1

            Select Case treelist.Item(i).Category
                Case csDtoTree.LS_TREE_NODE_CATEGORY.FIELD, _
                csDtoTree.LS_TREE_NODE_CATEGORY.FIELD_AG, _
                csDtoTree.LS_TREE_NODE_CATEGORY.FIELD_ETS, _
                csDtoTree.LS_TREE_NODE_CATEGORY.FIELD_PAR
                    ' Skip these categories.
                Case Else
                    ' Get the code path & add to a list.

                    If CheckFeedback(_agora.Fenteno.Query.FieldDetailsGet(query, treelist.Item(i).CodePath, fieldData)) Then Exit Sub
                    ' The path stored is the one returned in the field details, not the tree
                    ' entry's own CodePath.
                    stack.Add(fieldData.CodePath)
            End Select
        Next

        OutputAdd(stack.ToArray)

    End Sub


    Private Sub tsbTableRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbTableRemove.Click

        OutputTableRemove(dgvOutput.GetSelection)

    End Sub


    ''' <summary>
    ''' Removes every output row belonging to any table touched by the selection. First the distinct
    ''' table paths of the selected rows are gathered, then every grid row with one of those paths
    ''' is listed in ascending order and deleted. For example, selecting "/A/B/X" also removes
    ''' "/A/B/Y" but keeps "/A/C/Z".
    ''' </summary>
    Private Sub OutputTableRemove(ByVal selections As CommonDataGridViewCellRange)

        Dim tableStack As List(Of String)
        Dim DeleteList As List(Of Integer)
        Dim tableItem As String
        Dim ix1 As Integer
        Dim ix2 As Integer

        tableStack = New List(Of String)
        For ix1 = selections.FromRowIndex To selections.ToRowIndex
            tableItem = OutputItemTableGet(ix1)
            If Not tableStack.Contains(tableItem) Then tableStack.Add(tableItem)
        Next

        DeleteList = New List(Of Integer)
        For ix2 = 0 To dgvOutput.RowCount - 1
            tableItem = OutputItemTableGet(ix2)
            If tableStack.Contains(tableItem) Then DeleteList.Add(ix2)
        Next

        OutputDelete(DeleteList)

    End Sub


    ''' <summary>
    ''' Returns the table path of a row's field by dropping the last CodePath segment and rejoining
    ''' the rest with a leading "/". For example, "/A/B/C" splits into "", "A", "B", "C", is cut to
    ''' "", "A", "B" and gives "/A/B". Empty segments are skipped, and a path without "/" gives "".
    ''' </summary>
    Private Function OutputItemTableGet(ByVal row As Integer) As String

        Dim ix As Integer
        Dim item As qdOutputItem
        Dim chunk() As String
        Dim resultSB As System.Text.StringBuilder

        item = OutputItemGet(row)
        chunk = item.CodePath.Split("/"c)
        Array.Resize(chunk, chunk.Length - 1)
        resultSB = New System.Text.StringBuilder
        For ix = 0 To chunk.Length - 1
            If Not chunk(ix) = "" Then
                resultSB.Append("/")
                resultSB.Append(chunk(ix))
            End If
        Next

        Return resultSB.ToString

    End Function

#Region "Selection grid event handlers"

    ''' <summary>
    ''' The lookup opens from the Lookup column only when that cell shows an image button.
    ''' </summary>
    Private Sub dgvFilter_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFilter.CellClick

        ' Check if programmatically changed, if so exit.

        If _ignoreEvents Then Exit Sub

        ' Check if correct column.

        If e.ColumnIndex <> FilterWindowColumnIndex.Lookup Then Exit Sub

        ' Check if correct cell type.

        If Not TypeOf dgvFilter.Item(e.ColumnIndex, e.RowIndex) Is CommonDataGridViewImageButtonCell Then Exit Sub

        FilterLookup(e.RowIndex)

    End Sub


    Private Sub dgvFilter_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFilter.CellDoubleClick

        ' Check if programmatically changed, if so exit.

        If _ignoreEvents Then Exit Sub

        ' LOAD: Programmatically changed column names can cause event activation

        If e.ColumnIndex = -1 Then Exit Sub

        ' LOAD: Programmatically changed cell contents can cause event activation

        If e.RowIndex = -1 Then Exit Sub

        ' Double-clicking the Description column opens the same lookup; the Resolved column opens
        ' the value in the visualiser, and only when the cell is not empty.
        Select Case e.ColumnIndex

            Case FilterWindowColumnIndex.Description

                FilterLookup(e.RowIndex)

            Case FilterWindowColumnIndex.Resolved

                ' Only the Resolved column needs a value; an empty cell opens nothing.
                If dgvFilter.CurrentCell.Value = "" Then Exit Select

                Dim filterItem As qdFilterItem
                Dim VisualForm As VisualiserForm
                Dim metrics As WindowMetrics = Nothing

                filterItem = FilterItemGet(e.RowIndex)
                If filterItem Is Nothing Then Exit Sub

                VisualForm = New VisualiserForm

                ' Window metrics saved under "visualiser" from an earlier opening are applied
                ' before the form is shown.
                If _windowMetrics.TryGetValue("visualiser", metrics) Then VisualForm.WindowMetrics = metrics

                ' A single value fills one text box and hides the split panel. A range fills From
                ' and To from Value(0) and Value(1).
                If filterItem.IsSingleValue Then

                    VisualForm.txtValue.Text = filterItem.Value(0)
                    VisualForm.splMain.Visible = False

                Else

                    VisualForm.txtValueFrom.Text = filterItem.Value(0)
                    VisualForm.txtValueTo.Text = filterItem.Value(1)

                End If

                ' ShowDialog blocks until the form closes, so the metrics read next are the ones
                ' the user left. They are then stored by replacing or adding the "visualiser"
                ' entry.
                VisualForm.ShowDialog()

                If _windowMetrics.TryGetValue("visualiser", metrics) Then
                    _windowMetrics("visualiser") = VisualForm.WindowMetrics
                Else
                    _windowMetrics.Add("visualiser", VisualForm.WindowMetrics)
                End If

        End Select

    End Sub


    ''' <summary>
    ''' Query mode, product, table, superfield and table modifier changes rebuild the query; all
    ''' other rows go through FilterValueChange. For query mode and product rows only the Value1 column
    ''' reacts; edits to other columns do nothing.
    ''' </summary>
    Private Sub dgvFilter_CellValueChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFilter.CellValueChanged

        Dim column As Integer
        Dim filterItem As qdFilterItem
        Dim row As Integer
        Dim resultList As csDtoQueryFeedBackList
        Dim query1 As csDtoQueryItem
        Dim query2 As csDtoQueryItem
        Dim min As Integer
        Dim tvfOld As String
        Dim tvfNew As String
        Dim resultItem As csDtoQueryFeedBackList
        Dim filterIndex As Integer
        Dim changeTrace As Boolean
        Dim query3 As csDtoQueryItem
        Dim resultItem3 As csDtoQueryFeedBackList

        Try

            ' Check if programmatically changed, if so exit.

            If _ignoreEvents Then Exit Sub

            ' LOAD: Programmatically changed column names can cause event activation

            row = e.RowIndex
            column = e.ColumnIndex
            If row = -1 Then Exit Sub

            ' LOAD: Programmatically changed cell contents can cause event activation

            If column = -1 Then Exit Sub

            ' Get filteritem

            filterItem = FilterItemGet(row)
            If filterItem Is Nothing Then Exit Sub

            Select Case filterItem.Category

                Case FilterItemStyle.QueryMode

                    If column = FilterWindowColumnIndex.Value1 Then

                        ' _queryModes maps the displayed text to the mode's code path.
                        filterItem.CodePath = _queryModes.Item(dgvFilter.Item(column, row).Value)

                        query1 = GetQueryItem()
                        ' Only the first feedback item is examined. If it reports removed fields,
                        ' filters or subfields, the tree is cleared and the cleaned query is shown
                        ' without going through CheckFeedback. Other feedback goes to
                        ' CheckFeedback, which can end the handler.
                        resultList = _agora.Fenteno.Query.ValidateAndClean(query1)

                        If resultList.Item IsNot Nothing Then

                            Select Case resultList.Item(0).Category
                                Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FIELD_REMOVED, _
                                csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_REMOVED, _
                                csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SUB_FIELDS_REMOVED
                                    SelectionTreeClearAll()
                                    QueryDisplay(query1, True, True, False)
                                    Exit Sub
                            End Select

                            If CheckFeedback(resultList) Then Exit Sub

                        End If

                        QueryDisplay(query1, True, True, False)
                        Exit Sub

                    End If


                Case FilterItemStyle.Product

                    If column = FilterWindowColumnIndex.Value1 Then

                        ' _products maps the displayed text to the product code, which is matched
                        ' against _productList by Code below.
                        filterItem.CodePath = _products.Item(dgvFilter.Item(column, row).Value)

                        For min = 0 To _productList.Item.Length - 1
                            If filterItem.CodePath = _productList.Item(min).Code Then
                                _productCurrent = _productList.Item(min)

                                If _productList.Item(min).Branding.IconSmall Is Nothing Then
                                    filterItem.Icon = _icons.Item("database")
                                Else
                                    ' Image.FromStream needs its stream open while the image is in
                                    ' use. The nested Using blocks therefore dispose the stream
                                    ' and bitmap only after the resized icon has been made.
                                    Using iconStream As New System.IO.MemoryStream(_productCurrent.Branding.IconSmall)
                                        Using iconSource As Bitmap = CType(Image.FromStream(iconStream), Bitmap)
                                            filterItem.Icon = ConvertBitmapToIcon(ResizeBitmap(iconSource, 16, 16))
                                        End Using
                                    End Using
                                End If

                                ' The cell comment becomes a tooltip string with the product
                                ' version.
                                filterItem.Comments = New CommonDataGridViewMain.CommonDataGridViewCellCommentValue(Translate("@VERSION"), _productList.Item(min).Version, ToolTipIcon.Info).ToString

                                Exit For
                            End If
                        Next

                        _filterProduct = filterItem
                        query2 = GetQueryItem()

                        ' Adjust query for product change.

                        query2.TableCode = ""

                        ClearSuperFields(query2)
                        If query2.OutputList IsNot Nothing Then
                            query2.OutputList.Clear()
                        End If

                        SelectionTreeClearAll()

                        Call QueryDisplay(query2, True, True, False)

                        Exit Sub

                    End If


                    ' Implicit assumption: chagning superfield does not effect the values

                Case FilterItemStyle.Superfield, FilterItemStyle.TableModifier

                    ' An emptied superfield or modifier is handled as an ordinary filter value
                    ' change.
                    If dgvFilter.CurrentCell.Value = "" Then

                        FilterValueChange(dgvFilter.CurrentCell.RowIndex, dgvFilter.CurrentCell.ColumnIndex)

                    Else

                        ' Check for change among values.

                        query3 = GetQueryItem()
                        ' filterIndex locates this filter in query3 by code path for the reference
                        ' lookup below.
                        filterIndex = query3.FindFilterItem(filterItem.CodePath)

                        ' The resolved value is saved before the update, so changeTrace can show
                        ' whether it actually changed.
                        tvfOld = filterItem.ResolvedValue(0)
                        tvfNew = filterItem.Value(0)

                        Call FilterItemReferenceSet(filterItem, 0, dgvFilter.CurrentCell.Value)

                        If FilterItemReferenceSet(filterItem, query3, filterIndex) Then
                            ' Clone gives the filter item its own copy of the array rather than
                            ' sharing the query's array. Otherwise Array.Resize keeps the existing
                            ' values in a two-element array.
                            filterItem.Value = CType(query3.FilterList.Item(filterIndex).Value.Clone, String())
                        Else
                            Array.Resize(filterItem.Value, 2)
                        End If

                        ' changeTrace becomes the first and fourth arguments of QueryDisplay,
                        ' whereas the mode, product and table paths pass True, True, False.
                        changeTrace = filterItem.ResolvedValue(0) <> tvfOld

                        ' Validate, if error move user to item.

                        resultItem3 = _agora.Fenteno.Query.ValidateAndClean(query3)

                        If resultItem3.Item IsNot Nothing Then
                            Select Case resultItem3.Item(0).Category
                                Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FIELD_REMOVED, _
                                csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_REMOVED, _
                                csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SUB_FIELDS_REMOVED
                                    SelectionTreeClearAll()
                                    QueryDisplay(query3, True, True, False)
                                    Exit Sub
                            End Select

                            If CheckFeedback(resultItem3) Then Exit Sub
                        End If

                        ' Act on change.

                        Call QueryDisplay(query3, changeTrace, False, changeTrace)

                    End If

                    Exit Sub

                Case FilterItemStyle.Table

                    If dgvFilter.CurrentCell.Value = "" Then

                        FilterValueChange(dgvFilter.CurrentCell.RowIndex, dgvFilter.CurrentCell.ColumnIndex)

                    Else

                        ' Text that resolves through _referenceProvider is refused for a table
                        ' row; a translated message is shown and the query is left as is.
                        If _referenceProvider._GetReference(dgvFilter.CurrentCell.Value) IsNot Nothing Then

                            SafeMessage(Translate("@FLD_CELLREFNOT", "@TABLE"))

                        Else
                            query2 = GetQueryItem()
                            query2.TableCode = dgvFilter.CurrentCell.Value

                            Dim table As New csDtoTableItem
                            ' Exit Select leaves the handler when the table details cannot be
                            ' fetched, and the filter item is left unchanged.
                            If CheckFeedback(_agora.Fenteno.Table.DetailsGet(query2, table)) Then Exit Select

                            ' The internal code identifies the table, while Value(1) holds the
                            ' displayed text. For example, end-user code "T1" with description
                            ' "Orders" gives "T1 / Orders".
                            filterItem.CodePath = table.CodeInternal
                            filterItem.Value(0) = table.CodeEndUser
                            filterItem.Value(1) = table.CodeEndUser & " / " & table.Description

                            filterItem.Comments = New CommonDataGridViewMain.CommonDataGridViewCellCommentValue(Translate("@DESCRIPTION"), table.DecriptionExtended, ToolTipIcon.Info).ToString

                            ' Same handling as for query mode: a first feedback item reporting
                            ' removals clears the tree and redisplays the query, and other
                            ' feedback goes to CheckFeedback.
                            resultItem = _agora.Fenteno.Query.ValidateAndClean(query2)
                            If resultItem.Item IsNot Nothing Then

                                Select Case resultItem.Item(0).Category
                                    Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FIELD_REMOVED, _
                                    csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_REMOVED, _
                                    csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SUB_FIELDS_REMOVED
                                        SelectionTreeClearAll()
                                        QueryDisplay(query2, True, True, False)
                                        Exit Sub
                                End Select

                                If CheckFeedback(resultItem) Then Exit Sub

                            End If

                            QueryDisplay(query2, True, True, False)

                        End If

                    End If

                Case Else

                    ' Every other filter category is handled by FilterValueChange, using the
                    ' current cell's position.
                    FilterValueChange(dgvFilter.CurrentCell.RowIndex, dgvFilter.CurrentCell.ColumnIndex)

            End Select

        Catch ex As Exception

            ' Exceptions from any branch are logged as warnings, and the grid keeps whatever was
            ' shown before.
            _agora.Debug.Warning(ex.Message)

        End Try

    End Sub

#End Region

#End Region

#Region "Form variable declarations"

#End Region


End Class
