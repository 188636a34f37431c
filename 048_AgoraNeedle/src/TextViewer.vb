''' <summary>
''' This provides ANOTHER multi line data display that can be: printed, saved to text file, etc...
''' </summary>
Public Class TextViewer

    ''' <summary>
    ''' Window size and position record from the caller; loaded into the form on construction and
    ''' written back only when Close is clicked.
    ''' </summary>
    Private _WindowMetrics As WindowMetricDetail

    Public Sub New(ByVal WindowMetrics As WindowMetricDetail, ByVal WrapText As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        txtMessage.WordWrap = WrapText
        ' Keeps the check box in step with the initial wrap setting; its CheckedChanged handler
        ' drives WordWrap after that.
        chkWrapText.Checked = WrapText
        _WindowMetrics = WindowMetrics 'Set metric info
        NeedleMain.WindowMetrics.LoadToForm(Me, _WindowMetrics) 'Load metric info
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        NeedleMain.WindowMetrics.SaveFromForm(Me, _WindowMetrics) 'Save model screen info
        Me.Close()
    End Sub

    Private Sub chkWrapText_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkWrapText.CheckedChanged
        txtMessage.WordWrap = CType(sender, System.Windows.Forms.CheckBox).Checked
    End Sub

    ''' <summary>
    ''' Print state shared between cmdPrint_Click and PrintDocument_PrintPage: the split lines, the
    ''' index of the next line to print across pages, and the font.
    ''' </summary>
    Private PrintFont As Font
    Private PrintData() As String
    Private PrintDataLineIndex As Integer
    ''' <summary>
    ''' Set on every print click, even when the dialog is cancelled; TextViewer_Closing consumes it
    ''' by cancelling one close request.
    ''' </summary>
    Private IsPrintClicked As Boolean
    Public FormIcon As Icon = Nothing
    Private _PdfPrinters As List(Of String)

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Try
            ' CR LF pairs become CR and the text is split on CR, so "a", CR LF, "b" gives two
            ' lines; a trailing line break yields an empty last entry.
            PrintData = txtMessage.Text.Replace(ControlChars.CrLf, ControlChars.Cr).Split(ControlChars.Cr)
            PrintDataLineIndex = 0
            PrintFont = txtMessage.Font
            IsPrintClicked = True


            Dim Result As Boolean
            Dim PrintDLG As New PrintDialog
            Dim PrintDoc As New Drawing.Printing.PrintDocument
            Dim c As Integer

            ' Reopens the dialog while the chosen printer matches a name in _PdfPrinters, compared
            ' case-insensitively, warning first each time.
            Do
                Result = True
                PrintDLG.Document = PrintDoc

                If PrintDLG.ShowDialog = DialogResult.OK Then
                    For c = 0 To _PdfPrinters.Count - 1
                        If PrintDLG.PrinterSettings.PrinterName.ToUpper = _PdfPrinters(c).ToUpper Then
                            SafeMessage(oAgora.Translate("@PRINTER_SELBAD"), "", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, Nothing)
                            Result = False
                            Exit For
                        End If
                    Next
                Else
                    Exit Sub
                End If

            Loop Until Result

            ' A new PrintDocument is made per click, so the handler is attached to it once.
            AddHandler PrintDoc.PrintPage, AddressOf PrintDocument_PrintPage
            PrintDoc.Print()

        Catch ex As Exception
            oAgora.Debug.Warning("Print Failed", ex.Message)
        End Try
    End Sub

    Private Sub PrintDocument_PrintPage(ByVal sender As Object, ByVal ev As Drawing.Printing.PrintPageEventArgs)
        Dim y As Single
        Dim Line As Integer
        Dim Pages As Single
        Dim PrintText As String

        Dim x As Single = ev.MarginBounds.Left
        y = ev.MarginBounds.Top
        Pages = (ev.MarginBounds.Height / PrintFont.GetHeight(ev.Graphics))

        ' Line starts at 0 on each page, while PrintDataLineIndex carries on from the previous
        ' page.
        While Line < Pages
            If PrintDataLineIndex > PrintData.Length - 1 Then
                Exit While 'End of document
            End If

            PrintText = PrintData(PrintDataLineIndex)
            ev.Graphics.DrawString(PrintText, PrintFont, Brushes.Black, x, _
                  y + (Line * PrintFont.GetHeight(ev.Graphics)), New StringFormat())
            Line += 1
            PrintDataLineIndex += 1
        End While

        ' While unprinted lines remain another page is requested and this handler runs again.
        If PrintDataLineIndex <= PrintData.Length - 1 Then
            ev.HasMorePages = True
        Else
            ev.HasMorePages = False
        End If
    End Sub

    Private Sub TextViewer_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Cancels only the first close after a print click and clears the flag, so the next close
        ' request goes through.
        If IsPrintClicked Then
            IsPrintClicked = False
            e.Cancel = True
        End If
    End Sub

    Private Sub cmdSaveToFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSaveToFile.Click
        Dim dlgSaveAs As New SaveFileDialog()

        dlgSaveAs.Filter = oAgora.Translate("@FILE_FILTER1", "@FILE_TEXT", "txt")
        dlgSaveAs.FilterIndex = 1
        dlgSaveAs.RestoreDirectory = True
        dlgSaveAs.OverwritePrompt = True

        If dlgSaveAs.ShowDialog() = DialogResult.OK Then
            StringToFile(txtMessage.Text, dlgSaveAs.FileName)
        End If
    End Sub

    Private Sub TextViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        oAgora.FormTranslate(Me)

        ' An icon set through FormIcon before the form loads wins over the stock viewer icon.
        If FormIcon Is Nothing Then
            Me.Icon = NeedleMain.ResourceManager.IconGet(NeedleMain.IconHashTable, "Text Viewer", IconManager.IconStyle.Xp32)
        Else
            Me.Icon = FormIcon
        End If

        _PdfPrinters = New List(Of String)

        Dim s As String = oAgora.Client.GetValue("LS_SYS", "PDFDevice")

        ' Double spaces are collapsed, then both the single-spaced and space-doubled forms are
        ' kept, so "A  B" yields "A B" and "A  B"; an empty setting rejects no printer.
        s = s.Replace("  ", " ")

        If s <> "" Then
            _PdfPrinters.Add(s)
            _PdfPrinters.Add(s.Replace(" ", "  "))
        End If


    End Sub
End Class
