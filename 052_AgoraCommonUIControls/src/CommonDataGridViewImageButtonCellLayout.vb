' Layout of the image button cell: the button fills the cell inside a 1-pixel margin and the image
' keeps its own size, centred on the button (clipped to the button when larger).
Partial Public Class CommonDataGridViewImageButtonCell

    Private Sub CalculateRenderDetailButton(ByVal g As Graphics, ByVal drawRectangle As Rectangle)
        _drawingRectangleButton = Rectangle.Inflate(drawRectangle, -1, -1)
        If _image Is Nothing Then
            _drawingRectangleImage = New Rectangle(_drawingRectangleButton.Location, Size.Empty)
            Exit Sub
        End If
        Dim w As Integer = Math.Min(_image.Width, _drawingRectangleButton.Width)
        Dim h As Integer = Math.Min(_image.Height, _drawingRectangleButton.Height)
        _drawingRectangleImage = New Rectangle(_drawingRectangleButton.X + (_drawingRectangleButton.Width - w) \ 2, _drawingRectangleButton.Y + (_drawingRectangleButton.Height - h) \ 2, w, h)
    End Sub

End Class
