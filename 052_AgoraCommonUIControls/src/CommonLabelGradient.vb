' Paints a label as a vertical gradient from the active-caption colour to the gradient-caption
' colour, with its text drawn at the top-left in the system caption font and colour.
#Region "Imports"

Imports System.Drawing.Drawing2D

#End Region

Public Class CommonLabelGradient
    Inherits Label

#Region "Methods"

    Private Sub csLabelGradient_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Dim rect As Rectangle = New Rectangle(0, 0, Me.Width, Me.Height)
        Using Brush As New System.Drawing.Drawing2D.LinearGradientBrush(rect, SystemColors.ActiveCaption, SystemColors.GradientActiveCaption, LinearGradientMode.Vertical)
            ' The fill covers the whole control, so the label's own Font, ForeColor and TextAlign
            ' have no visible effect.
            e.Graphics.FillRectangle(Brush, 0, 0, Me.Width, Me.Height)
            e.Graphics.DrawString(Me.Text, SystemFonts.CaptionFont, SystemBrushes.ActiveCaptionText, 0.0F, 0.0F)
        End Using
    End Sub

#End Region

End Class
