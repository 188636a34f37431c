Option Explicit On
Option Strict On

''' <summary>
''' One line of the budget report: a text (title, heading), a caption with its value in two
''' columns, a horizontal rule, an empty line or a page break. BudgetReportPrintDocument prints
''' the queued lines in order.
''' </summary>
Public Class BudgetReportPrintCommand

    Public ReadOnly Style As BudgetReportDocumentLineStyle
    Public ReadOnly Text As String = ""
    Public ReadOnly Value As String = ""
    ''' <summary>True where the caption names the value ("Name:"), False for a date or time beside a text.</summary>
    Public ReadOnly IsLabelled As Boolean
    Public ReadOnly Font As Font
    Public ReadOnly Justification As BudgetReportTextJustification = BudgetReportTextJustification.Left

    Public Sub New(ByVal Style As BudgetReportDocumentLineStyle)
        Me.Style = Style
    End Sub

    Public Sub New(ByVal Text As String)
        Me.New(Text, Nothing, BudgetReportTextJustification.Left)
    End Sub

    Public Sub New(ByVal Text As String, ByVal Font As Font)
        Me.New(Text, Font, BudgetReportTextJustification.Left)
    End Sub

    Public Sub New(ByVal Text As String, ByVal Font As Font, ByVal Justification As BudgetReportTextJustification)
        Me.Style = BudgetReportDocumentLineStyle.Text
        Me.Text = Text
        Me.Font = Font
        Me.Justification = Justification
    End Sub

    Public Sub New(ByVal Caption As String, ByVal Value As String, ByVal IsLabelled As Boolean)
        Me.Style = BudgetReportDocumentLineStyle.Text2Column
        Me.Text = Caption
        Me.Value = If(Value, "")
        Me.IsLabelled = IsLabelled
    End Sub

    Public Sub New(ByVal Caption As String, ByVal Value As String, ByVal Font As Font)
        Me.New(Caption, Value, True)
        Me.Font = Font
    End Sub

    ''' <summary>
    ''' The caption as printed in the left column.
    ''' </summary>
    Public ReadOnly Property CaptionText() As String
        Get
            If IsLabelled Then Return Text & ":"
            Return Text
        End Get
    End Property

End Class

''' <summary>
''' Prints the queued report lines page by page: the caption column takes a third of the width,
''' a page break or the bottom margin starts a new page. Each print (or preview) starts again from
''' the first line.
''' </summary>
Public Class BudgetReportPrintDocument
    Inherits Drawing.Printing.PrintDocument

    Private ReadOnly _Lines As BudgetReportPrintCommand()
    Private _NextLine As Integer
    Private ReadOnly _DefaultFont As New Font("Arial", 10)

    Public Sub New(ByVal Lines As Queue(Of BudgetReportPrintCommand))
        _Lines = Lines.ToArray
    End Sub

    Protected Overrides Sub OnBeginPrint(ByVal e As Drawing.Printing.PrintEventArgs)
        _NextLine = 0
        MyBase.OnBeginPrint(e)
    End Sub

    Protected Overrides Sub OnPrintPage(ByVal e As Drawing.Printing.PrintPageEventArgs)
        MyBase.OnPrintPage(e)
        Dim Area As Rectangle = e.MarginBounds
        Dim Y As Single = Area.Top
        Dim CaptionWidth As Single = Area.Width / 3.0!
        While _NextLine < _Lines.Length
            Dim Line As BudgetReportPrintCommand = _Lines(_NextLine)
            Dim LineFont As Font = If(Line.Font, _DefaultFont)
            Dim Height As Single = LineFont.GetHeight(e.Graphics)
            If Line.Style = BudgetReportDocumentLineStyle.PageBreak Then
                _NextLine += 1
                If Y > Area.Top Then Exit While
                Continue While
            End If
            If Y + Height > Area.Bottom AndAlso Y > Area.Top Then Exit While
            Select Case Line.Style
                Case BudgetReportDocumentLineStyle.Text
                    Dim Format As New StringFormat
                    Select Case Line.Justification
                        Case BudgetReportTextJustification.Centered : Format.Alignment = StringAlignment.Center
                        Case BudgetReportTextJustification.Right : Format.Alignment = StringAlignment.Far
                    End Select
                    e.Graphics.DrawString(Line.Text, LineFont, Brushes.Black, New RectangleF(Area.Left, Y, Area.Width, Height), Format)
                Case BudgetReportDocumentLineStyle.Text2Column
                    e.Graphics.DrawString(Line.CaptionText, LineFont, Brushes.Black, New RectangleF(Area.Left, Y, CaptionWidth, Height))
                    e.Graphics.DrawString(Line.Value, LineFont, Brushes.Black, New RectangleF(Area.Left + CaptionWidth, Y, Area.Width - CaptionWidth, Height))
                Case BudgetReportDocumentLineStyle.GraphicHorizontalLine
                    e.Graphics.DrawLine(Pens.Black, Area.Left, Y + Height / 2, Area.Right, Y + Height / 2)
            End Select
            Y += Height
            _NextLine += 1
        End While
        e.HasMorePages = _NextLine < _Lines.Length
    End Sub

End Class
