Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.VisualStyles

Partial Public Class CommonDataGridViewImageButtonCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' Given by the constructor. Paint, key and mouse handling all call into it, so it must not be
    ''' Nothing.
    ''' </summary>
    Private _dgv As CommonDataGridView
    ''' <summary>
    ''' Switches the painted button state between Hot and Normal.
    ''' </summary>
    Private _isMouseOver As Boolean
    Private _mouseLocation As Point
    Private _image As Image

    Private _drawingRectangleButton As Rectangle
    ' button drawing rectangle
    Private _drawingRectangleImage As Rectangle
    ' image drawing rectangle


    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="dgv"></param>
    Public Sub New(dgv As CommonDataGridView)
        MyBase.New()
        _dgv = dgv
        ' sets dgv the cell is attached to
    End Sub

    ''' <summary>
    ''' Property Image for the cell's button
    ''' </summary>
    Public Property Image() As Image
        Get
            Return _image
        End Get
        Set(value As Image)
            _image = value
        End Set
    End Property


    '=======================================================================
    ' Sub Paint
    '-----------------------------------------------------------------------
    'Button Cell Painting - 
    'Calculates drawing Rectangles and draw the buttons.
    '=======================================================================
    ''' <summary>
    ''' Calculates drawing Rectangles and draw the buttons
    ''' </summary>
    ''' <param name="graphics">The System.Drawing.Graphics used to paint.</param>
    ''' <param name="clipBounds">A System.Drawing.Rectangle that represents the area of the DataGridView that needs to be invalidated.</param>
    ''' <param name="cellBounds">A System.Drawing.Rectangle that contains the bounds of the System.Windows.Forms.DataGridViewCell being painted.</param>
    ''' <param name="rowIndex">The row index of the cell being painted.</param>
    ''' <param name="cellState">A bitwise combination of System.Windows.Forms.DataGridViewElementStates values that specifies the state of the cell.</param>
    ''' <param name="value">The data of the System.Windows.Forms.DataGridViewCell being painted.</param>
    ''' <param name="formattedValue">The formatted data of the System.Windows.Forms.DataGridViewCell being painted.</param>
    ''' <param name="errorText">An error message that is associated with the cell.</param>
    ''' <param name="cellStyle">A System.Windows.Forms.DataGridViewCellStyle that contains formatting and style information about the cell.</param>
    ''' <param name="advancedBorderStyle">A System.Windows.Forms.DataGridViewAdvancedBorderStyle that contains border styles for the cell being painted.</param>
    ''' <param name="paintParts">A bitwise combination of System.Windows.Forms.DataGridViewPaintParts values that specifies the parts of the cell to paint.</param>
    Protected Overrides Sub Paint(ByVal graphics As System.Drawing.Graphics, _
                                  ByVal clipBounds As Rectangle, _
                                  ByVal cellBounds As Rectangle, _
                                  ByVal rowIndex As Integer, _
                                  ByVal cellState As DataGridViewElementStates, _
                                  ByVal value As Object, _
                                  ByVal formattedValue As Object, _
                                  ByVal errorText As String, _
                                  ByVal cellStyle As DataGridViewCellStyle, _
                                  ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, _
                                  ByVal paintParts As DataGridViewPaintParts)


        ' The base text cell paints first, so the button is drawn over its background and text.
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)

        Dim adjustedCellBounds As Rectangle = cellBounds

        ' Shrinks the bounds by the border widths so the button stays inside the cell borders.
        Dim borders As Rectangle = Me.BorderWidths(advancedBorderStyle)
        adjustedCellBounds.X += borders.X
        adjustedCellBounds.Y += borders.Y
        adjustedCellBounds.Height -= borders.Height
        adjustedCellBounds.Width -= borders.Width

        ' Calculate real size and position of the cell's contents (from 0,0)
        Me.CalculateRenderDetail(graphics, adjustedCellBounds)
        ' Get minimum preferred size to show contents
        Dim contentsSize As Size = Me.GetPreferredSize(graphics, cellStyle, rowIndex, cellBounds.Size)

        ' Draws button
        RenderButton(graphics, adjustedCellBounds)

    End Sub

    ''' <summary>
    ''' Gets/sets the selection status for this cell 
    ''' used to establish whether a cell is current
    ''' </summary>
    Public Overrides Property Selected() As Boolean
        Get
            ' A cell outside any grid has row and column -1; Nothing converts to False here.
            If Me.RowIndex = -1 And Me.ColumnIndex = -1 Then
                Return Nothing
            End If
            ' Every read or write of Selected also sets ReadOnly, a side effect that keeps the
            ' cell out of text editing.
            MyBase.ReadOnly = True
            Return MyBase.Selected
        End Get
        Set(value As Boolean)
            If Me.RowIndex = -1 And Me.ColumnIndex = -1 Then
                Exit Property
            End If
            MyBase.ReadOnly = True
            MyBase.Selected = value
        End Set
    End Property


    Protected Overrides Sub OnKeyDown(e As KeyEventArgs, rowIndex As Integer)
        ' calls Virtual Function to fire Click event
        If (Not e.Alt And Not e.Control And Not e.Shift) AndAlso e.KeyCode = Keys.Space Then
            ' Only Space with no modifiers acts as a click; any other key combination keeps the
            ' base grid handling.
            _dgv.FireButtonClick(_dgv, New DataGridViewCellEventArgs(Me.ColumnIndex, rowIndex))
        Else
            MyBase.OnKeyDown(e, rowIndex)
        End If

    End Sub

    Protected Overrides Sub OnMouseEnter(rowIndex As Integer)
        _isMouseOver = True

        ' Repaint so the hover state change shows at once.
        _dgv.InvalidateCell(Me)
    End Sub

    Protected Overrides Sub OnMouseLeave(rowIndex As Integer)
        _isMouseOver = False

        _dgv.InvalidateCell(Me)
    End Sub

    Protected Overrides Sub OnMouseMove(e As DataGridViewCellMouseEventArgs)
        ' Relative to the cell, as given by the grid's cell mouse event.
        _mouseLocation = e.Location

        ' Layout is recomputed against the cell's displayed rectangle on every mouse move.
        Using g As Graphics = _dgv.CreateGraphics
            CalculateRenderDetail(g, _dgv.GetCellDisplayRectangle(Me.ColumnIndex, Me.RowIndex, True))
        End Using
    End Sub

    Protected Overrides Function GetPreferredSize(graphics As Graphics, cellStyle As DataGridViewCellStyle, rowIndex As Integer, constraintSize As Size) As Size
        ' Returns the image rectangle from the last layout; before any layout it is empty, 0 by 0.
        Return _drawingRectangleImage.Size
    End Function

    ''' <summary>
    ''' Calculates real size and position of the cell's contents
    ''' </summary>
    ''' <param name="g">Graphics context for measurements</param>
    ''' <param name="drawRectangle">Position and size of the cell</param>
    Private Sub CalculateRenderDetail(g As Graphics, drawRectangle As Rectangle)
        CalculateRenderDetailButton(g, drawRectangle)
    End Sub

    ''' <summary>
    ''' Renders the regular button
    ''' </summary>
    ''' <param name="g">A graphics context.</param>
    ''' <param name="drawRectangle">The bounds where the button will be painted.</param>
    Private Sub RenderButton(g As Graphics, drawRectangle As Rectangle)
        Dim buttonState As PushButtonState
        If _isMouseOver Then
            buttonState = PushButtonState.Hot
        Else
            buttonState = PushButtonState.Normal
        End If

        ' The focus cue is drawn only while this cell is the grid's current cell.
        ButtonRenderer.DrawButton(
                    g, _drawingRectangleButton, _image, _drawingRectangleImage, _dgv.CurrentCell Is Me, buttonState
                    )
    End Sub

End Class
