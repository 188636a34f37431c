Imports Agora.Common.UI.Controls.CommonDataGridViewMain

' Layout of the sort cell's parts, left to right with 3 pixels between them (the spacing that
' GetPreferredSize adds up): the check box, the sort image, then the sort order text. Each part is
' centred vertically. The mouse rectangles are the same parts relative to the cell, as the grid
' reports mouse locations, and set _mouseOverGlyph.
Partial Public Class CommonDataGridViewSortCell

    Private Sub CalculateRenderDetailCheckBox(ByVal g As Graphics, ByVal drawRectangle As Rectangle)
        Dim glyph As Size = CheckBoxRenderer.GetGlyphSize(g, VisualStyles.CheckBoxState.UncheckedNormal)
        _drawingRectangleCheckBox = New Rectangle(drawRectangle.X + 3, drawRectangle.Y + (drawRectangle.Height - glyph.Height) \ 2, glyph.Width, glyph.Height)
        _mouseRectangleCheckBox = SetMouseRectangle(_drawingRectangleCheckBox, drawRectangle, CommonDataGridViewSortCellMouseOverGlyphStyle.CheckBox)
    End Sub

    Private Sub CalculateRenderDetailImage(ByVal g As Graphics, ByVal drawRectangle As Rectangle)
        Dim images As Dictionary(Of CommonDataGridViewSortMode, Image)
        If Me.Selected Then
            images = _dgv.ImagesSortSelected
        Else
            images = _dgv.ImagesSortNormal
        End If
        _drawingImageSort = Nothing
        images.TryGetValue(_sortData.Mode, _drawingImageSort)
        Dim side As Integer = 0
        If _drawingImageSort IsNot Nothing Then side = Math.Min(_drawingImageSort.Height, drawRectangle.Height)
        _drawingRectangleImage = New Rectangle(_drawingRectangleCheckBox.Right + 3, drawRectangle.Y + (drawRectangle.Height - side) \ 2, side, side)
        _mouseRectangleImage = SetMouseRectangle(_drawingRectangleImage, drawRectangle, CommonDataGridViewSortCellMouseOverGlyphStyle.Image)
    End Sub

    Private Sub CalculateRenderDetailText(ByVal g As Graphics, ByVal drawRectangle As Rectangle)
        _drawingText = _sortData.FormattedText
        Dim textSize As Size = Size.Ceiling(g.MeasureString(_drawingText, ColumnFont(_dgv.Columns(ColumnIndex))))
        _drawingRectangleText = New Rectangle(_drawingRectangleImage.Right + 3, drawRectangle.Y + (drawRectangle.Height - textSize.Height) \ 2, textSize.Width, textSize.Height)
        _mouseRectangleText = SetMouseRectangle(_drawingRectangleText, drawRectangle, CommonDataGridViewSortCellMouseOverGlyphStyle.Text)
    End Sub

    ''' <summary>
    ''' Returns the part's rectangle relative to the cell and notes the part as the one under the
    ''' mouse when it holds the last mouse location.
    ''' </summary>
    Private Function SetMouseRectangle(ByVal drawing As Rectangle, ByVal drawRectangle As Rectangle, ByVal glyph As CommonDataGridViewSortCellMouseOverGlyphStyle) As Rectangle
        Dim r As New Rectangle(drawing.X - drawRectangle.X, drawing.Y - drawRectangle.Y, drawing.Width, drawing.Height)
        If _isMouseOver AndAlso r.Contains(_mouseLocation) Then _mouseOverGlyph = glyph
        Return r
    End Function

End Class

Friend Module CommonDataGridViewColumnFont

    ''' <summary>
    ''' The font of a column's inherited style. Mono's DataGridViewColumn.InheritedStyle does not take
    ''' the grid's default cell style, so the font then comes from the grid's default style.
    ''' </summary>
    Friend Function ColumnFont(ByVal column As DataGridViewColumn) As Font
        Return If(column.InheritedStyle.Font, column.DataGridView.DefaultCellStyle.Font)
    End Function

End Module
