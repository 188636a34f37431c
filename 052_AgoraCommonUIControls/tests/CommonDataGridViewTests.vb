Imports Agora.Common.UI.Controls
Imports Agora.Common.UI.Controls.CommonDataGridViewMain

' The grid and label controls of 052 on a shown form (under Xvfb).
<TestFixture>
Public Class CommonDataGridViewTests

  ''' <summary>
  ''' Opens the grid's protected mouse and selection handlers so tests can drive the sort cell and
  ''' selection without real input.
  ''' </summary>
  Private Class TestGrid
    Inherits CommonDataGridView
    ''' <summary>
    ''' Enter and move come before the click because the sort cell's layout marks the part under the
    ''' mouse only while the mouse is over the cell, using its last known location.
    ''' </summary>
    Public Sub ClickCell(column As Integer, row As Integer, location As Point)
      OnCellMouseEnter(New DataGridViewCellEventArgs(column, row))
      OnCellMouseMove(New DataGridViewCellMouseEventArgs(column, row, location.X, location.Y, New MouseEventArgs(MouseButtons.None, 0, location.X, location.Y, 0)))
      OnCellMouseClick(New DataGridViewCellMouseEventArgs(column, row, location.X, location.Y, New MouseEventArgs(MouseButtons.Left, 1, location.X, location.Y, 0)))
    End Sub
    Public Sub SelectionChangedByUser()
      OnSelectionChanged(EventArgs.Empty)
    End Sub
  End Class

  Private _form As Form
  Private _grid As TestGrid

  <SetUp>
  Public Sub ShowGrid()
    _form = New Form With {.Width = 600, .Height = 400}
    ' Two header rows at a fixed 40 pixels; with AutoGenerateColumns off, only the three columns
    ' added below exist.
    _grid = New TestGrid With {.Dock = DockStyle.Fill, .ColumnHeaderRowCount = 2, .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing, .ColumnHeadersHeight = 40, .AutoGenerateColumns = False}
    _form.Controls.Add(_grid)
    For i As Integer = 0 To 2
      _grid.Columns.Add(New CommonDataGridViewColumn With {.Name = "c" & i, .Width = 120})
    Next
    ' Four rows, so that row 3 lies outside the selection rectangle used in the tests.
    _grid.Rows.Add(4)
    _form.Show()
    ' Lets the shown form lay out the grid, so display rectangles and painting use real sizes.
    Application.DoEvents()
  End Sub

  <TearDown>
  Public Sub CloseGrid()
    _form.Close()
    _form.Dispose()
  End Sub

  <Test>
  Public Sub GridShowsMultiRowHeadersSortGlyphsAndKeepsItsSelection()
    Dim column As CommonDataGridViewColumn = DirectCast(_grid.Columns(0), CommonDataGridViewColumn)
    ' The first line goes to header row 0, and the remaining lines are joined with " - " into row
    ' 1, as the next two asserts check.
    column.HeaderText = "Sales" & vbLf & "Q1" & vbLf & "Europe"
    Assert.That(column.HeaderText(0), [Is].EqualTo("Sales"))
    Assert.That(column.HeaderText(1), [Is].EqualTo("Q1 - Europe"))
    Assert.That(_grid.ImagesSortNormal(CommonDataGridViewSortMode.Ascending).Width, [Is].EqualTo(16))
    Assert.That(_grid.ImagesSortSelected(CommonDataGridViewSortMode.Descending), [Is].Not.Null)

    ' From column 0, row 1 to column 1, row 2: four cells, so (1, 2) is inside and (2, 2) is
    ' outside.
    _grid.SetSelection(New CommonDataGridViewCellRange(0, 1, 1, 2))
    Dim cr As CommonDataGridViewCellRange = _grid.GetSelection()
    Assert.That({cr.FromColumnIndex, cr.FromRowIndex, cr.ToColumnIndex, cr.ToRowIndex}, [Is].EqualTo({0, 1, 1, 2}))
    Assert.That(_grid(1, 2).Selected, [Is].True)
    Assert.That(_grid(2, 2).Selected, [Is].False)

    ' Only checks that painting the headers and glyphs completes without an exception.
    Using bmp As New Bitmap(_grid.Width, _grid.Height)
      _grid.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
    End Using
  End Sub

  <Test>
  Public Sub ANonRectangularSelectionGoesBackToTheLastRectangle()
    _grid.SetSelection(New CommonDataGridViewCellRange(0, 1, 1, 2))
    ' a click that adds a cell outside the rectangle (Mono raises no event for Selected itself)
    _grid(2, 3).Selected = True
    _grid.SelectionChangedByUser()
    Assert.That(_grid(2, 3).Selected, [Is].False)
    Assert.That(_grid(1, 2).Selected, [Is].True)
  End Sub

  <Test>
  Public Sub ACommentWithAHashOrBraceReadsBackWhole()
    ' The round trip through ToString must keep the braces and the hash as literal text.
    Dim text As String = New CommonDataGridViewCellCommentValue("Note {1}", "Item #5", ToolTipIcon.Warning).ToString
    Dim back As New CommonDataGridViewCellCommentValue(text)
    Assert.That({back.HeaderText, back.Text}, [Is].EqualTo({"Note {1}", "Item #5"}))
    Assert.That(back.Icon, [Is].EqualTo(ToolTipIcon.Warning))
  End Sub

  <Test>
  Public Sub SortCellRaisesNewThenCancelFromItsCheckBoxAndModeFromItsImage()
    Dim cell As New CommonDataGridViewSortCell(_grid)
    _grid(1, 0) = cell
    Dim raised As New List(Of String)
    AddHandler _grid.SortNew, Sub(s, e) raised.Add("new " & e.ColumnIndex)
    AddHandler _grid.SortCancelled, Sub(s, e) raised.Add("cancel " & e.ColumnIndex)
    AddHandler _grid.SortModeChanged, Sub(s, e) raised.Add("mode " & e.ColumnIndex)
    _grid.CurrentCell = cell
    Dim bounds As Rectangle = _grid.GetCellDisplayRectangle(1, 0, True)
    ' x = 5 falls inside the check box, which spans 3 to 16.
    Dim checkBox As New Point(5, bounds.Height \ 2)

    _grid.ClickCell(1, 0, checkBox)
    ' With sort data set, the second check box click cancels instead of starting a new sort.
    cell.SortData = New CommonDataGridViewSortValue(1, CommonDataGridViewSortMode.Descending)
    _grid.ClickCell(1, 0, checkBox)
    ' check box (3 + 13) + 3: the sort image starts at 19
    _grid.ClickCell(1, 0, New Point(22, bounds.Height \ 2))
    ' A click near the right edge lands past the parts and must raise nothing, since only three
    ' events are expected.
    _grid.ClickCell(1, 0, New Point(bounds.Width - 3, bounds.Height \ 2))

    Assert.That(raised, [Is].EqualTo({"new 1", "cancel 1", "mode 1"}))
    ' The formatted value is the sort data instance itself, not a copy.
    Assert.That(cell.FormattedValue, [Is].SameAs(cell.SortData))
  End Sub

  <Test>
  Public Sub GradientLabelPaintsTopToBottomGradient()
    ' With empty text, only the gradient is painted, so rows 1 and 38 should differ in colour.
    Dim label As New CommonLabelGradient With {.Text = "", .Dock = DockStyle.Top, .Height = 40}
    _form.Controls.Add(label)
    Application.DoEvents()
    Using bmp As New Bitmap(label.Width, label.Height)
      label.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
      Assert.That(bmp.GetPixel(5, 38).ToArgb(), [Is].Not.EqualTo(bmp.GetPixel(5, 1).ToArgb()))
    End Using
  End Sub

End Class
