' Handles keyboard editing and drag-and-drop between three views of a query definition: the field
' selection tree (tvSelection), the filter grid (dgvFilter) and the output grid (dgvOutput). Each
' ItemDrag handler wraps its source in a qdDragDropItem and calls DoDragDrop. The DragEnter
' handlers choose the effect, and the DragDrop handlers dispatch on Source to add, move or delete
' query items through _agora.Fenteno.Query. Each drop writes its own Destination into the shared
' item in a Finally block, so the starting handler can read it once DoDragDrop returns. Tree
' branches load lazily by replacing a ".." placeholder child, and sort cells dragged with a
' floating _dragImage swap sort settings between output rows.
Imports System.Collections.Generic
Imports Agora.Engine
Imports Agora.Common.UI.Controls
Imports Agora.Common.UI.Controls.Extensions
Imports Agora.Common
Imports Agora.Gateway

Partial Public Class QueryDefinitionControl
    Inherits System.Windows.Forms.UserControl

#Region "Filters"
    ''' <summary>
    ''' Delete either clears one value cell or removes filter rows. Shift+Insert or Ctrl+V pastes
    ''' the clipboard text into the current cell. Every exception is swallowed, so if the clipboard
    ''' holds no text the Replace call fails and the handler ends with nothing changed.
    ''' </summary>
    Private Sub dgvFilters_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvFilter.KeyDown
        Try
            ' F2 is left entirely to the grid and gets no handling here.
            If e.KeyCode = Keys.F2 Then Exit Sub
            If e.KeyCode = Keys.Delete Then
                If dgvFilter.SelectedCells.Count = 0 Then Exit Sub
                Dim cr As CommonDataGridViewCellRange = dgvFilter.GetSelection
                If cr Is Nothing Then Exit Sub
                ' A single Value1 or Value2 cell is cleared rather than deleted. Any other
                ' selection deletes the selected filter rows.
                If cr.CellCount = 1 AndAlso (cr.FromColumnIndex = FilterWindowColumnIndex.Value1 Or cr.FromColumnIndex = FilterWindowColumnIndex.Value2) Then
                    ' A read-only value cell is left as it is, and the key press then does
                    ' nothing.
                    If Not dgvFilter(cr.FromColumnIndex, cr.FromRowIndex).ReadOnly Then
                        dgvFilter(cr.FromColumnIndex, cr.FromRowIndex).Value = ""
                        ' The cleared cell is reported through the same FilterValueChange call
                        ' that the paste branch uses.
                        FilterValueChange(cr.FromRowIndex, cr.FromColumnIndex)
                    End If
                Else
                    ' Covers multi-cell selections and single cells outside Value1/Value2.
                    ' FilterDelete removes only rows of Normal category.
                    FilterDelete(cr)
                End If
            ElseIf (e.Shift And e.KeyCode = Keys.Insert) Or _
                    (e.Control And e.KeyCode = Keys.V) Then
                If Not dgvFilter.CurrentCell.ReadOnly Then
                    Dim item As qdFilterItem = FilterItemGet(dgvFilter.CurrentCell.RowIndex)
                    Dim cv As String = Clipboard.GetData(DataFormats.StringFormat)
                    ' Both line-break characters are removed, so multi-line text is joined into
                    ' one line, e.g. "a" CR LF "b" becomes "ab".
                    cv = cv.Replace(vbCr, "")
                    cv = cv.Replace(vbLf, "")
                    dgvFilter.CurrentCell.Value = cv
                    FilterValueChange(dgvFilter.CurrentCell.RowIndex, dgvFilter.CurrentCell.ColumnIndex)
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Asks the engine for the details of codePath within the current query. A CheckFeedback result
    ''' of True is treated as failure and gives Nothing, and an exception is logged and also gives
    ''' Nothing. Callers pass the result straight into a drag item or FilterAddByDropItem.
    ''' </summary>
    Private Function GetFieldItem(ByVal codePath As String) As csDtoFieldItem
        Try
            Dim qdo As csDtoQueryItem = GetQueryItem()
            Dim fdo As New csDtoFieldItem
            ' fdo is passed to FieldDetailsGet and returned as the result.
            If CommonUIBase.CheckFeedback(_agora.Fenteno.Query.FieldDetailsGet(qdo, codePath, fdo)) Then Return Nothing
            Return fdo
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
        Return Nothing
    End Function

#End Region

#Region "Selection List"
''' <summary>
''' Drops are re-enabled after the clear, and the output grid is emptied together with the tree.
''' </summary>
Private Sub SelectionTreeClearAll()
        Try
            Me.tvSelection.Nodes.Clear()
            Me.tvSelection.AllowDrop = True
            OutputClearAll()
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Nodes are keyed by code path, and Find searches every level. If the first search misses, the
    ''' ancestor branches are loaded and expanded and the search runs once more. Nothing is returned
    ''' when the path is still absent or loading throws.
    ''' </summary>
    Public Function SelectionTreeGetNode(ByVal codePath As String) As TreeNode
        Try
            Dim nodes() As TreeNode = tvSelection.Nodes.Find(codePath, True)
            ' A non-zero Length counts as True.
            If nodes.Length Then Return nodes(0)
            SelectionTreeEnsureLoaded(codePath, True)
            nodes = tvSelection.Nodes.Find(codePath, True)
            If nodes.Length Then Return nodes(0)
            Return Nothing
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads every unloaded ancestor branch of codePath from the nearest loaded root down to its
    ''' parent. Example "/A/B/C": the prefixes found are "/A" and "/A/B", reversed to ["/A/B",
    ''' "/A"]. If "/A" is the root at index 1, then j=1 loads "/A" and steps into its child "/A/B",
    ''' and j=0 loads "/A/B". The target itself is not loaded. A node with no children makes
    ''' node.Nodes(0) throw, and the exception goes to the caller.
    ''' </summary>
    Private Sub SelectionTreeEnsureLoaded(ByVal codePath As String, ByVal isExpand As Boolean)
        ' Searching starts at 1 so that a leading "/" is not taken as a split point.
        Dim index As Integer = codePath.IndexOf("/", 1)
        Dim node As TreeNode
        Dim treeList As New List(Of String)
        While index <> -1
            treeList.Add(codePath.Substring(0, index))
            index = codePath.IndexOf("/", index + 1)
        End While
        If treeList.Count = 0 Then Exit Sub
        ' After reversing, index 0 holds the deepest prefix, which is the direct parent of
        ' codePath.
        treeList.Reverse()
        node = Nothing
        Dim j As Integer
        For index = 0 To treeList.Count - 1
            ' Nodes(key) looks only at top-level nodes, so this loop finds which prefix is a root.
            node = tvSelection.Nodes(treeList(index))
            If Not (node Is Nothing) Then Exit For
        Next
        If node Is Nothing Then Exit Sub
        For j = index To 0 Step -1
            ' A first child named ".." marks a branch that has not been fetched yet. It is removed
            ' before the real children are filled in from ListBranchGet.
            If node.Nodes(0).Text = ".." Then
                node.Nodes(0).Remove()
                Dim qdo As csDtoQueryItem = GetQueryItem()
                Dim dtl As New csDtoTreeList
                If CommonUIBase.CheckFeedback(_agora.Fenteno.Tree.ListBranchGet(qdo, node.Name, dtl)) Then Exit Sub
                SelectionTreeDisplayTreeDetails(dtl, node)
            End If
            If isExpand Then node.Expand()
            If j Then   'j = 0 then handled above (where isExpand applies)
                ' Nodes(key) searches only direct children, which is why each level is loaded
                ' before the walk moves down.
                node = node.Nodes(treeList(j - 1))
                If node Is Nothing Then Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps lblLineWiper as a full-width strip over the bottom 2 pixels of the toolstrip.
    ''' </summary>
    Private Sub tsOptions_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsOptions.Resize
        lblLineWiper.Top = tsOptions.Top + tsOptions.Height - 2
        lblLineWiper.Left = 0
        lblLineWiper.Width = tsOptions.Width
    End Sub


    ''' <summary>
    ''' Only a left-button drag starts a drop. The node is selected before dragging because
    ''' dgvOutput_DragDrop reads tvSelection.SelectedNode to choose between adding one field and
    ''' adding the whole table.
    ''' </summary>
    Private Sub tvSelection_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvSelection.ItemDrag
        Try
            If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
            Dim dditem As New qdDragDropItem
            Dim tn As TreeNode = e.Item
            dditem.Source = DragDropSource.Selection
            dditem.FieldItem = GetFieldItem(tn.Name)
            tvSelection.SelectedNode = tn
            Me.DoDragDrop(dditem, DragDropEffects.Move)
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub
#End Region

#Region "Drag/Drop"
    ''' <summary>
    ''' The item carries the dragged row range, and drop targets walk FromRowIndex to ToRowIndex
    ''' inclusive.
    ''' </summary>
    Private Sub dgvFilter_ItemDrag(ByVal sender As Object, ByVal e As Agora.Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewItemDragEventArgs) Handles dgvFilter.ItemDrag
        Try
            If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
            Dim dditem As New qdDragDropItem
            dditem.Source = DragDropSource.Filter
            dditem.CellRange = e.Item
            Me.DoDragDrop(dditem, DragDropEffects.Move)
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub

    Private Sub dgvOutput_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvOutput.GotFocus
        SynchroniseOptionsBar()
    End Sub


    ''' <summary>
    ''' A single sorted Sort cell is dragged with a floating image that shows the sort-mode icon and
    ''' text, and that path returns without looking at Destination. Any other drag is plain.
    ''' DoDragDrop blocks until the drop or cancel, and if the drop landed on dgvOutput itself
    ''' (Destination set in its DragDrop Finally), e.CancelSelect is set.
    ''' </summary>
    Private Sub dgvOutput_ItemDrag(ByVal sender As Object, ByVal e As Agora.Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewItemDragEventArgs) Handles dgvOutput.ItemDrag
        Try
            If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
            Dim dditem As New qdDragDropItem
            dditem.Source = DragDropSource.Output
            dditem.CellRange = e.Item
            If (dgvOutput.SelectedCells.Count = 1) And TypeOf dgvOutput.SelectedCells(0) Is Common.UI.Controls.CommonDataGridViewSortCell Then
                Dim sortValue As Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortValue = DirectCast(DirectCast(dgvOutput.SelectedCells(0), Common.UI.Controls.CommonDataGridViewSortCell).FormattedValue, Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortValue)
                ' A sort index of 0 is the unsorted state, the same value that Delete resets a
                ' sort cell to.
                If sortValue.Index <> 0 Then
                    _dragImage.Clear()
                    Dim bmp As Image = Nothing
                    ' The icon is added only when ImagesSortNormal holds one for this sort mode.
                    ' The text is always added.
                    If dgvOutput.ImagesSortNormal.TryGetValue(sortValue.Mode, bmp) Then
                        _dragImage.Add(bmp)
                    End If
                    _dragImage.Add(sortValue.FormattedText)
                    _dragImage.Show()
                    DoDragDrop(dditem, DragDropEffects.Move)
                    _dragImage.Hide()
                    Exit Sub
                End If
            End If
            Me.DoDragDrop(dditem, DragDropEffects.Move)
            If dditem.Destination = DragDropSource.Output Then e.CancelSelect = True
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub
#End Region


#Region "Drag/Drop effect testing"
    'Test accepting the drag.
    Private Sub tvSelection_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvSelection.DragEnter
        ' The tree accepts drops from the filter and output grids, but not from itself. A drop
        ' there deletes the dragged rows.
        Try
            Dim dditem As qdDragDropItem = DirectCast(e.Data.GetData(New qdDragDropItem().GetType.FullName), qdDragDropItem)
            If dditem.Source <> DragDropSource.Selection Then
                e.Effect = DragDropEffects.Move
            Else
                e.Effect = DragDropEffects.None
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The filter grid accepts a Move from every source, including its own rows, which
    ''' dgvFilters_DragDrop ignores.
    ''' </summary>
    Private Sub dgvFilters_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgvFilter.DragEnter
        Try
            Dim dditem As qdDragDropItem = DirectCast(e.Data.GetData(New qdDragDropItem().GetType.FullName), qdDragDropItem)
            e.Effect = DragDropEffects.Move
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The output grid accepts a Move from every source. A drag from its own rows reorders them.
    ''' </summary>
    Private Sub dgvOutput_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgvOutput.DragEnter
        Try
            Dim dditem As qdDragDropItem = DirectCast(e.Data.GetData(New qdDragDropItem().GetType.FullName), qdDragDropItem)
            e.Effect = DragDropEffects.Move
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Dropping filter or output rows on the tree removes them from the query. Destination is
    ''' recorded even when the delete throws.
    ''' </summary>
    Private Sub tvSelection_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvSelection.DragDrop
        If e.Effect = DragDropEffects.None Then Exit Sub
        Dim dditem As qdDragDropItem = DirectCast(e.Data.GetData(New qdDragDropItem().GetType.FullName), qdDragDropItem)
        Try
            Select Case dditem.Source
                Case DragDropSource.Filter
                    FilterDelete(dditem.CellRange)
                Case DragDropSource.Output
                    OutputDelete(dditem.CellRange)
            End Select
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        Finally
            dditem.Destination = DragDropSource.Selection
        End Try
    End Sub

    Private Sub dgvFilters_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgvFilter.DragDrop
        ' Nothing is done when DragEnter left the effect at None.
        If e.Effect = DragDropEffects.None Then Exit Sub
        Dim dditem As qdDragDropItem = DirectCast(e.Data.GetData(New qdDragDropItem().GetType.FullName), qdDragDropItem)
        Try
            ' A tree drag adds one filter for its field. An output drag adds one filter per
            ' dragged output row, looking up each row's field by code path. A filter-to-filter
            ' drop changes nothing.
            Select Case dditem.Source
                Case DragDropSource.Selection
                    FilterAddByDropItem(dditem.FieldItem)
                Case DragDropSource.Output
                    Dim fi As csDtoFieldItem = Nothing
                    Dim oi As qdOutputItem = Nothing
                    ' The row range is inclusive: rows 2 to 4 give three filters.
                    For i As Integer = dditem.CellRange.FromRowIndex To dditem.CellRange.ToRowIndex
                        oi = OutputItemGet(i)
                        fi = GetFieldItem(oi.CodePath)
                        FilterAddByDropItem(fi)
                    Next
                Case DragDropSource.Filter
            End Select
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        Finally
            dditem.Destination = DragDropSource.Filter
        End Try
    End Sub

    Private Sub dgvOutput_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles dgvOutput.DragDrop
        If e.Effect = DragDropEffects.None Then Exit Sub
        Dim dditem As qdDragDropItem = DirectCast(e.Data.GetData(New qdDragDropItem().GetType.FullName), qdDragDropItem)
        Try
            Dim oi As qdOutputItem = Nothing
            Select Case dditem.Source
                Case DragDropSource.Selection
                    'If any parent nodes are selectable, drop the whole table.
                    If tvSelection.SelectedNode.Nodes.Count = 0 Then
                        ' A leaf node adds only its own field's code path.
                        OutputAdd(dditem.FieldItem.CodePath)
                    Else
                        OutputTableAdd()
                    End If
                Case DragDropSource.Output
                    oi = New qdOutputItem
                    ' e.X and e.Y are screen coordinates and are turned into grid client
                    ' coordinates for the hit test. Headers and other non-cell areas cancel the
                    ' drop, and empty space below the rows counts as a drop on the last row.
                    Dim hti As DataGridView.HitTestInfo = dgvOutput.HitTest(dgvOutput.PointToClient(New Point(e.X, e.Y)).X, dgvOutput.PointToClient(New Point(e.X, e.Y)).Y)
                    If (hti.Type <> DataGridViewHitTestType.Cell) And (hti.Type <> DataGridViewHitTestType.None) Then Exit Sub
                    If hti.Type = DataGridViewHitTestType.None Then
                        ' With 5 rows, a drop on empty space moves the range to row index 4.
                        OutputItemMove(dditem.CellRange, dgvOutput.RowCount - 1)
                    Else
                        OutputItemMove(dditem.CellRange, hti.RowIndex)
                    End If
                Case DragDropSource.Filter
                    Dim hti As DataGridView.HitTestInfo = dgvOutput.HitTest(dgvOutput.PointToClient(New Point(e.X, e.Y)).X, dgvOutput.PointToClient(New Point(e.X, e.Y)).Y)
                    If (hti.Type <> DataGridViewHitTestType.Cell) And (hti.Type <> DataGridViewHitTestType.None) Then Exit Sub
                    Dim fi As qdFilterItem = Nothing
                    Dim codePathList As New List(Of String)
                    ' Structural filter categories (Product, QueryMode, Superfield, Table,
                    ' TableModifier) have no output column and are skipped. Only field filters
                    ' become output rows.
                    For i As Integer = dditem.CellRange.FromRowIndex To dditem.CellRange.ToRowIndex
                        fi = FilterItemGet(i)
                        Select Case fi.Category
                            Case FilterItemStyle.Product, FilterItemStyle.QueryMode, FilterItemStyle.Superfield, FilterItemStyle.Table, FilterItemStyle.TableModifier
                            Case Else
                                codePathList.Add(fi.CodePath)
                        End Select
                    Next
                    ' The range below takes the new rows to be the last codePathList.Count rows in
                    ' column 1. Example: 3 rows plus 2 added gives RowCount 5 and rows 3 to 4,
                    ' which are then moved to the drop row.
                    OutputAdd(codePathList.ToArray())
                    ' When no field filters were dragged, nothing was added and no move is made.
                    If codePathList.Count Then
                        Dim cr As New CommonDataGridViewCellRange(1, dgvOutput.RowCount - codePathList.Count, _
                                                                  1, dgvOutput.RowCount - 1)
                        If hti.Type = DataGridViewHitTestType.None Then
                            OutputItemMove(cr, dgvOutput.RowCount - 1)
                        Else
                            OutputItemMove(cr, hti.RowIndex)
                        End If
                    End If
            End Select
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        Finally
            dditem.Destination = DragDropSource.Output
        End Try
    End Sub

    ''' <summary>
    ''' Places the floating image up and to the left of the cursor by 80% of its width and 90% of
    ''' its height, then converts to this control's client coordinates. Example: with a 100x20 image
    ''' and the cursor at screen (500,300), the image goes to screen (420,282). The effect is forced
    ''' to Move whenever Move is the allowed effect.
    ''' </summary>
    Private Sub _DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs)
        _dragImage.Location = Me.PointToClient(New Point(e.X - CInt(_dragImage.Width * 0.8), e.Y - CInt(_dragImage.Height * 0.9)))
        If e.AllowedEffect = DragDropEffects.Move Then e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' The floating image lies under the cursor, so a sort drag can be dropped onto the image
    ''' instead of the grid. This handler hides the image and checks whether the screen point falls
    ''' over dgvOutput and on a Sort cell in a different row. If it does, the sort settings of the
    ''' dragged row and the target row are moved or swapped.
    ''' </summary>
    Private Sub _dragImage_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles _dragImage.DragDrop
        If e.Effect = DragDropEffects.None Then Exit Sub
        Try
            If Not (TypeOf sender Is CommonDragImage) Then Exit Sub
            DirectCast(sender, CommonDragImage).Hide()
            Dim mousePoint As New Point(e.X, e.Y)
            ' The grid's bounds are built in screen coordinates to match e.X and e.Y.
            Dim dgvRectangle As New Rectangle(Me.dgvOutput.PointToScreen(New Point(0, 0)), New Size(Me.dgvOutput.Size.Width, Me.dgvOutput.Size.Height))
            If dgvRectangle.Contains(mousePoint) Then
                mousePoint = Me.dgvOutput.PointToClient(mousePoint)
                Dim hti As DataGridView.HitTestInfo = dgvOutput.HitTest(mousePoint.X, mousePoint.Y)
                If hti.Type <> DataGridViewHitTestType.Cell Then Exit Sub
                If hti.ColumnIndex <> OutputWindowColumnIndex.Sort Then Exit Sub
                Dim sortCell As Common.UI.Controls.CommonDataGridViewSortCell = DirectCast(dgvOutput(hti.ColumnIndex, hti.RowIndex), Common.UI.Controls.CommonDataGridViewSortCell)
                Dim dditem As qdDragDropItem = DirectCast(e.Data.GetData(New qdDragDropItem().GetType.FullName), qdDragDropItem)
                ' Dropping a sort cell onto its own row changes nothing.
                If dditem.CellRange.FromRowIndex = hti.RowIndex Then Exit Sub
                Dim qdi As csDtoQueryItem = GetQueryItem()
                ' An unsorted target takes the source's index and mode, and the source's index
                ' drops to 0 while its mode stays. Example: row 2 is index 1 ascending and row 4
                ' is 0, so row 4 becomes 1 ascending and row 2 becomes 0. If row 4 had index 2,
                ' the rows would swap to 1 and 2.
                If qdi.OutputList.Item(hti.RowIndex).SortIndex = 0 Then
                    qdi.OutputList.Item(hti.RowIndex).SortIndex = qdi.OutputList.Item(dditem.CellRange.FromRowIndex).SortIndex
                    qdi.OutputList.Item(hti.RowIndex).SortMode = qdi.OutputList.Item(dditem.CellRange.FromRowIndex).SortMode
                    SortValueChange(hti.RowIndex, qdi)
                    qdi.OutputList.Item(dditem.CellRange.FromRowIndex).SortIndex = 0
                    SortValueChange(dditem.CellRange.FromRowIndex, qdi)
                Else
                    Dim oldIndex As Integer = qdi.OutputList.Item(hti.RowIndex).SortIndex
                    Dim oldMode As csDtoQuery.LS_QUERY_OUTPUT_SORT = qdi.OutputList.Item(hti.RowIndex).SortMode
                    qdi.OutputList.Item(hti.RowIndex).SortIndex = qdi.OutputList.Item(dditem.CellRange.FromRowIndex).SortIndex
                    qdi.OutputList.Item(hti.RowIndex).SortMode = qdi.OutputList.Item(dditem.CellRange.FromRowIndex).SortMode
                    SortValueChange(hti.RowIndex, qdi)
                    qdi.OutputList.Item(dditem.CellRange.FromRowIndex).SortIndex = oldIndex
                    qdi.OutputList.Item(dditem.CellRange.FromRowIndex).SortMode = oldMode
                    SortValueChange(dditem.CellRange.FromRowIndex, qdi)
                End If

            End If
        Catch
        End Try
    End Sub
#End Region

#Region "Delete"
    ''' <summary>
    ''' Delete on one editable cell clears only that cell's setting and redraws the row. Any other
    ''' selection deletes the selected output rows. A paste fills DisplayName, Sort or NumberFormat
    ''' from clipboard text with line breaks removed, and other columns ignore it.
    ''' </summary>
    Private Sub dgvOutput_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgvOutput.KeyDown
        Try
            If e.KeyCode = Keys.Delete Then
                Dim cr As CommonDataGridViewCellRange = dgvOutput.GetSelection
                If cr Is Nothing Then Exit Sub
                ' A single read-only cell fails this test and falls through to OutputDelete, which
                ' removes its whole row.
                If cr.CellCount = 1 AndAlso Not dgvOutput.CurrentCell.ReadOnly Then
                    Dim oi As qdOutputItem = OutputItemGet(dgvOutput.CurrentCell.RowIndex)
                    Select Case dgvOutput.CurrentCell.ColumnIndex
                        Case OutputWindowColumnIndex.DisplayName  'Label
                            oi.DisplayName = ""
                        Case OutputWindowColumnIndex.NumberFormat
                            oi.NumberFormat = ""
                        Case OutputWindowColumnIndex.Scaling
                            oi.Scaling = ""
                        Case OutputWindowColumnIndex.Sort
                            ' The sort is reset by sending "0" through the same path as a typed
                            ' sort value, and then the row's Sort item is replaced with a new one.
                            OutputSortValueChange(dgvOutput.CurrentCell.RowIndex, "0")
                            oi.Sort = New qdSortItem
                    End Select
                    OutputDisplay(oi, dgvOutput.CurrentCell.RowIndex)
                    Exit Sub
                End If
                OutputDelete(cr)
            ElseIf (e.Shift And e.KeyCode = Keys.Insert) Or _
                    (e.Control And e.KeyCode = Keys.V) Then
                If Not dgvOutput.CurrentCell.ReadOnly Then
                    Dim item As qdOutputItem = OutputItemGet(dgvOutput.CurrentCell.RowIndex)
                    Dim cv As String = Clipboard.GetData(DataFormats.StringFormat)
                    cv = cv.Replace(vbCr, "")
                    cv = cv.Replace(vbLf, "")
                    Select Case dgvOutput.CurrentCell.ColumnIndex
                        Case OutputWindowColumnIndex.DisplayName  'Display name
                            item.DisplayName = cv
                        Case OutputWindowColumnIndex.Sort
                            OutputSortValueChange(dgvOutput.CurrentCell.RowIndex, cv)
                        Case OutputWindowColumnIndex.NumberFormat
                            ' A number format shown as a combo box ignores a paste, so only
                            ' free-text format cells take one.
                            If TypeOf dgvOutput.CurrentCell Is DataGridViewComboBoxCell Then Exit Sub
                            item.NumberFormat = cv
                        ' The ReverseSign and Scaling columns and all unlisted columns ignore a paste.
                        Case OutputWindowColumnIndex.ReverseSign, OutputWindowColumnIndex.Scaling
                            Exit Sub
                        Case Else
                            Exit Sub
                    End Select
                    OutputDisplay(item, dgvOutput.CurrentCell.RowIndex)
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' All the listed rows are deleted by index in a single engine call. On failure nothing is
    ''' redrawn, and on success the whole query is redisplayed.
    ''' </summary>
    Private Sub OutputDelete(ByVal rowIndexes As List(Of Integer))
        Dim qdo As csDtoQueryItem = GetQueryItem()
        If CommonUIBase.CheckFeedback(_agora.Fenteno.Query.OutputItemDelete(qdo, rowIndexes.ToArray)) Then Exit Sub
        QueryDisplay(qdo, False, False, False)
    End Sub

    ''' <summary>
    ''' The inclusive range is expanded into row indexes, e.g. rows 2 to 4 become {2, 3, 4}.
    ''' </summary>
    Private Sub OutputDelete(ByVal cr As CommonDataGridViewCellRange)
        Dim codePaths As List(Of Integer) = New List(Of Integer)
        For i As Integer = cr.FromRowIndex To cr.ToRowIndex
            codePaths.Add(i)
        Next
        OutputDelete(codePaths)
    End Sub

    ''' <summary>
    ''' Rows are walked from last to first, and only Normal filters are removed, so structural rows
    ''' in the range stay. A filter that cannot be found, or a delete that fails, stops the walk,
    ''' and the filters already deleted stay deleted.
    ''' </summary>
    Private Sub FilterDelete(ByVal cr As CommonDataGridViewCellRange)
        Dim qdo As csDtoQueryItem = GetQueryItem()
        Dim fi As qdFilterItem
        Dim index As Integer
        For i As Integer = cr.ToRowIndex To cr.FromRowIndex Step -1
            fi = FilterItemGet(i)
            If fi.Category = FilterItemStyle.Normal Then
                ' The code path and MultipleNumber together pick out one of several filters on the
                ' same field.
                index = qdo.FindFilterItem(fi.CodePath, fi.MultipleNumber)
                If index = -1 Then
                    Exit For    'Disregard error message
                End If
                If CommonUIBase.CheckFeedback(_agora.Fenteno.Query.FilterItemDelete(qdo, index)) Then
                    Exit For
                End If
            End If
        Next
        ' The query is redisplayed even when the loop stopped early.
        QueryDisplay(qdo, False, False, False)
    End Sub
#End Region


End Class
