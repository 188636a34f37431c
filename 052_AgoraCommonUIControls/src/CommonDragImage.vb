' Shows a single row of images and strings laid out left to right, and resizes itself to fit them.
' Add appends an item and recomputes the size, and changing the font recomputes it as well. Paint
' walks the same list in the same order, advancing x by each item's width, so the drawn items line
' up with the computed size. Items that are neither Image nor String are skipped by both paint and
' sizing.
Imports System.ComponentModel
Imports System.Drawing

Public Class CommonDragImage

    Private _item As List(Of Object) = New List(Of Object)

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Clearing neither resizes nor repaints the control, so it keeps its previous size until the
    ''' next Add or font change.
    ''' </summary>
    Public Sub Clear()
        _item.Clear()
    End Sub

    Public Sub Add(ByVal img As Image)
        _item.Add(img)
        CalculateSize()
    End Sub

    Public Sub Add(ByVal s As String)
        _item.Add(s)
        CalculateSize()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim x As Single = 0.0F
        Dim img As Image
        Dim s As String
        For i As Integer = 0 To _item.Count - 1
            If TypeOf (_item(i)) Is Image Then
                img = CType(_item(i), Image)
                ' Images are centred vertically within the height minus the 2 px margin. For
                ' example, a 20 px control with a 16 px image draws at y = (20-2-16)\2 = 1.
                e.Graphics.DrawImage(img, x, (Me.Height - 2 - img.Height) \ 2, img.Width, img.Height)
                x += img.Width
            ElseIf TypeOf (_item(i)) Is String Then
                s = CStr(_item(i))
                ' Strings are drawn in black at the top edge, and their measured width moves the
                ' next item along.
                e.Graphics.DrawString(s, Me.Font, Brushes.Black, x, 0.0F)
                x += e.Graphics.MeasureString(s, Me.Font).Width
            End If
        Next
    End Sub

    Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
        MyBase.OnFontChanged(e)
        CalculateSize()
    End Sub

    ''' <summary>
    ''' Width is the sum of the item widths + 2 and height is the tallest item + 2, so an empty list
    ''' gives 2x2. For example, a 16 px image next to text 40.3 px wide gives w = 58.3, which CInt
    ''' rounds to 58.
    ''' </summary>
    Private Sub CalculateSize()
        Dim w As Single = 0.0F
        Dim h As Single = 0.0F
        Dim img As Image
        Dim s As String
        For i As Integer = 0 To _item.Count - 1
            If TypeOf (_item(i)) Is Image Then
                img = CType(_item(i), Image)
                w += img.Width
                If img.Height > h Then
                    h = img.Height
                End If
            ElseIf TypeOf (_item(i)) Is String Then
                s = CStr(_item(i))
                Using g As Graphics = Me.CreateGraphics
                    Dim size As SizeF = g.MeasureString(s, Me.Font)
                    w += size.Width
                    If size.Height > h Then
                        h = size.Height
                    End If
                End Using
            End If
        Next
        h += 2
        w += 2.0F
        Me.Size = New Size(CInt(w), CInt(h))
    End Sub

End Class
