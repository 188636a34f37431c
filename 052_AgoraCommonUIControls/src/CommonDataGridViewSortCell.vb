' Draws one column's sort setting inside a grid cell and turns clicks and keys on it into sort
' requests. The cell holds three glyphs: a checkbox that switches sorting on or off, an image for
' the sort mode, and text for the sort order. Paint first lays the glyphs out through
' CalculateRenderDetail, then draws either "..." when the cell is smaller than that layout or the
' glyphs that suit the hover and current-cell state. The input handlers never change _sortData;
' they call the Fire* methods on the owning grid, so new values arrive only through SortData.
' Paint sets _sizeTooSmall and the layout code sets _mouseOverGlyph, and every input handler reads
' these.
#Region "Imports"

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Windows.Forms.DataGridView
Imports Agora.Common.UI.Controls.CommonDataGridViewMain

#End Region

Partial Public Class CommonDataGridViewSortCell
    Inherits DataGridViewTextBoxCell

#Region "Private fields"

    ''' <summary>
    ''' Owning grid, used for the column font, the current cell, repainting and every sort request,
    ''' so it must be set before the cell paints or takes input.
    ''' </summary>
    Private _dgv As CommonDataGridView

    ''' <summary>
    ''' An Index of 0 means the column is not part of the sort, and the code treats it that way
    ''' throughout.
    ''' </summary>
    Private _sortData As New CommonDataGridViewSortValue(0, CommonDataGridViewSortMode.Ascending)
    Private _isMouseOver As Boolean
    ''' <summary>
    ''' Stored on every mouse move, even when the cell is too small to lay out.
    ''' </summary>
    Private _mouseLocation As Point
    ''' <summary>
    ''' Written only by Paint, so it stays False until the first paint, and until then input is
    ''' handled as if the glyphs were visible.
    ''' </summary>
    Private _sizeTooSmall As Boolean = False
    ''' <summary>
    ''' Glyph under the mouse as of the last layout pass; mouse clicks, double-clicks and the hover
    ''' highlights all depend on it.
    ''' </summary>
    Private _mouseOverGlyph As CommonDataGridViewSortCellMouseOverGlyphStyle

    Private _mouseRectangleCheckBox As Rectangle
    Private _mouseRectangleImage As Rectangle
    Private _mouseRectangleText As Rectangle
    ''' <summary>
    ''' The drawing rectangles are filled by the layout pass and used both by the render methods and
    ''' by GetPreferredSize.
    ''' </summary>
    Private _drawingRectangleCheckBox As Rectangle
    Private _drawingRectangleImage As Rectangle
    Private _drawingRectangleText As Rectangle
    Private _drawingImageSort As Image
    Private _drawingText As String
    Private _drawingStringFormat As StringFormat

#End Region

#Region "Properties"

    ''' <summary>
    ''' Setting the value does not repaint the cell, so the caller has to invalidate it afterwards.
    ''' </summary>
    Property SortData() As CommonDataGridViewSortValue
        Get
            Return _sortData
        End Get
        Set(ByVal value As CommonDataGridViewSortValue)
            _sortData = value
        End Set
    End Property

#End Region

#Region "Constructor"

    Sub New(ByVal dgv As CommonDataGridView)
        _dgv = dgv
    End Sub

#End Region

#Region "Paint"

    ''' <summary>
    ''' The base paint draws the background, borders and selection colours first, and the sort
    ''' glyphs are drawn on top of them.
    ''' </summary>
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, ByVal clipBounds As System.Drawing.Rectangle, ByVal cellBounds As System.Drawing.Rectangle, ByVal rowIndex As Integer, ByVal cellState As System.Windows.Forms.DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, ByVal paintParts As System.Windows.Forms.DataGridViewPaintParts)

        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        Dim newRect As Rectangle = cellBounds
        Dim borders As Rectangle = BorderWidths(advancedBorderStyle)

        ' BorderWidths gives the left and top widths in X and Y and the right and bottom widths in
        ' Width and Height. For example, bounds (10,20,100,22) with borders (0,0,1,1) become
        ' (10,20,99,21).
        newRect.X += borders.X
        newRect.Y += borders.Y
        newRect.Height -= borders.Height
        newRect.Width -= borders.Width

        ' This must run before GetPreferredSize, because that size is built from the rectangles
        ' this call fills.
        CalculateRenderDetail(graphics, newRect)

        Dim preferredSize As Size = GetPreferredSize(graphics, cellStyle, rowIndex, cellBounds.Size)

        ' For example, with a 16 px image, 40 px text and a 13 px checkbox, the preferred width is
        ' 16+3+40+3+13 = 75, so a 60 px wide cell shows only "...".
        If (newRect.Width < preferredSize.Width) _
            Or (newRect.Height < preferredSize.Height) Then
            _sizeTooSmall = True
            Dim penColour As Brush
            Dim sizeOfString As Size
            Dim startLocation As Point
            Dim clientRectangle As Rectangle
            Dim stringMeasureString As SizeF = graphics.MeasureString("...", ColumnFont(_dgv.Columns(ColumnIndex)))

            sizeOfString = New Size(CType(stringMeasureString.Width, Integer), CType(stringMeasureString.Height, Integer))

            ' This centres the ellipsis. For example, a rect at x 10 and y 20 sized 60x21, holding
            ' a 12x13 string, draws at (10+24, 20+4) = (34, 24).
            startLocation = New Point((newRect.X) + ((newRect.Width - sizeOfString.Width) \ 2), (newRect.Y) + ((newRect.Height - sizeOfString.Height) \ 2))
            clientRectangle = New Rectangle(startLocation.X, startLocation.Y, sizeOfString.Width, sizeOfString.Height)

            If Me.Selected Then
                penColour = SystemBrushes.HighlightText
            Else
                penColour = SystemBrushes.GrayText
            End If
            graphics.DrawString("...", ColumnFont(_dgv.Columns(ColumnIndex)), penColour, CType(clientRectangle.X, Single), CType(clientRectangle.Y, Single), _drawingStringFormat)

        Else
            _sizeTooSmall = False
            ' When hovered or current, the cell shows the full controls. Otherwise it shows text
            ' and image only for a sorted column, so an unsorted idle cell shows just the base
            ' paint.
            If _isMouseOver Or _dgv.CurrentCell Is Me Then
                RenderSortText(graphics, newRect)
                RenderCheckBox(graphics, newRect)
                If _sortData.Index <> 0 Then
                    RenderSortImage(graphics, newRect)
                End If
            Else
                If _sortData.Index <> 0 Then
                    RenderSortText(graphics, newRect)
                    RenderSortImage(graphics, newRect)
                End If
            End If
        End If
    End Sub

#End Region

#Region "Events"

    ''' <summary>
    ''' The action depends on the glyph found under the mouse by the last layout pass. Unlike the
    ''' keyboard path, this method does not invalidate the cell itself.
    ''' </summary>
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        If _sizeTooSmall Then
            Exit Sub
        End If

        Select Case _mouseOverGlyph
            Case CommonDataGridViewSortCellMouseOverGlyphStyle.CheckBox
                'turn on/off
                If _sortData.Index = 0 Then
                    _dgv.FireSortNew(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, RowIndex))
                Else
                    _dgv.FireSortCancelled(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, RowIndex))
                End If
            ' The mode-change request is sent whether or not the column is currently sorted.
            Case CommonDataGridViewSortCellMouseOverGlyphStyle.Image
                'change the sort mode
                _dgv.FireSortModeChanged(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, RowIndex))
            Case CommonDataGridViewSortCellMouseOverGlyphStyle.Text
                'change the sort order
                If _sortData.Index <> 0 Then
                    ' Only the left and right buttons change the order; other buttons are ignored.
                    Select Case e.Button
                        Case Windows.Forms.MouseButtons.Left
                            _dgv.FireSortMoveNext(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, RowIndex))
                        Case Windows.Forms.MouseButtons.Right
                            _dgv.FireSortMovePrevious(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, RowIndex))
                    End Select
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Off the glyphs the base double-click runs. On a glyph the double-click is handled as one
    ''' more click, so a fast second click still acts.
    ''' </summary>
    Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        If _sizeTooSmall Then
            Exit Sub
        End If
        If _mouseOverGlyph = CommonDataGridViewSortCellMouseOverGlyphStyle.None Then
            MyBase.OnMouseDoubleClick(e)
        Else
            OnMouseClick(e)
        End If
    End Sub

    ''' <summary>
    ''' A cell whose row and column are both -1 always reports unselected and ignores writes. Every
    ''' other get or set also forces the cell read-only, so the text box editor never opens.
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            If Me.RowIndex = -1 And Me.ColumnIndex = -1 Then
                Return False
            Else
                MyBase.ReadOnly = True
                Return MyBase.Selected
            End If
        End Get
        Set(ByVal value As Boolean)
            If Me.RowIndex = -1 And Me.ColumnIndex = -1 Then
                Exit Property
            Else
                MyBase.ReadOnly = True
                MyBase.Selected = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Space with no modifiers toggles sorting just as the checkbox does. Alt+Up asks for the next
    ''' position and Alt+Down for the previous one.
    ''' </summary>
    Protected Overrides Sub OnKeyDown(ByVal e As System.Windows.Forms.KeyEventArgs, ByVal rowIndex As Integer)
        If _sizeTooSmall Then
            Exit Sub
        End If
        If Not e.Alt And Not e.Control And Not e.Shift Then
            If e.KeyCode = Keys.Space Then
                'toggle the sort
                If _sortData.Index = 0 Then
                    _dgv.FireSortNew(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, rowIndex))
                Else
                    _dgv.FireSortCancelled(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, rowIndex))
                End If
                _dgv.InvalidateCell(Me)
                e.Handled = True
                Exit Sub
            End If
        End If

        'deal with other key combinations

        If e.Alt Then
            Select Case e.KeyCode
                Case Keys.Up
                    If _sortData.Index <> 0 Then
                        _dgv.FireSortMoveNext(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, rowIndex))
                    End If

                Case Keys.Down
                    If _sortData.Index <> 0 Then
                        _dgv.FireSortMovePrevious(_dgv, New CommonDataGridViewSortEventArgs(ColumnIndex, rowIndex))
                    End If
            End Select
            _dgv.InvalidateCell(Me)
            e.Handled = True
            Exit Sub
        End If
        MyBase.OnKeyDown(e, rowIndex)

    End Sub

    ''' <summary>
    ''' Repainting on enter and leave makes the full controls appear and disappear with the hover.
    ''' </summary>
    Protected Overrides Sub OnMouseEnter(ByVal rowIndex As Integer)
        _isMouseOver = True
        _dgv.InvalidateCell(Me)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal rowIndex As Integer)
        _isMouseOver = False
        _dgv.InvalidateCell(Me)
    End Sub

    Protected Overrides Sub OnMouseMove(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        _mouseLocation = e.Location
        If _sizeTooSmall Then
            Exit Sub
        End If
        '...only needed to determine whether to redraw to highlight the appropriate mouse over glyph
        Dim originalGlyph As CommonDataGridViewSortCellMouseOverGlyphStyle = _mouseOverGlyph
        Using g As Graphics = _dgv.CreateGraphics
            CalculateRenderDetail(g, _dgv.GetCellDisplayRectangle(ColumnIndex, RowIndex, True))
        End Using
        If originalGlyph <> _mouseOverGlyph Then
            _dgv.InvalidateCell(e.ColumnIndex, e.RowIndex)
        End If
    End Sub

    ''' <summary>
    ''' The stored value is ignored, so the displayed value is always the current sort data.
    ''' </summary>
    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal valueTypeConverter As System.ComponentModel.TypeConverter, ByVal formattedValueTypeConverter As System.ComponentModel.TypeConverter, ByVal context As System.Windows.Forms.DataGridViewDataErrorContexts) As Object
        Return _sortData
    End Function

    Public Overrides ReadOnly Property FormattedValueType() As System.Type
        Get
            Return GetType(CommonDataGridViewSortValue)
        End Get
    End Property

    ''' <summary>
    ''' The layout rectangles are used and the constraint is ignored. Width is image + 3 + text + 3
    ''' + checkbox and height is the tallest of the three; both are zero before the first layout
    ''' pass.
    ''' </summary>
    Protected Overrides Function GetPreferredSize(ByVal graphics As System.Drawing.Graphics, ByVal cellStyle As System.Windows.Forms.DataGridViewCellStyle, ByVal rowIndex As Integer, ByVal constraintSize As System.Drawing.Size) As System.Drawing.Size
        Dim preferredHeight As Integer = _drawingRectangleImage.Height
        If _drawingRectangleText.Height > preferredHeight Then
            preferredHeight = _drawingRectangleText.Height
        End If
        If _drawingRectangleCheckBox.Height > preferredHeight Then
            preferredHeight = _drawingRectangleCheckBox.Height
        End If
        Return New Size(_drawingRectangleImage.Width + 3 + _drawingRectangleText.Width + 3 + _drawingRectangleCheckBox.Width, preferredHeight)
    End Function

#End Region

#Region "Private methods"
    ''' <summary>
    ''' The hover glyph is reset to None first, so it is flagged only when one of the three glyph
    ''' calculations sets it again.
    ''' </summary>
    Private Sub CalculateRenderDetail(ByVal g As Graphics, ByVal drawRectangle As Rectangle)
        _mouseOverGlyph = CommonDataGridViewSortCellMouseOverGlyphStyle.None
        CalculateRenderDetailCheckBox(g, drawRectangle)
        CalculateRenderDetailImage(g, drawRectangle)
        CalculateRenderDetailText(g, drawRectangle)
    End Sub

    ''' <summary>
    ''' The sort state picks checked or unchecked, and hovering over the checkbox picks the hot
    ''' variant, which gives four possible looks.
    ''' </summary>
    Private Sub RenderCheckBox(ByVal g As Graphics, ByVal drawRectangle As Rectangle)
        Dim checkState As VisualStyles.CheckBoxState
        If _sortData.Index = 0 Then
            If _mouseOverGlyph = CommonDataGridViewSortCellMouseOverGlyphStyle.CheckBox Then
                checkState = VisualStyles.CheckBoxState.UncheckedHot
            Else
                checkState = VisualStyles.CheckBoxState.UncheckedNormal
            End If
        Else
            If _mouseOverGlyph = CommonDataGridViewSortCellMouseOverGlyphStyle.CheckBox Then
                checkState = VisualStyles.CheckBoxState.CheckedHot
            Else
                checkState = VisualStyles.CheckBoxState.CheckedNormal
            End If
        End If
        CheckBoxRenderer.DrawCheckBox(g, _drawingRectangleCheckBox.Location, checkState)
    End Sub

    Private Sub RenderSortImage(ByVal g As Graphics, ByVal drawRectangle As Rectangle)
        If _drawingImageSort Is Nothing Then
            Exit Sub
        End If

        ' The image is drawn as a square whose sides are the rectangle's height.
        g.DrawImage(_drawingImageSort, _drawingRectangleImage.X, _drawingRectangleImage.Y, _drawingRectangleImage.Height, _drawingRectangleImage.Height)
    End Sub

    Private Sub RenderSortText(ByVal g As Graphics, ByVal drawRectangle As Rectangle)

        Dim penColour As Brush

        If Me.Selected Then
            penColour = SystemBrushes.HighlightText
        Else
            penColour = SystemBrushes.GrayText
        End If

        g.DrawString(_drawingText, ColumnFont(_dgv.Columns(ColumnIndex)), penColour, CType(_drawingRectangleText.X, Single), CType(_drawingRectangleText.Y, Single), _drawingStringFormat)

        ' The dashed outline shows that the text can be clicked to move the column in the order,
        ' so it appears only for a sorted column.
        If _mouseOverGlyph = CommonDataGridViewSortCellMouseOverGlyphStyle.Text And Not _sortData.Index = 0 Then
            Dim p As Pen
            If Me.Selected Then
                p = New Pen(SystemColors.ButtonHighlight)
            Else
                p = New Pen(SystemColors.ActiveBorder)
            End If
            p.DashStyle = Drawing2D.DashStyle.Dash
            g.DrawRectangle(p, _drawingRectangleText.X, _drawingRectangleText.Y, _drawingRectangleText.Width, _drawingRectangleText.Height)
            p.Dispose()
        End If

    End Sub

#End Region

End Class
