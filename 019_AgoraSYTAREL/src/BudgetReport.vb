' Builds a printable budget report from a window holding a tree of one connection's budget items
' plus report options. The constructor fixes the style: with no workbook list the report covers
' the node that is selected in the console tree, and with a list it covers those workbooks. On
' load the form copies the connection into its own tree and finds the console's selected node
' again in it. Print and Print Preview each call SynchronisePrintDocument, which rebuilds a queue
' of print commands (title, date, rule, body) and wraps it in a BudgetReportPrintDocument. Window
' sizes for the form and for the preview dialog are restored on show and saved on close or resize.
Imports System.Drawing.Printing
Imports Agora
Imports Agora.Needle
Imports Agora.Console
Imports Xceed.FileSystem
Imports Agora.Common.XLSharp
Public Class BudgetReport

    Private Enum FormStyle As Integer
        BudgetReport = 0
        WorkbookReport = 1
    End Enum

    Private _ConnectionIndex As Integer
    ''' <summary>
    ''' Taken once in the constructor and used for the window title and the tree root, whereas the
    ''' Connection property below reads ConnectionData again on each call.
    ''' </summary>
    Private _ConnectionClone As TreeItemConnection

    Private _WindowMetrics As WindowMetricDetail

    Private ReadOnly Property Connection() As TreeItemConnection
        Get
            ' Looked up again on each call by index, so it reflects whatever ConnectionData holds
            ' at that moment.
            Return ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private _PrintPreviewDialog As PrintPreviewDialog
    Private _WindowMetricsPreview As WindowMetricDetail  'Dim's the default window metrics details for the Preview screen
    Private _IsWindowMetricLoading As Boolean
    Private _PrintDocument As BudgetReportPrintDocument
    Private _LineQueue As Queue(Of BudgetReportPrintCommand)
    ''' <summary>
    ''' Stays Nothing unless Synchronise matches the console's selection in this form's tree.
    ''' </summary>
    Private _SelectedNode As TreeItemBase

    Private _Style As FormStyle
    Private _Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)
    Private _Title As String

    ''' <summary>
    ''' Workbooks Nothing reports the node selected in the tree (and, as chosen, its descendants);
    ''' a list reports those workbooks. TitleKey is the translation key of the title.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer, ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook), ByVal TitleKey As String)
        InitializeComponent()
        _ConnectionIndex = ConnectionIndex
        _ConnectionClone = SytarelMain.ConnectionData(ConnectionIndex)
        _Workbooks = Workbooks
        ' A Nothing list selects the node-based report; any list, even an empty one, selects the
        ' workbook report.
        _Style = If(Workbooks Is Nothing, FormStyle.BudgetReport, FormStyle.WorkbookReport)
        _Title = oAgora.Translate(TitleKey)
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        InitialiseForm()
        Synchronise()
    End Sub

    Private Sub BudgetReport_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState <> FormWindowState.Normal Then Return
        ' In the Normal window state only the width can change, because the height is set back to
        ' the minimum height.
        If Me.Height <> Me.MinimumSize.Height Then Me.Height = Me.MinimumSize.Height
    End Sub


    Private Sub InitialiseForm()
        oAgora.FormTranslate(Me)
        ' Must run before Synchronise so the saved size and position are applied before the tree
        ' is filled.
        oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
    End Sub


    Private Sub Synchronise()
        Me.Icon = oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Budget Report", IconManager.IconStyle.small)
        Me.Text = _Title & " [" & _ConnectionClone.Text & "]"

        oConsole.StatusForm.Message = oAgora.Translate("@DISPLAY_UPDATE")
        tvBudgetItem.Initialise()

        'initialise / remove all
        tvBudgetItem.Nodes.Clear()

        'add the year node
        tvBudgetItem.BeginUpdate()

        'we shall allow this form to edit the connection, even though a structure change will not happen here
        Dim eNode As New Agora.Console.TreeNodeExtender(_ConnectionClone)

        ' The connection becomes the only root node, so its FullPath is just its own text.
        tvBudgetItem.Nodes.Add(eNode)
        tvBudgetItem.EndUpdate()

        'Following logic adapted from members frm Console and BudgetFileMan
        'used to pick the node that was selected and set it as the selected node.
        Dim eNodeCurrent As Agora.Console.TreeNodeExtender = oConsole.GetSelectedNode
        If Not eNodeCurrent Is Nothing Then

            ' Default result is the last path segment, kept if the loop below finds no segment
            ' equal to the root text.
            Dim strNodeCurrent As String = eNodeCurrent.FullPath.Substring(eNodeCurrent.FullPath.LastIndexOf("\"c) + 1)

            Try
                Dim astrTruncatedNodeParts() As String = eNodeCurrent.FullPath.Split("\"c)
                Dim strTruncatedPath As String = ""
                Dim i As Integer
                ' Builds the path prefix segment by segment until it reaches the connection's
                ' text, then keeps the rest as the path inside the connection. Example: a console
                ' path "Conn\Budget\Group" with root text "Conn" gives the prefix "Conn\" (length
                ' 5) and the result "Budget\Group".
                For i = 0 To astrTruncatedNodeParts.Length - 1
                    strTruncatedPath = strTruncatedPath & astrTruncatedNodeParts(i) & "\"
                    If astrTruncatedNodeParts(i) = eNode.Text Then
                        strNodeCurrent = eNodeCurrent.FullPath.Substring(strTruncatedPath.Length)
                        Exit For
                    End If
                Next i
            Catch ex As Exception
                ' Reached when the connection itself is selected. For "Conn" the prefix "Conn\" is
                ' longer than the path, so Substring throws and the result falls back to "Conn",
                ' which then equals eNode.FullPath below.
                strNodeCurrent = eNodeCurrent.FullPath.Substring(eNodeCurrent.FullPath.LastIndexOf("\"c) + 1)
            End Try

            If eNode.FullPath = strNodeCurrent Then
                _SelectedNode = eNode.ConsoleTreeItemGet
            Else
                Try
                    ' Finds the node by its relative path, then takes the child of that node's
                    ' parent at the console node's index. Any failure is swallowed and leaves
                    ' _SelectedNode unchanged.
                    Dim eNodeAtCurrentIndex As NeedleTreeNode = oNeedle.FormsControlFunctions.FindNode(eNode, strNodeCurrent).Parent.Nodes.Item(eNodeCurrent.Index)

                    If Not eNodeAtCurrentIndex Is Nothing Then
                        _SelectedNode = CType(eNodeAtCurrentIndex, Agora.Console.TreeNodeExtender).ConsoleTreeItemGet
                    End If
                Catch ex As Exception
                End Try
            End If
        End If

        ' In the workbook style the node-scope options do not apply, so their group is disabled.
        If _Style = FormStyle.WorkbookReport Then grpNodes.Enabled = False

        ' Closes the status form whose message was set at the start of this method.
        oConsole.StatusForm.Close()
    End Sub

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        Dim dlgPrint As New PrintDialog
        dlgPrint.AllowSomePages = True
        dlgPrint.ShowHelp = True

        AddHandler dlgPrint.HelpRequest, AddressOf cmdHelp_Click

        Try
            SynchronisePrintDocument()

            ' If the document could not be built it is Nothing, and the print dialog is not shown.
            dlgPrint.Document = _PrintDocument
            If _PrintDocument IsNot Nothing AndAlso dlgPrint.ShowDialog = Windows.Forms.DialogResult.OK Then

                _PrintDocument.Print()
                ' The form closes only after a confirmed print, and its window size is saved as it
                ' closes.
                Finish()

            End If
        Finally
            RemoveHandler dlgPrint.HelpRequest, AddressOf cmdHelp_Click
        End Try
    End Sub

    Private Sub cmdPrintPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintPreview.Click
        Try
            ' A new dialog is built on each click and disposed in the inner Finally, so handlers
            ' and translations never carry over from one preview to the next.
            InitialisePrintPreviewDialog()

            _PrintPreviewDialog.Icon = oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Budget Report", IconManager.IconStyle.small)

            AddHandler _PrintPreviewDialog.Shown, AddressOf PrintPreviewDialog_Shown
            AddHandler _PrintPreviewDialog.Resize, AddressOf PrintPreviewDialog_Resize

            Try
                SynchronisePrintDocument()

                _PrintPreviewDialog.Document = _PrintDocument
                _PrintPreviewDialog.ShowDialog()

            Finally
                RemoveHandler _PrintPreviewDialog.Shown, AddressOf PrintPreviewDialog_Shown
                RemoveHandler _PrintPreviewDialog.Resize, AddressOf PrintPreviewDialog_Resize

                _PrintPreviewDialog.Dispose()
                _PrintPreviewDialog = Nothing
            End Try
        Catch ex As System.Exception

            ' Any exception while building or showing the preview is reported with this one
            ' message.
            oNeedle.SafeMessage(oAgora.Translate("@NO_PRINTER_IN"), "", MessageBoxButtons.OK, MessageBoxIcon.Error, Nothing)

        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

    Private Sub InitialisePrintPreviewDialog()
        _PrintPreviewDialog = New PrintPreviewDialog
        oAgora.FormTranslate(_PrintPreviewDialog)

        'Not the best window title to use perhaps, but the next best choice and certainly more informative that "Print Preview"
        _PrintPreviewDialog.Text = _Title

        ' Reaches the standard preview toolbar items by their built-in names to translate them.
        ' The print button is hidden, so printing happens only through cmdPrint.
        Dim ctl As ToolStrip = _PrintPreviewDialog.Controls.Item("toolStrip1")
        ctl.Items("printToolStripButton").Visible = False
        ctl.Items("zoomToolStripSplitButton").Text = oAgora.Translate("@ZOOM")
        CType(ctl.Items("zoomToolStripSplitButton"), System.Windows.Forms.ToolStripSplitButton).DropDown.Items("autoToolStripMenuItem").Text = oAgora.Translate("@AUTO")

        ctl.Items("closeToolStripButton").Text = oAgora.Translate("@CLOSE&")
        ctl.Items("onepageToolStripButton").ToolTipText = oAgora.Translate("@PAGE_ONE")
        ctl.Items("twopagesToolStripButton").ToolTipText = oAgora.Translate("@PAGE_TWO")
        ctl.Items("threepagesToolStripButton").ToolTipText = oAgora.Translate("@PAGE_THREE")
        ctl.Items("fourpagesToolStripButton").ToolTipText = oAgora.Translate("@PAGE_FOUR")
        ctl.Items("sixpagesToolStripButton").ToolTipText = oAgora.Translate("@PAGE_SIX")
        ctl.Items("pageToolStripLabel").Text = oAgora.Translate("@PAGE&")
        ctl = Nothing

        _PrintPreviewDialog.UseAntiAlias = True

    End Sub

    Private Sub PrintPreviewDialog_Shown(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frm As PrintPreviewDialog = CType(sender, PrintPreviewDialog)

        Try
            ' The flag stops the Resize events raised by LoadToForm from saving the half-applied
            ' size back into _WindowMetricsPreview.
            _IsWindowMetricLoading = True
            oNeedle.WindowMetrics.LoadToForm(frm, _WindowMetricsPreview)
        Finally
            _IsWindowMetricLoading = False
        End Try
    End Sub

    Private Sub PrintPreviewDialog_Resize(ByVal sender As Object, ByVal e As System.EventArgs)

        If _IsWindowMetricLoading Then Return
        ' Each resize by the user is saved straight away, because the dialog is disposed without a
        ' later save.
        oNeedle.WindowMetrics.SaveFromForm(_PrintPreviewDialog, _WindowMetricsPreview)

    End Sub

    Private Sub SynchronisePrintDocument()
        ' The queue and document are rebuilt on each call, so a change to the tree selection or
        ' the check boxes since the last print takes effect.
        _LineQueue = New Queue(Of BudgetReportPrintCommand)
        _PrintDocument = Nothing

        Try
            With _LineQueue
                'add title

                .Enqueue(New BudgetReportPrintCommand(_Title, New Font(oAgora.Direct.LocalClient.Engine.Language.CurrentFont, 20), BudgetReportTextJustification.Centered))
                .Enqueue(New BudgetReportPrintCommand(oAgora.Translate("@DATE_TIME") & " : " & Now.ToString))
                .Enqueue(New BudgetReportPrintCommand(BudgetReportDocumentLineStyle.GraphicHorizontalLine))
                .Enqueue(New BudgetReportPrintCommand(BudgetReportDocumentLineStyle.TextEmptyLine))

                'add body

                Select Case _Style
                    Case FormStyle.BudgetReport
                        ' Only these four node styles are cast to IBudgetReportDocumentPrintable.
                        ' If no node was matched, _SelectedNode is Nothing, reading Style throws,
                        ' and the Catch below handles it.
                        Select Case _SelectedNode.Style
                            Case TreeItemStyle.Budget, TreeItemStyle.Group, TreeItemStyle.Workbook, TreeItemStyle.StoredFile
                                CType(_SelectedNode, IBudgetReportDocumentPrintable).UpdateQueue(_LineQueue, optSelectedNodeAndDescendants.Checked, chkIncludeHistory.Checked, chkIncludeNotes.Checked)
                            Case Else
                                oAgora.Debug.Warning("Unhandled selected node style", _SelectedNode.Style.ToString)
                                ' Leaves without building a new document, so _PrintDocument stays
                                ' Nothing.
                                Return
                        End Select

                    Case FormStyle.WorkbookReport

                        ' A page break goes between workbooks but not after the last one. For
                        ' example, three workbooks get two breaks, after the first and after the
                        ' second.
                        For i As Integer = 0 To _Workbooks.Count - 1
                            _Workbooks(i).UpdateQueue(Connection, CStr(_Workbooks(i).Tag), _LineQueue, optSelectedNodeAndDescendants.Checked, chkIncludeHistory.Checked, chkIncludeNotes.Checked)

                            If i <> _Workbooks.Count - 1 Then
                                .Enqueue(New BudgetReportPrintCommand(BudgetReportDocumentLineStyle.PageBreak))
                            End If

                        Next

                End Select

            End With

            ' Reached only when the whole body was queued without an exception.
            _PrintDocument = New BudgetReportPrintDocument(_LineQueue)

        Catch ex As System.Exception
            ' Exceptions are logged and not rethrown; _PrintDocument then stays Nothing.
            oAgora.Debug.Warning(ex.Message)
        End Try
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        oAgora.HelpDisplay("SYTAREL:BudgetReport")
    End Sub

    Private Sub Finish()
        ' Saves the window size before closing, so the next time the form opens, LoadToForm can
        ' restore it.
        oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
        Me.Close()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Finish()
    End Sub

    Private Sub tvBudgetItem_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvBudgetItem.BeforeExpand
        ' Returns early while an expansion is already running, so nested BeforeExpand events
        ' raised during Expand do not start it again.
        If _Expanding Then Exit Sub

        _Expanding = True

        Dim ProcessingCancelled As Boolean

        Dim xNode As Agora.Console.TreeNodeExtender = e.Node

        ' Expand decides whether the node may open. If processing was cancelled, the node is still
        ' opened but is first synchronised again.
        If xNode.ConsoleTreeItemGet.Expand(ProcessingCancelled, Nothing) Then
            e.Cancel = False
            If ProcessingCancelled Then
                xNode.Synchronise()
            End If
        Else
            e.Cancel = True
        End If

        _Expanding = False
    End Sub

#Region " Member Variables "

    Dim _Expanding As Boolean      'Blocks recursive expand loop

#End Region

End Class
