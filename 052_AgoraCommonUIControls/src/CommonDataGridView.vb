Option Explicit On
Option Strict On

Imports Agora.Common.Base

Public Class CommonDataGridView

  Inherits DataGridView

#Region "  DGV events and delegates  "

  Public Event ItemDrag(ByVal sender As Object, ByVal e As CommonDataGridViewItemDragEventArgs)
  Public Event SortNew(ByVal sender As Object, ByVal e As CommonDataGridViewSortEventArgs)
  Public Event SortMoveNext(ByVal sender As Object, ByVal e As CommonDataGridViewSortEventArgs)
  Public Event SortMovePrevious(ByVal sender As Object, ByVal e As CommonDataGridViewSortEventArgs)
  Public Event SortCancelled(ByVal sender As Object, ByVal e As CommonDataGridViewSortEventArgs)
  Public Event SortModeChanged(ByVal sender As Object, ByVal e As CommonDataGridViewSortEventArgs)
  Public Event ToolTipInfo(ByVal sender As Object, ByVal e As CommonDataGridViewCellToolTipEventArgs)

#End Region

#Region "  Enumerations  "

#End Region

#Region "  Private Variables  "

  ''' <summary>
  ''' This is the re-entrancy guard. While it is set, the overrides that check it skip their own
  ''' handling.
  ''' </summary>
  Dim _ignoreEvents As Boolean

  Dim _selectionAccuracy As Integer

  Private _allowDrag As Boolean

  ''' <summary>
  ''' These hold the last rectangular selection and current cell, used for rolling back.
  ''' </summary>
  Private _lastAcceptedSelection As CommonDataGridViewCellRange
  Private _lastAcceptedCurrentCell As CommonDataGridViewCellRange

  Private _columnHeaderRowCount As Integer
  Private _imagesSortNormal As Dictionary(Of CommonDataGridViewSortMode, Image)
  Private _imagesSortSelected As Dictionary(Of CommonDataGridViewSortMode, Image)

  Private _selectedBackColour As Color
  Private _selectedBackColourNoFocus As Color

  ''' <summary>
  ''' This carries a newly typed combo box value from OnCellValidating to OnCellValidated.
  ''' </summary>
  Private _validatedValueCommonComboBoxCell As String

  Private _isInitialised As Boolean

#End Region

  ''' <summary>
  ''' The shared UI resources must be initialised before the sort icons are read from them.
  ''' </summary>
  Public Sub New()

    ' The default tolerance is 5 pixels from a selection border.
    _selectionAccuracy = 5
    _columnHeaderRowCount = 1
    _imagesSortNormal = New Dictionary(Of CommonDataGridViewSortMode, Image)
    _imagesSortSelected = New Dictionary(Of CommonDataGridViewSortMode, Image)
    _validatedValueCommonComboBoxCell = ""

    ' Ensure images are initialised!
    CommonUiBase.Initialise()

    _imagesSortNormal.Add(CommonDataGridViewSortMode.Ascending, _
        CommonBase.Resources.GetIcon(CommonUiBase.Icons, "sort ascending", CommonIconStyle.Xp16).ToBitmap)
    _imagesSortNormal.Add(CommonDataGridViewSortMode.Descending, _
        CommonBase.Resources.GetIcon(CommonUiBase.Icons, "sort descending", CommonIconStyle.Xp16).ToBitmap)
    _imagesSortSelected.Add(CommonDataGridViewSortMode.Ascending, _
        CommonBase.Resources.GetIcon(CommonUiBase.Icons, "sort ascending selected", CommonIconStyle.Xp16).ToBitmap)
    _imagesSortSelected.Add(CommonDataGridViewSortMode.Descending, _
        CommonBase.Resources.GetIcon(CommonUiBase.Icons, "sort descending selected", CommonIconStyle.Xp16).ToBitmap)

  End Sub

  Public Sub Initialise()
    If _isInitialised Then Exit Sub
    ' The flag is set before the calls because both of them exit early when it is False. It is
    ' reset on failure so that a later call can retry.
    Try
      _isInitialised = True
      UpdateColourDetails()
      SelectionColourUpdate(Me.Focused)
    Catch
      _isInitialised = False
    End Try
  End Sub

#Region "  Properties  "

  Public Property AllowDrag() As Boolean
    Get
      Return _allowDrag
    End Get
    Set(ByVal value As Boolean)
      _allowDrag = value
    End Set
  End Property

  Public Property ColumnHeaderRowCount() As Integer
    Get
      Return _columnHeaderRowCount
    End Get
    Set(value As Integer)
      ' Zero or negative values fall back to one header row.
      If value > 0 Then
        _columnHeaderRowCount = value
      Else
        _columnHeaderRowCount = 1
      End If
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  <System.ComponentModel.Browsable(False)> _
  Public Property ImagesSortSelected() As Dictionary(Of CommonDataGridViewSortMode, Image)
    Get
      Return _imagesSortSelected
    End Get
    Set(ByVal value As Dictionary(Of CommonDataGridViewSortMode, Image))
      ' Nothing is ignored, so the dictionary is never Nothing.
      If value Is Nothing Then
        Exit Property
      End If
      _imagesSortSelected = value
    End Set
  End Property

  <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden)> _
  <System.ComponentModel.Browsable(False)> _
  Public Property ImagesSortNormal() As Dictionary(Of CommonDataGridViewSortMode, Image)
    Get
      Return _imagesSortNormal
    End Get
    Set(ByVal value As Dictionary(Of CommonDataGridViewSortMode, Image))
      ' Nothing is ignored, so the dictionary is never Nothing.
      If value Is Nothing Then
        Exit Property
      End If
      _imagesSortNormal = value
    End Set
  End Property

#End Region

#Region "  Public Properties  "

#End Region

#Region "  Overidden DGV procedures  "

  Protected Overrides Sub OnColumnAdded(e As DataGridViewColumnEventArgs)
    If TypeOf e.Column Is CommonDataGridViewColumn Then
      DirectCast(e.Column, CommonDataGridViewColumn).Initialise()
    End If
    MyBase.OnColumnAdded(e)
  End Sub

  Protected Overrides Sub OnCellValueChanged(e As _
                                             DataGridViewCellEventArgs)

    ' Nested value changes made while a header refresh is running return before the base call, so
    ' no CellValueChanged event is raised for them.
    If _ignoreEvents Then
      Return
    End If

    Try
      _ignoreEvents = True
      ' Row index -1 is the column header cell. Only header changes trigger a refresh of the
      ' column's header text.
      If e.RowIndex = -1 Then
        If TypeOf Columns(e.ColumnIndex) Is CommonDataGridViewColumn Then
          DirectCast(Columns(e.ColumnIndex), CommonDataGridViewColumn).RefreshHeaderText()
        End If
      End If
    Catch
    Finally
      _ignoreEvents = False
    End Try

    MyBase.OnCellValueChanged(e)

  End Sub

  Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
    MyBase.OnCellFormatting(e)
  End Sub

  Protected Overrides Sub OnCellPainting(ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs)

    MyBase.OnCellPainting(e)

    ' Are we painting a column header
    If e.RowIndex = -1 And Not e.ColumnIndex = -1 Then

      If Not Me.ColumnHeadersVisible Then
        Return
      End If

      If _columnHeaderRowCount = 1 Then
        Return
      End If

      e.PaintBackground(e.ClipBounds, False)

      Dim rect As Rectangle = e.CellBounds

      Dim cellPartLeft As Integer = rect.Left
      ' Each header row gets an equal share of the header height. For example, a height of 60 with
      ' 3 rows gives 20 pixels per row.
      Dim cellPartHeight As Single = CSng(Me.ColumnHeadersHeight) / CSng(_columnHeaderRowCount)

      Dim headerInList As List(Of String) = Nothing

      Dim rectangleHeaderF As RectangleF

      Dim headerFormat As StringFormat = New StringFormat(StringFormatFlags.NoWrap)
      headerFormat.Trimming = StringTrimming.EllipsisCharacter

      Dim hasText As Boolean = False

      If TypeOf Me.Columns(e.ColumnIndex) Is IMultipleRowColumnHeader Then

        ' Get access to common data grid view multiple row column header stuff
        Dim multipleRowColumnHeader As IMultipleRowColumnHeader = _
          DirectCast(Me.Columns(e.ColumnIndex), IMultipleRowColumnHeader)

        ' The list must contain at least ColumnHeaderRowCount entries, because one is drawn per
        ' header row.
        headerInList = multipleRowColumnHeader.InternalHeaderList

        ' Columns of 10 pixels or narrower get only the separator lines and no text.
        If Me.Columns(e.ColumnIndex).Width > 10 Then
          hasText = True
          ' Determine the alignment of the text
          Select Case Me.Columns(e.ColumnIndex).DefaultCellStyle.Alignment
            Case DataGridViewContentAlignment.BottomCenter, _
                 DataGridViewContentAlignment.MiddleCenter, _
                 DataGridViewContentAlignment.TopCenter

              headerFormat.Alignment = StringAlignment.Center

            Case DataGridViewContentAlignment.BottomLeft, _
                DataGridViewContentAlignment.MiddleLeft, _
                DataGridViewContentAlignment.TopLeft, _
                DataGridViewContentAlignment.NotSet

              headerFormat.Alignment = StringAlignment.Near


            Case DataGridViewContentAlignment.BottomRight, _
                 DataGridViewContentAlignment.MiddleRight, _
                 DataGridViewContentAlignment.TopRight

              headerFormat.Alignment = StringAlignment.Far

          End Select

        End If

        Dim lineDrawHeight As Single = 0.0

        For i As Integer = 0 To _columnHeaderRowCount - 1

          ' Draw the text?
          If hasText Then
            ' Get the rectangle that we will draw this text cell in
            rectangleHeaderF = New RectangleF(cellPartLeft + 4, lineDrawHeight + 5, _
          Me.Columns(e.ColumnIndex).Width - 8, cellPartHeight - 8)
            e.Graphics.DrawString(headerInList(i), Me.Font, _
                                  SystemBrushes.ControlText, _
                                  rectangleHeaderF, headerFormat)
          End If

          ' Draw the line
          lineDrawHeight += cellPartHeight

          ' Do we need to draw each line?
          If i <> _columnHeaderRowCount - 1 Then

            If Me.Columns(e.ColumnIndex).Selected Then

              Using p As New Pen(SystemColors.ControlDark)
                e.Graphics.DrawLine(p, cellPartLeft + 3, lineDrawHeight, _
                                       cellPartLeft + Me.Columns(e.ColumnIndex).Width - 5, _
                                       lineDrawHeight)
              End Using

              Using pBottom As New Pen(SystemColors.ControlLight)
                e.Graphics.DrawLine(pBottom, cellPartLeft + 4, lineDrawHeight + 1, _
                                            cellPartLeft + Me.Columns(e.ColumnIndex).Width - 6, _
                                            lineDrawHeight + 1)
              End Using

            Else

              Using p As New Pen(SystemColors.ControlDark)
                e.Graphics.DrawLine(p, cellPartLeft + 3, lineDrawHeight, _
                                       cellPartLeft + Me.Columns(e.ColumnIndex).Width - 5, _
                                       lineDrawHeight)
              End Using

              Using pBottom As New Pen(SystemColors.ControlLightLight)
                e.Graphics.DrawLine(pBottom, cellPartLeft + 4, lineDrawHeight + 1, _
                                            cellPartLeft + Me.Columns(e.ColumnIndex).Width - 6, _
                                            lineDrawHeight + 1)
              End Using
            End If
          End If

        Next

      End If

      headerFormat.Dispose()

      ' Marks the header as painted whenever there is more than one header row, even for columns
      ' that have no header list. Such columns get only their background.
      e.Handled = True

    End If

    ' Draw a red triangle at the top left corner of the cell?
    If Not e.RowIndex = -1 And Not e.ColumnIndex = -1 Then
      ' A non-empty ToolTipText marks a cell as having a comment.
      If Not Me(e.ColumnIndex, e.RowIndex).ToolTipText = "" Then
        ' Ensure that the cell is painted
        e.Paint(e.CellBounds, DataGridViewPaintParts.All)
        ' Paint the red triangle
        e.Graphics.FillPolygon(Brushes.Red, _
                               New Point() {New Point(e.CellBounds.Right, e.CellBounds.Y), _
                                            New Point(e.CellBounds.Right - 4, e.CellBounds.Y), _
                                            New Point(e.CellBounds.Right, e.CellBounds.Y + 4)})
        e.Handled = True
      End If
    End If

  End Sub


  Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

    MyBase.OnColumnHeaderMouseClick(e)

    Try

      ' Only a left click switches the grid to header selection, and the new selection is then
      ' checked for rectangularity. The guard keeps OnSelectionChanged from acting while this
      ' happens.
      If e.Button = Windows.Forms.MouseButtons.Left Then
        _ignoreEvents = True
        Me.SelectionMode = Windows.Forms.DataGridViewSelectionMode.ColumnHeaderSelect
        EnforceAcceptableSelection()
      End If

    Catch
    Finally
      _ignoreEvents = False
    End Try

  End Sub

  Protected Overrides Sub OnRowHeaderMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)

    MyBase.OnRowHeaderMouseClick(e)

    Try

      If e.Button = Windows.Forms.MouseButtons.Left Then
        _ignoreEvents = True
        Me.SelectionMode = Windows.Forms.DataGridViewSelectionMode.RowHeaderSelect
        EnforceAcceptableSelection()
      End If

    Catch
    Finally
      _ignoreEvents = False
    End Try

  End Sub

  Protected Overrides Sub OnDragOver(drgevent As System.Windows.Forms.DragEventArgs)
    MyBase.OnDragOver(drgevent)


  End Sub

  Protected Overrides Sub OnMouseDown(e As System.Windows.Forms.MouseEventArgs)

    If Not _allowDrag Then
      MyBase.OnMouseDown(e)
      Exit Sub
    End If

    Try
      ' Is this a selection mouse down?
      If IsPointNearSelectionBorder(e.X, e.Y) Then

        Dim cr As CommonDataGridViewCellRange = GetSelection()

        ' Raise an event to dictate what the client wants to happen
        Dim itemDragEventArgs As New CommonDataGridViewItemDragEventArgs(e.Button, cr)
        ' Clear any tooltips before we leave
        RaiseEvent ToolTipInfo(Me, New CommonDataGridViewCellToolTipEventArgs)

        RaiseEvent ItemDrag(Me, itemDragEventArgs)

        ' The block is reselected unless a handler set CancelSelect.
        If Not itemDragEventArgs.CancelSelect Then
          SetSelection(cr)
        End If

      Else
        MyBase.OnMouseDown(e)
      End If
    Catch
    End Try

  End Sub

  Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.MouseEventArgs)

    ' Raise the mouse move tooltip event
    Dim hit As DataGridView.HitTestInfo = Me.HitTest(e.X, e.Y)
    Dim cellToolTipEventArgs As New CommonDataGridViewCellToolTipEventArgs
    cellToolTipEventArgs.RowIndex = hit.RowIndex
    cellToolTipEventArgs.ColumnIndex = hit.ColumnIndex
    cellToolTipEventArgs.Location = e.Location
    If hit.Type = DataGridViewHitTestType.Cell Then
      cellToolTipEventArgs.IsShow = Not Me(hit.ColumnIndex, hit.RowIndex).ToolTipText = ""
    End If
    RaiseEvent ToolTipInfo(Me, cellToolTipEventArgs)

    If Not _allowDrag Then
      MyBase.OnMouseMove(e)
      Exit Sub
    End If

    Try
      ' If no mouse button is down adjust cursor according to whether
      ' we are near the selection border or not
      If e.Button = Windows.Forms.MouseButtons.None Then
        If Me.IsPointNearSelectionBorder(e.X, e.Y) Then
          Me.Cursor = Windows.Forms.Cursors.SizeAll
        Else
          Me.Cursor = Windows.Forms.Cursors.Arrow
        End If
      End If

      MyBase.OnMouseMove(e)
    Catch
    End Try

  End Sub

  ''' <summary>
  ''' While the guard is set, the base handler is skipped, so the SelectionChanged event is not
  ''' raised for selection changes this class makes itself.
  ''' </summary>
  Protected Overrides Sub OnSelectionChanged(e As EventArgs)

    If _ignoreEvents Then
      Exit Sub
    End If

    Try
      ' The guard is set before the base call, so changes made by SelectionChanged handlers or by
      ' the enforcement step do not re-enter here.
      _ignoreEvents = True
      MyBase.OnSelectionChanged(e)
      EnforceAcceptableSelection()
    Finally
      _ignoreEvents = False
    End Try

  End Sub

  Protected Overrides Sub SetSelectedCellCore(columnIndex As Integer, _
                                              rowIndex As Integer, _
                                              selected As [Boolean])
    MyBase.SetSelectedCellCore(columnIndex, rowIndex, selected)
  End Sub


  ''' <summary>
  ''' The style change is always passed to the base first. The stored colours are refreshed only for
  ''' changes made outside the guarded blocks, which keeps the focused colour from being overwritten
  ''' by the no-focus one.
  ''' </summary>
  Protected Overrides Sub OnDefaultCellStyleChanged(e As EventArgs)

    MyBase.OnDefaultCellStyleChanged(e)

    If _ignoreEvents Then
      Exit Sub
    End If

    UpdateColourDetails()
  End Sub

#End Region

#Region "  Focus and selection handling  "

  Protected Overrides Sub OnLeave(ByVal e As System.EventArgs)

    MyBase.OnLeave(e)

    If _ignoreEvents Then
      Exit Sub
    End If

    SelectionColourUpdate(False)
  End Sub

  Protected Overrides Sub OnEnter(ByVal e As System.EventArgs)

    MyBase.OnEnter(e)

    If _ignoreEvents Then
      Exit Sub
    End If

    SelectionColourUpdate(True)

  End Sub

  ''' <summary>
  ''' Sets the default selection back colour and then invalidates the selected range so it repaints.
  ''' Does nothing before Initialise has succeeded.
  ''' </summary>
  Private Sub SelectionColourUpdate(ByVal isFocus As Boolean)

    If _ignoreEvents Then
      Exit Sub
    End If

    If Not _isInitialised Then
      Exit Sub
    End If

    Try
      ' The guard must be set before the style changes. Changing DefaultCellStyle reaches
      ' OnDefaultCellStyleChanged, and without the guard UpdateColourDetails would capture the
      ' dimmed colour as the focused colour.
      _ignoreEvents = True

      ' Update the default cell style selection back colour
      If isFocus Then
        Me.DefaultCellStyle.SelectionBackColor = _selectedBackColour
      Else
        Me.DefaultCellStyle.SelectionBackColor = _selectedBackColourNoFocus
      End If

      ' Redraw any selected cells
      Dim cr As CommonDataGridViewCellRange = Me.GetSelection()
      Dim rowIndex As Integer = 0
      Dim columnIndex As Integer = 0
      ' An empty selection needs no repaint. Leaving here still clears the guard in Finally.
      If cr.CellCount = 0 Then
        Exit Sub
      End If
      For rowIndex = cr.FromRowIndex To cr.ToRowIndex
        For columnIndex = cr.FromColumnIndex To cr.ToColumnIndex
          Me.InvalidateCell(columnIndex, rowIndex)
        Next
      Next

    Finally
      _ignoreEvents = False
    End Try
  End Sub

  ''' <summary>
  ''' The no-focus colour is always derived from the focused selection colour, so the two stay
  ''' paired.
  ''' </summary>
  Private Sub UpdateColourDetails()
    If Not _isInitialised Then
      Exit Sub
    End If
    _selectedBackColour = Me.DefaultCellStyle.SelectionBackColor
    _selectedBackColourNoFocus = CommonBase.ColourAdjustBrightness(_selectedBackColour, 0.6F)
  End Sub

  ''' <summary>
  ''' Clears the selection and selects whole columns, whole rows, or each cell of the range. A
  ''' Nothing range is ignored, as is any call made while the guard is set.
  ''' </summary>
  Public Sub SetSelection(ByVal cr As CommonDataGridViewCellRange)

    If cr Is Nothing Then
      Exit Sub
    End If

    If _ignoreEvents Then
      Exit Sub
    End If

    Dim i As Integer
    Dim j As Integer

    Try
      _ignoreEvents = True
      ' Clear current selection
      Me.ClearSelection()
      If cr.IsColumnSelection Then
        For i = cr.FromColumnIndex To cr.ToColumnIndex
          Me.Columns(i).Selected = True
        Next
        ' Leaving here still runs Finally, which records this range as the last accepted one.
        Exit Sub
      End If
      If cr.IsRowSelection Then
        For i = cr.FromRowIndex To cr.ToRowIndex
          Me.Rows(i).Selected = True
        Next
        Exit Sub
      End If
      For i = cr.FromRowIndex To cr.ToRowIndex
        For j = cr.FromColumnIndex To cr.ToColumnIndex
          Me(j, i).Selected = True
        Next
      Next
    Catch
      ' Nothing
    Finally
      ' The range and current cell are recorded even if selecting failed partway through.
      _lastAcceptedSelection = cr
      _lastAcceptedCurrentCell = Me.GetCurrentCellAsCellRange()
      _ignoreEvents = False
    End Try

  End Sub

  ''' <summary>
  ''' Returns the bounding range of the selection, or Nothing if reading the selection throws.
  ''' Whole-column selection is tested first, then whole-row selection, then single cells.
  ''' </summary>
  Public Function GetSelection() As CommonDataGridViewCellRange

    Dim cr As New CommonDataGridViewCellRange
    Dim numCellsInSelectedElements As Integer
    Dim selectedColumnIndex As Integer
    Dim i As Integer
    Dim selectedRowIndex As Integer
    Dim j As Integer

    Try

      ' Try columns selection first
      If Me.SelectedColumns.Count <> 0 Then

        ' This is a column selection only when every selected cell belongs to a selected column.
        ' For example, 2 selected columns in a 10-row grid must give exactly 20 selected cells.
        numCellsInSelectedElements = Me.SelectedColumns.Count * Me.RowCount
        If Me.GetCellCount(DataGridViewElementStates.Selected) = numCellsInSelectedElements Then

          ' Definitely a column selection
          cr.IsColumnSelection = True
          For i = 0 To Me.SelectedColumns.Count - 1
            selectedColumnIndex = Me.SelectedColumns(i).Index
            If i = 0 Then
              cr.FromColumnIndex = selectedColumnIndex
              cr.FromRowIndex = 0
              cr.ToColumnIndex = selectedColumnIndex
              cr.ToRowIndex = Me.RowCount - 1
            Else
              ' The range runs from the lowest to the highest selected index. Selecting columns 1
              ' and 3 therefore gives 1..3, including column 2.
              If selectedColumnIndex < cr.FromColumnIndex Then
                cr.FromColumnIndex = selectedColumnIndex
              End If
              If selectedColumnIndex > cr.ToColumnIndex Then
                cr.ToColumnIndex = selectedColumnIndex
              End If
            End If
          Next
          Return cr
        End If
      End If

    Catch
      ' Nothing
    End Try

    Try

      If Me.SelectedRows.Count <> 0 Then

        numCellsInSelectedElements = Me.SelectedRows.Count * Me.ColumnCount
        If Me.GetCellCount(DataGridViewElementStates.Selected) = numCellsInSelectedElements Then

          ' Definitely a row selection
          cr.IsRowSelection = True
          For j = 0 To Me.SelectedRows.Count - 1
            ' In this loop selectedColumnIndex holds a row index.
            selectedColumnIndex = Me.SelectedRows(j).Index
            If j = 0 Then
              cr.FromColumnIndex = 0
              cr.FromRowIndex = selectedColumnIndex
              cr.ToColumnIndex = Me.ColumnCount - 1
              cr.ToRowIndex = selectedColumnIndex
            Else
              If selectedColumnIndex < cr.FromRowIndex Then
                cr.FromRowIndex = selectedColumnIndex
              End If
              If selectedColumnIndex > cr.ToRowIndex Then
                cr.ToRowIndex = selectedColumnIndex
              End If
            End If
          Next
          Return cr
        End If
      End If

    Catch
      ' Nothing
    End Try


    Try

      ' With no selected cells this loop never runs, and the range is returned as created.
      For i = 0 To Me.SelectedCells.Count - 1
        selectedColumnIndex = Me.SelectedCells(i).ColumnIndex
        selectedRowIndex = Me.SelectedCells(i).RowIndex
        If i = 0 Then
          cr.FromColumnIndex = selectedColumnIndex
          cr.FromRowIndex = selectedRowIndex
          cr.ToColumnIndex = selectedColumnIndex
          cr.ToRowIndex = selectedRowIndex
        Else
          If selectedColumnIndex < cr.FromColumnIndex Then
            cr.FromColumnIndex = selectedColumnIndex
          End If
          If selectedColumnIndex > cr.ToColumnIndex Then
            cr.ToColumnIndex = selectedColumnIndex
          End If
          If selectedRowIndex < cr.FromRowIndex Then
            cr.FromRowIndex = selectedRowIndex
          End If
          If selectedRowIndex > cr.ToRowIndex Then
            cr.ToRowIndex = selectedRowIndex
          End If
        End If
      Next

      Return cr

    Catch
    End Try

    Return Nothing
  End Function

  ''' <summary>
  ''' Only the top-left cell of the range becomes current. Failures, such as a Nothing range or an
  ''' index out of range, are ignored.
  ''' </summary>
  Public Sub SetCurrentCell(ByVal cr As CommonDataGridViewCellRange)
    Try
      Me.CurrentCell = Me(cr.FromColumnIndex, cr.FromRowIndex)
    Catch
    End Try
  End Sub

#End Region

#Region "  Procedures that deal with a CommonDataGridViewCellRange  "

  ''' <summary>
  ''' Returns an empty range for Nothing, for a cell of another grid, or on any error. The exception
  ''' thrown below is caught here and never reaches the caller.
  ''' </summary>
  Public Function GetCellRange(cell As DataGridViewCell) As CommonDataGridViewCellRange

    Try

      If cell Is Nothing Then
        Return New CommonDataGridViewCellRange
      End If


      'If the grid is different then throw an exception
      If cell.DataGridView IsNot Me Then
        Throw New Exception("cell does not belong to this data grid view")
      End If

      Return New CommonDataGridViewCellRange(cell.ColumnIndex, cell.RowIndex, _
                                             cell.ColumnIndex, cell.RowIndex)

    Catch
      Return New CommonDataGridViewCellRange
    End Try
  End Function

#End Region

#Region "  Procedures to deal nicely with a Grid's selection border  "

  ' Accuracy is the distance in pixels from the grid selection border
  ' that we accept as being close to the border.
  Public Property SelectionAccuracy() As Integer
    Get
      Return _selectionAccuracy
    End Get
    Set(value As Integer)
      _selectionAccuracy = value
    End Set
  End Property

  ' Returns the type of border that is closest to a point on the grid control.

  Public Function GetNearBorder(ByVal x As Integer, _
                                ByVal y As Integer) As CommonDataGridViewCellBorder
    Dim hit As DataGridView.HitTestInfo = Me.HitTest(x, y)
    Dim info As DataGridView.HitTestInfo
    Select Case hit.Type
      Case DataGridViewHitTestType.Cell

        ' Find out the cell in whose proximity the given point lies.
        Dim cell As DataGridViewCell = Me(hit.ColumnIndex, hit.RowIndex)

        ' From this point the grid cell is taken to be divided into
        ' eight areas. The corners of the cell, i.e top-left, 
        ' top-right,bottom-left, bottom-right, and the upper, lower, 
        ' left and right borders of the cell. If the cursor is near
        ' one of these areas then a value corresponding to that
        ' area is returned

        If Me.Columns(hit.ColumnIndex).Width + hit.ColumnX - x <= _selectionAccuracy Then

          If y - hit.RowY <= _selectionAccuracy Then
            Return CommonDataGridViewCellBorder.TopRight
          End If

          If Me.Rows(hit.RowIndex).Height + hit.RowY - y <= _selectionAccuracy Then
            Return CommonDataGridViewCellBorder.BottomRight
          End If

          Return CommonDataGridViewCellBorder.Right

        End If

        If x - hit.ColumnX <= _selectionAccuracy Then
          If y - hit.RowY <= _selectionAccuracy Then
            Return CommonDataGridViewCellBorder.TopLeft
          End If

          If Me.Rows(hit.RowIndex).Height + hit.RowY - y <= _selectionAccuracy Then
            Return CommonDataGridViewCellBorder.BottomLeft
          End If

          Return CommonDataGridViewCellBorder.Left

        End If

        If y - hit.RowY <= _selectionAccuracy Then
          Return CommonDataGridViewCellBorder.Top
        End If

        If Me.Rows(hit.RowIndex).Height + hit.RowY - y <= _selectionAccuracy Then
          Return CommonDataGridViewCellBorder.Bottom
        End If


        Exit Select

      Case DataGridViewHitTestType.None

        ' If the cursor is in not in a cell then the type of border
        ' lies that's closest to it is to be returned for it's position
        ' shifted left, right, up and down by the specified tolerance
        ' amount.

        ' Is the point close to the right border
        ' of the cell to it's left?
        info = Me.HitTest(x - _selectionAccuracy, y)
        If info.Type = DataGridViewHitTestType.Cell Then
          Select Case Me.GetNearBorder(x - _selectionAccuracy, y)
            Case CommonDataGridViewCellBorder.Right
              Return CommonDataGridViewCellBorder.Left

            Case CommonDataGridViewCellBorder.BottomRight
              Return CommonDataGridViewCellBorder.BottomLeft

            Case CommonDataGridViewCellBorder.TopRight
              Return CommonDataGridViewCellBorder.TopLeft

          End Select
        End If

        'Is the point close to the lower border
        'of the cell above it?
        info = Me.HitTest(x, y - _selectionAccuracy)
        If info.Type = DataGridViewHitTestType.Cell Then
          Select Case Me.GetNearBorder(x, y - _selectionAccuracy)
            Case CommonDataGridViewCellBorder.Bottom
              Return CommonDataGridViewCellBorder.Top
            Case CommonDataGridViewCellBorder.BottomRight
              Return CommonDataGridViewCellBorder.TopRight
            Case CommonDataGridViewCellBorder.BottomLeft
              Return CommonDataGridViewCellBorder.TopLeft
          End Select
        End If

        ' Is the point close to the bottom right corner of the
        ' cell to it's top left?
        info = Me.HitTest(x - _selectionAccuracy, y - _selectionAccuracy)
        If info.Type = DataGridViewHitTestType.Cell Then
          Dim border As CommonDataGridViewCellBorder

          border = Me.GetNearBorder(x - _selectionAccuracy, _
                                    y - _selectionAccuracy)


          If border = CommonDataGridViewCellBorder.BottomRight Then
            Return CommonDataGridViewCellBorder.TopLeft
          End If
        End If

        ' Is the point close to the bottom left corner of the 
        ' cell to it's top right?
        info = Me.HitTest(x + _selectionAccuracy, y - _selectionAccuracy)
        If info.Type = DataGridViewHitTestType.Cell Then
          Dim border As CommonDataGridViewCellBorder

          ' Locate the cell which contains the point
          border = Me.GetNearBorder(x + _selectionAccuracy, y - _selectionAccuracy)

          'Check whether the point is close to it's bottom left corner
          If border = CommonDataGridViewCellBorder.BottomLeft Then
            Return CommonDataGridViewCellBorder.TopRight
          End If
        End If

        ' Is the point close to the top right corner of the
        ' cell to it's bottom left?
        info = Me.HitTest(x - _selectionAccuracy, y + _selectionAccuracy)
        If info.Type = DataGridViewHitTestType.Cell Then

          Dim border As CommonDataGridViewCellBorder
          border = Me.GetNearBorder(x - _selectionAccuracy, y + _selectionAccuracy)

          If border = CommonDataGridViewCellBorder.TopRight Then
            Return CommonDataGridViewCellBorder.BottomLeft
          End If

        End If

      Case DataGridViewHitTestType.RowHeader

        ' If the cursor is to the closer to row header cells
        ' left border then this border it selected.

        info = Me.HitTest(x + _selectionAccuracy, y)
        If info.Type = DataGridViewHitTestType.Cell Then
          Select Case Me.GetNearBorder(x + _selectionAccuracy, y)
            Case CommonDataGridViewCellBorder.Left
              Return CommonDataGridViewCellBorder.Right
            Case CommonDataGridViewCellBorder.BottomLeft
              Return CommonDataGridViewCellBorder.BottomRight
            Case CommonDataGridViewCellBorder.TopLeft
              Return CommonDataGridViewCellBorder.TopRight
          End Select
        End If
        Exit Select
      Case DataGridViewHitTestType.ColumnHeader

        ' If the cursor is to the closer to column header cells
        ' upper border then this border it selected.
        info = Me.HitTest(x, y + _selectionAccuracy)

        If info.Type = DataGridViewHitTestType.Cell Then

          Select Case Me.GetNearBorder(x, y + _selectionAccuracy)
            Case CommonDataGridViewCellBorder.Top
              Return CommonDataGridViewCellBorder.Bottom
            Case CommonDataGridViewCellBorder.TopLeft
              Return CommonDataGridViewCellBorder.BottomLeft
            Case CommonDataGridViewCellBorder.TopRight
              Return CommonDataGridViewCellBorder.BottomRight
          End Select

        End If

        Exit Select


      Case DataGridViewHitTestType.TopLeftHeader
        ' Is the point close to the top left corner of the
        ' cell to it's bottom right?
        info = Me.HitTest(x + _selectionAccuracy, y + _selectionAccuracy)
        If info.Type = DataGridViewHitTestType.Cell Then
          Dim border As CommonDataGridViewCellBorder

          border = Me.GetNearBorder(x + _selectionAccuracy, _
                                    y + _selectionAccuracy)

          If border = CommonDataGridViewCellBorder.TopLeft Then
            Return CommonDataGridViewCellBorder.BottomRight
          End If
        End If
    End Select
    Return CommonDataGridViewCellBorder.None
  End Function

#End Region

#Region "  Procedures to manage selections with regard to mouse position  "

  ' This function determines whether the given point lies close to the 
  ' border of the selection. It starts by determining to which kind of
  ' border a point is closest. It then gets the cell to which this point
  ' belongs, determines if this cell is selected and then applies the 
  ' same test to the point moved closer to the border with regard to  
  ' the selection border direction. If the two kinds of cells in the test 
  ' are different then the given point is closest to the selection border 
  ' in question.

  Public Function IsPointNearSelectionBorder(ByVal x As Integer, _
                                             ByVal y As Integer) As Boolean
    Dim isSelected As Boolean = Me.IsCellSelectedAtPoint(x, y)

    Dim draggableBorder As CommonDataGridViewCellBorder
    draggableBorder = Me.GetNearBorder(x, y)

    ' Presume it cannot be close
    Dim closeUp As Boolean = False
    Dim closeDown As Boolean = False
    Dim closeLeft As Boolean = False
    Dim closeRight As Boolean = False

    'Determines whether the border of the selection
    'point should be tested for selection we set the flag for the 
    ' specific border as true
    Select Case draggableBorder
      Case CommonDataGridViewCellBorder.Top
        closeUp = True
        Exit Select

      Case CommonDataGridViewCellBorder.Bottom
        closeDown = True
        Exit Select

      Case CommonDataGridViewCellBorder.Left
        closeLeft = True
        Exit Select

      Case CommonDataGridViewCellBorder.Right
        closeRight = True
        Exit Select

      Case CommonDataGridViewCellBorder.TopLeft

        ' If the cells are different then the point is close
        ' to the selection border
        If Me.IsCellSelectedAtPoint(x - _selectionAccuracy, _
                                    y - _selectionAccuracy) <> isSelected Then
          Return True
        End If
        closeUp = True
        closeLeft = True
        Exit Select

      Case CommonDataGridViewCellBorder.TopRight
        If Me.IsCellSelectedAtPoint(x + _selectionAccuracy, _
                                    y - _selectionAccuracy) <> isSelected Then
          Return True
        End If
        closeUp = True
        closeRight = True
        Exit Select


      Case CommonDataGridViewCellBorder.BottomLeft
        If Me.IsCellSelectedAtPoint(x - _selectionAccuracy, _
                                    y + _selectionAccuracy) <> isSelected Then
          Return True
        End If
        closeDown = True
        closeLeft = True
        Exit Select

      Case CommonDataGridViewCellBorder.BottomRight
        If Me.IsCellSelectedAtPoint(x + _selectionAccuracy, _
                                    y + _selectionAccuracy) <> isSelected Then
          Return True
        End If
        closeDown = True
        closeRight = True
        Exit Select
    End Select

    ' Conduct several tests to determine whether the point is
    ' near the selection border
    If closeUp Then
      If Me.IsCellSelectedAtPoint(x, y - _selectionAccuracy) <> isSelected Then
        Return True
      End If
    End If
    If closeLeft Then
      If Me.IsCellSelectedAtPoint(x - _selectionAccuracy, y) <> isSelected Then
        Return True
      End If
    End If
    If closeRight Then
      If Me.IsCellSelectedAtPoint(x + _selectionAccuracy, y) <> isSelected Then
        Return True
      End If
    End If
    If closeDown Then
      If Me.IsCellSelectedAtPoint(x, y + _selectionAccuracy) <> isSelected Then
        Return True
      End If
    End If

    Return False
  End Function

  ''' <summary>
  ''' Hits that are not a cell, column header, row header or top-left header return the range as
  ''' created.
  ''' </summary>
  Public Function GetCellRangeAtPoint(ByVal x As Integer, ByVal y As Integer) As CommonDataGridViewCellRange

    ' Declare and initiate a return variable of type CellRange
    Dim toreturn As New CommonDataGridViewCellRange

    ' Find out whether the point lies in a cell, a column or row header or 
    ' the top left header
    Dim hit As System.Windows.Forms.DataGridView.HitTestInfo
    hit = Me.HitTest(x, y)

    ' Depending on which part of the grid the point lies in 
    ' the appropriate type of cell range is created and returned

    Select Case hit.Type

      ' return a single cell range
      Case DataGridViewHitTestType.Cell
        toreturn.FromRowIndex = hit.RowIndex
        toreturn.ToRowIndex = hit.RowIndex
        toreturn.FromColumnIndex = hit.ColumnIndex
        toreturn.ToColumnIndex = hit.ColumnIndex

        ' return a column selection range
      Case DataGridViewHitTestType.ColumnHeader
        toreturn.IsColumnSelection = True
        toreturn.FromRowIndex = 0
        toreturn.ToRowIndex = Me.RowCount - 1
        toreturn.FromColumnIndex = hit.ColumnIndex
        toreturn.ToColumnIndex = hit.ColumnIndex


        ' return a row selection range
      Case DataGridViewHitTestType.RowHeader
        toreturn.IsRowSelection = True
        toreturn.FromRowIndex = hit.RowIndex
        toreturn.ToRowIndex = hit.RowIndex
        toreturn.FromColumnIndex = 0
        toreturn.ToColumnIndex = Me.ColumnCount - 1

        ' return an entire grid selection range
      Case DataGridViewHitTestType.TopLeftHeader
        toreturn.IsColumnSelection = True
        toreturn.IsRowSelection = True
        toreturn.FromRowIndex = 0
        toreturn.ToRowIndex = Me.RowCount - 1
        toreturn.FromColumnIndex = 0
        toreturn.ToColumnIndex = Me.ColumnCount - 1
    End Select
    Return toreturn
  End Function


  Public Function IsCellSelectedAtPoint(ByVal x As Integer, _
                                        ByVal y As Integer) As Boolean

    Dim hit As DataGridView.HitTestInfo = Me.HitTest(x, y)
    Return hit.Type = DataGridViewHitTestType.Cell AndAlso _
           Me(hit.ColumnIndex, hit.RowIndex).Selected
  End Function

  Public Function IsPointOverSelection(ByVal x As Integer, ByVal y As Integer) As Boolean

    Dim hit As DataGridView.HitTestInfo = Me.HitTest(x, y)

    If hit.Type <> DataGridViewHitTestType.Cell Then
      Return False
    End If

    If Me(hit.ColumnIndex, hit.RowIndex).Selected Then
      Return True
    End If

    Return False

  End Function

  ''' <summary>
  ''' Keeps the selection rectangular. If any cell inside the bounding range of the current
  ''' selection is unselected, the current cell and selection are rolled back to the last accepted
  ''' ones. Otherwise the current selection becomes the new accepted one. For example, if only cells
  ''' (0,0) and (2,2) are selected, the range is 0..2 by 0..2, cell (1,1) is unselected, and the
  ''' earlier selection is restored.
  ''' </summary>
  Private Sub EnforceAcceptableSelection()

    Dim goodSelection As Boolean

    ' The first call only records a baseline to roll back to, so it accepts any selection,
    ' including a non-rectangular one.
    If _lastAcceptedSelection Is Nothing Then
      _lastAcceptedSelection = Me.GetSelection()
      _lastAcceptedCurrentCell = Me.GetCurrentCellAsCellRange()
      Exit Sub
    End If

    goodSelection = True

    Dim selection As CommonDataGridViewCellRange = Me.GetSelection()

    Try

      Dim i As Integer
      Dim j As Integer

      For i = selection.FromRowIndex To selection.ToRowIndex
        For j = selection.FromColumnIndex To selection.ToColumnIndex
          If Not Me(j, i).Selected Then
            goodSelection = False
            ' Leaving here still runs the Finally block below, and that block performs the
            ' rollback.
            Exit Sub
          End If
        Next
      Next

    Catch
    Finally
      If Not goodSelection Then
        If _lastAcceptedCurrentCell IsNot Nothing Then
          Me.CurrentCell = Me(_lastAcceptedCurrentCell.FromColumnIndex, _
                              _lastAcceptedCurrentCell.FromRowIndex)
        End If

        Dim wasIgnoring As Boolean = _ignoreEvents
        _ignoreEvents = False
        SetSelection(_lastAcceptedSelection)
        _ignoreEvents = wasIgnoring
      Else
        _lastAcceptedSelection = selection
        _lastAcceptedCurrentCell = Me.GetCurrentCellAsCellRange()
      End If
    End Try
  End Sub

#End Region

  ''' <summary>
  ''' Returns Nothing when there is no current cell.
  ''' </summary>
  Public Function GetCurrentCellAsCellRange() As CommonDataGridViewCellRange

    Dim cr As New CommonDataGridViewCellRange

    Try

      cr.FromColumnIndex = Me.CurrentCell.ColumnIndex
      cr.FromRowIndex = Me.CurrentCell.RowIndex
      cr.ToColumnIndex = Me.CurrentCell.ColumnIndex
      cr.ToRowIndex = Me.CurrentCell.RowIndex

      Return cr

    Catch
      Return Nothing
    End Try

  End Function

  ''' <summary>
  ''' Comments are stored in the cell's ToolTipText, so a comment also drives the corner marker and
  ''' the tooltip. Setting Nothing clears it.
  ''' </summary>
  Public Property Comment(columnIndex As Integer, rowIndex As Integer) As CommonDataGridViewCellCommentValue
    Get
      Return New CommonDataGridViewCellCommentValue(Me(columnIndex, rowIndex).ToolTipText)
    End Get
    Set(value As CommonDataGridViewCellCommentValue)
      If value Is Nothing Then
        Me(columnIndex, rowIndex).ToolTipText = ""
      Else
        Me(columnIndex, rowIndex).ToolTipText = value.ToString
      End If
    End Set
  End Property

#Region "  Column and column header row functionality  "

  ''' <summary>
  ''' The header parts are joined with a line feed.
  ''' </summary>
  Public Function GetHeaderText(ParamArray values() As String) As String
    Return String.Join(vbLf, values)
  End Function


#End Region

#Region "  Firing Sort events  "

  ''' <summary>
  ''' These are Friend so that columns and cells in this assembly can raise the grid's sort events.
  ''' </summary>
  Friend Sub FireSortNew(sender As Object, e As CommonDataGridViewSortEventArgs)
    RaiseEvent SortNew(sender, e)
  End Sub

  Friend Sub FireSortMoveNext(sender As Object, e As CommonDataGridViewSortEventArgs)
    RaiseEvent SortMoveNext(sender, e)
  End Sub

  Friend Sub FireSortMovePrevious(sender As Object, e As CommonDataGridViewSortEventArgs)
    RaiseEvent SortMovePrevious(sender, e)
  End Sub

  Friend Sub FireSortCancelled(sender As Object, e As CommonDataGridViewSortEventArgs)
    RaiseEvent SortCancelled(sender, e)
  End Sub

  Friend Sub FireSortModeChanged(sender As Object, e As CommonDataGridViewSortEventArgs)
    RaiseEvent SortModeChanged(sender, e)
  End Sub

#End Region

  ''' <summary>
  ''' Routes a button click through OnCellClick, so it surfaces as an ordinary CellClick.
  ''' </summary>
  Friend Overloads Sub FireButtonClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
    OnCellClick(e)
  End Sub

  ''' <summary>
  ''' For an editable combo box cell, text the user typed that is not yet in the list is added to
  ''' Items here. The text is then kept so OnCellValidated can make it the cell's value.
  ''' </summary>
  Protected Overrides Sub OnCellValidating(e As DataGridViewCellValidatingEventArgs)

    MyBase.OnCellValidating(e)

    If _ignoreEvents Then
      Exit Sub
    End If

    ' Check whether this cell is a cell we care about!
    If TypeOf Me(e.ColumnIndex, e.RowIndex) Is CommonDataGridViewComboBoxCell Then
      Dim commonComboBoxCell As CommonDataGridViewComboBoxCell = DirectCast(Me(e.ColumnIndex, e.RowIndex), CommonDataGridViewComboBoxCell)

      ' Is the cell editable
      If Not commonComboBoxCell.IsEditable Then
        Exit Sub
      End If

      ' Assign the default rubbish value
      _validatedValueCommonComboBoxCell = "{#NotANewValue!#}"

      ' Is the text that the user entered already in the list?
      If Not commonComboBoxCell.Items.Contains(e.FormattedValue) Then
        ' Record the value so when OnCellValidated happens we set this value to be
        ' current to the cell!
        commonComboBoxCell.Items.Add(e.FormattedValue)
        _validatedValueCommonComboBoxCell = CStr(e.FormattedValue)
      End If

    End If

  End Sub

  Protected Overrides Sub OnCellValidated(e As DataGridViewCellEventArgs)

    MyBase.OnCellValidated(e)

    If _ignoreEvents Then
      Exit Sub
    End If

    ' Check whether this cell is a cell we care about!
    If TypeOf Me(e.ColumnIndex, e.RowIndex) Is CommonDataGridViewComboBoxCell Then
      Dim commonComboBoxCell As CommonDataGridViewComboBoxCell = DirectCast(Me(e.ColumnIndex, e.RowIndex), CommonDataGridViewComboBoxCell)

      ' Is the cell editable
      If Not commonComboBoxCell.IsEditable Then
        Exit Sub
      End If

      If _validatedValueCommonComboBoxCell = "{#NotANewValue!#}" Then
        Exit Sub
      End If

      ' Is the text that the user entered already in the list?
      If commonComboBoxCell.Items.Contains(_validatedValueCommonComboBoxCell) Then
        ' Change the value to the new value now that the cells list contains the new
        ' value that the user entered explicitly
        commonComboBoxCell.Value = _validatedValueCommonComboBoxCell
      End If

    End If
  End Sub

  ''' <summary>
  ''' The DropDown style lets an editable combo box cell accept typed text instead of only list
  ''' entries.
  ''' </summary>
  Protected Overrides Sub OnEditingControlShowing(e As DataGridViewEditingControlShowingEventArgs)

    MyBase.OnEditingControlShowing(e)

    If _ignoreEvents Then
      Exit Sub
    End If

    ' Determine if the current cell is a combo box cell?
    If Not TypeOf Me.CurrentCell Is CommonDataGridViewComboBoxCell Then
      Exit Sub
    End If

    ' Get access to the real cell
    Dim commonComboBoxCell As CommonDataGridViewComboBoxCell = DirectCast(Me.CurrentCell, CommonDataGridViewComboBoxCell)

    ' Do we care!
    If Not commonComboBoxCell.IsEditable Then
      Exit Sub
    End If

    ' Change the style of the combo box to error checking drop down = false
    If TypeOf e.Control Is ComboBox Then
      Dim editComboBox As ComboBox = DirectCast(e.Control, ComboBox)
      If Not editComboBox Is Nothing Then
        editComboBox.DropDownStyle = ComboBoxStyle.DropDown
      End If
    End If

  End Sub
End Class
