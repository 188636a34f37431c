' Shows every workbook under the console's selected tree node as one row of a spreadsheet grid,
' with fixed columns followed by one column per user-defined field, and lets the user edit, clear,
' delete, print, open and dispatch them. Loading runs Form_Load, then InitialiseForm, then
' Synchronise, which crawls the tree into _Workbooks and loads the user-defined field values, then
' SynchroniseGrid, which builds the columns and fills each cell through SynchroniseGridText. Edits
' start from the floating "..." button or the Delete key. Changes to fixed fields pass through
' WriteSafe inside one database transaction. User-defined field values are written one at a time
' as they change. Grid rows can be sorted or removed, so every row keeps its index into _Workbooks
' in a cell tag, and all lookups go through that tag.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win
Imports Agora.Needle
Imports Agora.Console
Imports Agora.Engine

Partial Public Class GridView

    ''' <summary>
    ''' Each member's value is also the grid column index of that field, so the enum order must
    ''' match the column layout built in SynchroniseGrid. CountNonUserDefinedFields (14) is both the
    ''' number of fixed columns and the index of the first user-defined field column.
    ''' </summary>
    Private Enum ColumnItem
        Path
        Name
        ProcessingStatus
        Profile
        FileStatus
        ContactName
        DispatchFilePath
        Comments
        NotesWorksheet
        DateDue
        DateDispatched
        DateReceived
        DateValidated
        DateTransferred
        CountNonUserDefinedFields
    End Enum

    ''' <summary>
    ''' Selects how the shared frmLookup dialog behaves; the resize, validation and ProcessData
    ''' handlers all branch on _LookupStyle.
    ''' </summary>
    Private Enum LookupStyle
        DateTimePicker
        TextBoxMultiline
        ListViewWithInstruction
        InputText
        InputNumeric
        InputDateTime
    End Enum

    ''' <summary>
    ''' Names the grid column whose cell Tag carries each per-row value. Column 0 holds the row's
    ''' index into _Workbooks, column 1 holds whether the row may be edited, and column 4 holds
    ''' whether it may be deleted. SynchroniseGrid sets all three.
    ''' </summary>
    Private Enum TagDataColumnIndex
        OriginalIndex = 0
        IsEditable = 1
        IsDeletable = 4
    End Enum

    ''' <summary>
    ''' Per-workbook bookkeeping stored in the workbook's Tag. It is a Structure, so reading the Tag
    ''' gives a copy, and any change must be assigned back to the Tag to take effect, as MarkClear,
    ''' MarkDelete and WriteSafe do.
    ''' </summary>
    Private Structure WorkbookTagData
        Public Sub New(ByVal DataIndex As Integer, ByVal Path As String)
            _DataIndex = DataIndex
            _Path = Path
        End Sub

        Public Property Path As String
        Public Property DataIndex As Integer
        Public Property IsDeleted As Boolean
        Public Property IsMarked As Boolean
    End Structure

    ''' <summary>
    ''' The dialog for one product connection of the tree.
    ''' </summary>
    Public Sub New(ByVal ConnectionIndex As Integer)
        InitializeComponent()
        ' Only the index is kept. The live connection is looked up again through the Connection
        ' property each time it is needed.
        _ConnectionIndex = ConnectionIndex
    End Sub

    ''' <summary>
    ''' Index into SytarelMain.ConnectionData; the Connection property resolves it on every call.
    ''' </summary>
    Private _ConnectionIndex As Integer
    Private _ConnectionClone As TreeItemConnection

    Private _WindowMetrics As WindowMetricDetail

    ''' <summary>
    ''' Tree item that the grid is built from, resolved in Synchronise from the console's selected
    ''' node; Nothing means no data to show.
    ''' </summary>
    Private _SelectedNode As TreeItemBase
    ''' <summary>
    ''' Set while Finish is running, so the Closing event that Me.Close raises does not run Finish a
    ''' second time.
    ''' </summary>
    Private _IsFormClosing As Boolean
    ''' <summary>
    ''' Set after any database write, so Finish or the lookup path calls Connection.Reset to reload
    ''' the data from the store.
    ''' </summary>
    Private _IsWriteOccurred As Boolean
    Private ToolTip As System.Windows.Forms.ToolTip
    ''' <summary>
    ''' Cell under the mouse when the tooltip was last set, so the tooltip is rebuilt only when the
    ''' pointer moves to another cell.
    ''' </summary>
    Private _LastToolTipCellRange As CellRange
    ''' <summary>
    ''' Width of the sort arrow image, added to a column's width whenever that column shows a sort
    ''' indicator, so the arrow does not cover the header text.
    ''' </summary>
    Private _SortIndicatorPictureWidth As Integer

    ''' <summary>
    ''' Workbooks in crawl order. A workbook's position here is its DataIndex and never changes,
    ''' while its grid row may move when sorted or be removed.
    ''' </summary>
    Private _Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)
    ''' <summary>
    ''' User-defined field definitions, one per column after the fixed columns, taken in the order
    ''' of the first workbook's value list.
    ''' </summary>
    Private _Udfs As List(Of VbmUserDefinedField)
    ''' <summary>
    ''' Parallel to _Workbooks. Entry i holds workbook i's user-defined field values in the same
    ''' order as _Udfs, so _WorkbookUdfValues(DataIndex)(UdfIndex) is the value for one cell.
    ''' </summary>
    Private _WorkbookUdfValues As List(Of List(Of VbmUserDefinedFieldBudgetItemValue))
    ''' <summary>
    ''' For each profile Guid, one list of allowed values per user-defined field. An empty inner
    ''' list means the field takes free input of its type instead of a pick from a list.
    ''' </summary>
    Private _UdfValues As SortedDictionary(Of String, List(Of List(Of String)))
    ''' <summary>
    ''' Column widths restored from the client settings. Nothing, or a list shorter than the column
    ''' count, makes the remaining columns use their preferred width.
    ''' </summary>
    Private _DefaultColumnWidths As List(Of Single)

    ''' <summary>
    ''' Created at run time by InitialiseAssistFloating and moved over the hovered editable cell by
    ''' fps_MouseMove. Its Tag holds the CellRange that was hovered.
    ''' </summary>
    Private cmdAssistFloating As Button

    Private WithEvents frmLookup As LookupControl
    Private WithEvents dtpLookup As ucDateTimePicker
    Private WithEvents txtLookup As TextBox
    Private WithEvents lvLookup As ListView
    Private WithEvents chkShowTime As CheckBox
    Private WithEvents dtpLookupSystem As System.Windows.Forms.DateTimePicker
    Private lblInstruction As Label
    Private LookupWindowMetrics As WindowMetricDetail
    Private _LookupStyle As LookupStyle

    ''' <summary>
    ''' Re-entry guard shared by the column width handler, the date picker sync and RefreshData.
    ''' Each sets it only around changes that would otherwise raise the same handler again.
    ''' </summary>
    Private _IsIgnoreEvents As Boolean
    ''' <summary>
    ''' Holds the form most recently created by GetForm and is cleared in Form_Closed.
    ''' </summary>
    Private Shared _Instance As GridView
    ''' <summary>
    ''' Makes Finish skip saving metrics and widths when the form is closed because there was
    ''' nothing to show.
    ''' </summary>
    Private _IsAborting As Boolean

    ''' <summary>
    ''' Each call builds a new form and replaces the shared instance; earlier instances are not
    ''' closed here.
    ''' </summary>
    Public Shared Function GetForm(ByVal ConnectionIndex As Integer) As GridView
        _Instance = New GridView(ConnectionIndex)
        Return _Instance
    End Function

    ''' <summary>
    ''' Used when loading finds no workbooks. The flag stops Finish from saving state, and
    ''' Form_Closed is called directly so the controller is told and the form is disposed.
    ''' </summary>
    Public Sub Abort()
        _IsAborting = True
        Me.Close()
        Form_Closed(Nothing, Nothing)
    End Sub

    Private ReadOnly Property Connection As TreeItemConnection
        Get
            ' Returns whatever ConnectionData holds at the index now, so it can be Nothing once
            ' the connection is gone, which Form_Closed checks for.
            Return SytarelMain.ConnectionData(_ConnectionIndex)
        End Get
    End Property

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Finish()
    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The controller is told only when a connection still exists at _ConnectionIndex.
        If Not Connection Is Nothing Then Connection.FormControllers.GridView.FormClosed()
        _Instance = Nothing
        Me.Dispose()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        InitialiseForm()
        Synchronise()
    End Sub

    ''' <summary>
    ''' Order matters. RestoreDefaultValues must fill _DefaultColumnWidths before SynchroniseGrid,
    ''' which runs later from Synchronise, reads it to size the columns.
    ''' </summary>
    Private Sub InitialiseForm()
        SytarelMain.oAgora.FormTranslate(Me)
        SytarelMain.oNeedle.WindowMetrics.LoadToForm(Me, _WindowMetrics)
        InitialiseToolStrip()
        RestoreDefaultValues()
        InitialiseGrid()
        SytarelMain.SpreadInputMapInitialise(fps)
    End Sub

    Private Sub InitialiseToolStrip()
        tsbEdit.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Manage Workbooks", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbDelete.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Delete", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbViewFile.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "OtherDocumentTypeXls", IconManager.IconStyle.Classic).ToBitmap
        tsbDispatchViaEmail.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Dispatch Via Email", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbDispatchViaFileSystem.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Dispatch to File System", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbPrint.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Budget Report", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbReminders.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Reminders", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbAutosize.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Fit To Size", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbSelectAllColumns.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Table Select All", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbSelectColumns.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Table Select Column", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbHelp.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Help", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
        tsbClose.Image = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Exit", IconManager.IconStyle.ColourXpTbSeven).ToBitmap
    End Sub

    Private Sub Synchronise()
        Me.Icon = SytarelMain.oNeedle.ResourceManager.IconGet(SytarelMain.IconHashTable, "Grid View", IconManager.IconStyle.ColourXpSeven)
        ' _ConnectionClone is read here and in the report metric keys; it must be assigned before
        ' Form_Load runs.
        Me.Text = SytarelMain.oAgora.Translate("@BGT_GRIDVIEW") & " [" & _ConnectionClone.Text & "]"

        Try
            ' The status form is closed in the Finally block, whether loading finishes, aborts or
            ' throws.
            SytarelMain.oConsole.StatusForm.Message = SytarelMain.oAgora.Translate("@DISPLAY_UPDATE")
            tvBudgetItem.Initialise()
            tvBudgetItem.Nodes.Clear()

            tvBudgetItem.BeginUpdate()
            Dim Extender As New TreeNodeExtender(_ConnectionClone)
            tvBudgetItem.Nodes.Add(Extender)
            tvBudgetItem.EndUpdate()

            Dim SelectedNode As TreeNodeExtender = SytarelMain.oConsole.GetSelectedNode

            If Not SelectedNode Is Nothing Then
                ' Fallback name is the last path segment, used when the loop below finds no
                ' segment matching the root node text.
                Dim SelectedNodeName As String = SelectedNode.FullPath.Substring(SelectedNode.FullPath.LastIndexOf("\"c) + 1)

                Try
                    ' Rebuilds the selected path relative to this grid's root node. Example:
                    ' FullPath "A\Conn\Group\Book" with root text "Conn" gives PartialPath
                    ' "A\Conn\" after two segments, so SelectedNodeName becomes "Group\Book".
                    Dim Split As String() = SelectedNode.FullPath.Split("\"c)
                    Dim PartialPath As String = ""
                    For ii = 0 To Split.Length - 1
                        PartialPath &= Split(ii) & "\"
                        If Split(ii) = Extender.Text Then
                            SelectedNodeName = SelectedNode.FullPath.Substring(PartialPath.Length)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                    SelectedNodeName = SelectedNode.FullPath.Substring(SelectedNode.FullPath.LastIndexOf("\"c) + 1)
                End Try

                ' Runs once at most, since every path reaches Exit Do. It first checks whether the
                ' selection is the root itself, otherwise it finds the node by its relative path
                ' and takes the sibling at the selected node's index under that node's parent. Any
                ' failure leaves _SelectedNode as Nothing.
                Do
                    If Extender.FullPath = SelectedNodeName Then
                        _SelectedNode = Extender.ConsoleTreeItemGet
                        Exit Do
                    End If
                    Try
                        Dim FoundNode As NeedleTreeNode = CType(SytarelMain.oNeedle.FormsControlFunctions.FindNode(Extender, SelectedNodeName).Parent.Nodes(SelectedNode.Index), NeedleTreeNode)
                        If Not FoundNode Is Nothing Then
                            _SelectedNode = CType(FoundNode, TreeNodeExtender).ConsoleTreeItemGet
                        End If
                    Catch ex As Exception
                    End Try
                    Exit Do
                Loop
            End If

            If Not _SelectedNode Is Nothing Then
                ' Expanding loads every child item, so the recursive crawl below reaches all
                ' workbooks under the node.
                _SelectedNode.Extender.ExpandAll()
                _Workbooks = New List(Of VbmBudgetFileItemHelperWorkbook)
                TreeCrawlWorkbookListPopulate(_SelectedNode)

                ' An empty result hides the form, warns, aborts and leaves Synchronise, so
                ' SynchroniseGrid never runs with no rows.
                If _Workbooks.Count = 0 Then
                    Me.Hide()
                    SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@NO_DATA_FOUND"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
                    Abort()
                    Exit Sub
                End If

                'Get the udf values
                _WorkbookUdfValues = New List(Of List(Of VbmUserDefinedFieldBudgetItemValue))
                _Udfs = New List(Of VbmUserDefinedField)
                _UdfValues = New SortedDictionary(Of String, List(Of List(Of String)))
                If _Workbooks.Count <> 0 Then
                    For ii = 0 To _Workbooks.Count - 1
                        ' Loads each workbook's user-defined field values in _Workbooks order,
                        ' which keeps _WorkbookUdfValues parallel to _Workbooks.
                        _WorkbookUdfValues.Add(Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.FindListByObject(New SytarelBudgetObject(_Workbooks(ii))))
                    Next

                    ' The column set comes from the first workbook's value list. Every other
                    ' workbook's list is indexed by the same positions, so all lists are taken to
                    ' share that order and length.
                    For ii = 0 To _WorkbookUdfValues(0).Count - 1
                        Dim Udf As VbmUserDefinedField = Connection.Database.TableHandlers.UserDefinedFields.FindByGuid(_WorkbookUdfValues(0)(ii).UdfGuid)
                        _Udfs.Add(Udf)
                    Next

                    Dim sl As List(Of List(Of String)) = Nothing
                    ' Builds the allowed-value lists once per distinct profile. A second workbook
                    ' with the same ProfileGuid finds the entry through TryGetValue and is
                    ' skipped.
                    For ii = 0 To _Workbooks.Count - 1
                        If Not _UdfValues.TryGetValue(_Workbooks(ii).File.ProfileGuid, sl) Then
                            sl = New List(Of List(Of String))
                            For jj = 0 To _Udfs.Count - 1
                                sl.Add(_Udfs(jj).ValueListGet(_Workbooks(ii).File.ProfileGuid, Connection))
                            Next
                            _UdfValues.Add(_Workbooks(ii).File.ProfileGuid, sl)
                        End If
                    Next
                End If
            Else
                Me.Hide()
                SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@NO_DATA_FOUND"), "", MessageBoxButtons.OK, MessageBoxIcon.Warning, Nothing)
                Abort()
                Exit Sub
            End If

            SynchroniseGrid()
        Finally
            SytarelMain.oConsole.StatusForm.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Depth-first crawl. Budget and Group items recurse into their children in order, Workbook
    ''' items are appended, and any other style adds nothing.
    ''' </summary>
    Private Sub TreeCrawlWorkbookListPopulate(ByVal tib As TreeItemBase)
        Select Case tib.Style
            Case TreeItemStyle.Budget, TreeItemStyle.Group
                For ii = 0 To tib.ChildCount - 1
                    TreeCrawlWorkbookListPopulate(CType(tib.ChildGet(ii), TreeItemBase))
                Next
            Case TreeItemStyle.Workbook
                Dim FoundWorkbook As VbmBudgetFileItemHelperWorkbook = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(tib.Guid)
                _Workbooks.Add(FoundWorkbook)
                ' DataIndex is the position just taken in _Workbooks, which keeps the tag and the
                ' list index equal. Path is the tree path shown in the first column.
                _Workbooks(_Workbooks.Count - 1).Tag = New WorkbookTagData(_Workbooks.Count - 1, tib.Extender.FullPath)
        End Select
    End Sub

    Private Sub InitialiseGrid()
        fps.RowSplitBoxPolicy = SplitBoxPolicy.Never
        fps.ColumnSplitBoxPolicy = SplitBoxPolicy.Never

        fps.SelectionBlockOptions = SelectionBlockOptions.Rows Or SelectionBlockOptions.Cells Or SelectionBlockOptions.Columns
        ' Keeps the Path and Name columns in view while scrolling sideways.
        fpsSheet1.FrozenColumnCount = 2
        fpsSheet1.SelectionPolicy = Model.SelectionPolicy.MultiRange

        ToolTip.ToolTipIcon = ToolTipIcon.Info
        ToolTip.AutoPopDelay = 0
        ToolTip.InitialDelay = 0
        ToolTip.ShowAlways = True

        'Cache arrows
        Dim HeaderRenderer As New CellType.ColumnHeaderRenderer
        Dim bmpUp As Bitmap
        Dim bmpDown As Bitmap
        ' The grid's own up and down arrow images are loaded from its assembly only to measure
        ' their width for _SortIndicatorPictureWidth. Each stream is closed once its bitmap is
        ' made.
        Dim s As System.IO.Stream = HeaderRenderer.GetType().Assembly.GetManifestResourceStream("FarPoint.Win.Spread.uparrow.gif")
        bmpUp = New Bitmap(s)
        s.Close()
        s = HeaderRenderer.GetType().Assembly.GetManifestResourceStream("FarPoint.Win.Spread.downarrow.gif")
        bmpDown = New Bitmap(s)
        s.Close()
        HeaderRenderer.Picture = bmpUp
        HeaderRenderer.PictureDown = bmpDown
        _SortIndicatorPictureWidth = HeaderRenderer.Picture.Width

        InitialiseAssistFloating()
    End Sub

    Private Sub SynchroniseGrid()
        With fpsSheet1
            .RowCount = _Workbooks.Count
            Dim TextCell As FarPoint.Win.Spread.CellType.TextCellType
            ' Example: 14 fixed columns and 3 user-defined fields give 17 columns, with field k in
            ' column 14 + k.
            .Columns.Count = CType(ColumnItem.CountNonUserDefinedFields, Integer) + _Udfs.Count

            ' Fixed columns 0 to 13. Each gets its translated header, a saved or preferred width,
            ' a read-only text cell and auto sort. Editing never happens in the cell itself.
            For ii As Integer = 0 To CType(ColumnItem.DateTransferred, Integer)
                .ColumnHeader.Cells(0, ii).Text = ConvertColumnItemToString(CType(ii, ColumnItem))

                If _DefaultColumnWidths Is Nothing Then
                    .Columns(ii).Width = .Columns(ii).GetPreferredWidth
                ElseIf _DefaultColumnWidths.Count <= ii Then
                    .Columns(ii).Width = .Columns(ii).GetPreferredWidth
                Else
                    .Columns(ii).Width = _DefaultColumnWidths(ii)
                End If

                TextCell = New FarPoint.Win.Spread.CellType.TextCellType
                TextCell.ReadOnly = True
                ' Column 7 is ColumnItem.Comments, which holds multi-line text.
                If ii = 7 Then TextCell.Multiline = True
                .Columns(ii).CellType = TextCell
                .Columns(ii).AllowAutoSort = True
            Next

            Dim CurrentColumnIndex As Integer = CType(ColumnItem.DateTransferred, Integer) + 1
            ' User-defined field columns start right after DateTransferred and take their header
            ' from the field name; width handling is the same as for the fixed columns.
            For ii As Integer = 0 To _Udfs.Count - 1
                .ColumnHeader.Cells(0, CurrentColumnIndex).Text = _Udfs(ii).UdfName

                If _DefaultColumnWidths Is Nothing Then
                    .Columns(CurrentColumnIndex).Width = .Columns(CurrentColumnIndex).GetPreferredWidth
                ElseIf _DefaultColumnWidths.Count <= CurrentColumnIndex Then
                    .Columns(CurrentColumnIndex).Width = .Columns(CurrentColumnIndex).GetPreferredWidth
                Else
                    .Columns(CurrentColumnIndex).Width = _DefaultColumnWidths(CurrentColumnIndex)
                End If

                TextCell = New FarPoint.Win.Spread.CellType.TextCellType
                TextCell.ReadOnly = True
                .Columns(CurrentColumnIndex).CellType = TextCell
                .Columns(CurrentColumnIndex).AllowAutoSort = True
                CurrentColumnIndex += 1
            Next

            Dim Permissions As Integer
            For ii = 0 To _Workbooks.Count - 1

                ' The row's index into _Workbooks is stored while rows are still in crawl order,
                ' before any sort or removal can move them.
                .Cells(ii, 0).Tag = ii
                Permissions = 0

                With Connection.Filter.CurrentUser
                    If SytarelMain.oAgora.User.ProfileGrantsAccessTo(.UserName, csEngineConstants.LS_USER_PROFILE.VBM_GENERIC_SUPER_USER) Then
                        ' A super user gets a broad permission mask in place of the per-workbook
                        ' user record; other users get the mask stored for that workbook, or 0
                        ' when there is no record.
                        Permissions = Integer.MaxValue >> 5
                    Else
                        Dim BudgetUser As VbmBudgetUser = Connection.Database.TableHandlers.BudgetUser.FindByIdAndGuid(.UserId, _Workbooks(ii).File.Guid)
                        If Not BudgetUser Is Nothing Then
                            Permissions = BudgetUser.Permissions
                        End If
                    End If
                End With

                ' The edit and delete rights are cached in the cell tags of columns 1 and 4, so
                ' later handlers read them from the row instead of asking the database again.
                .Cells(ii, 1).Tag = ((Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) <> 0)

                If (Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) = 0 Then
                    TextCell = New FarPoint.Win.Spread.CellType.TextCellType
                    TextCell.ReadOnly = True
                    .Rows(ii).CellType = TextCell
                End If

                .Cells(ii, 4).Tag = ((Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookDelete) <> 0)

                For jj = 0 To CType(ColumnItem.DateTransferred, Integer)
                    SynchroniseGridText(ii, jj)

                    ' Read-only columns, and every column of a row the user may not edit, get the
                    ' control colours to show they cannot be changed.
                    If Not IsEditableColumn(jj) Or (Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) = 0 Then
                        .Cells(ii, jj).BackColor = System.Drawing.SystemColors.ControlLight
                        .Cells(ii, jj).ForeColor = System.Drawing.SystemColors.ControlText
                    End If
                Next

                CurrentColumnIndex = CType(ColumnItem.DateTransferred, Integer) + 1
                For jj = 0 To _Udfs.Count - 1
                    SynchroniseGridText(ii, CurrentColumnIndex)
                    If (Permissions And SecuritySettings.VbmSecuritySettingsStyle.WorkbookEdit) = 0 Then
                        .Cells(ii, CurrentColumnIndex).BackColor = System.Drawing.SystemColors.ControlLight
                        .Cells(ii, CurrentColumnIndex).ForeColor = System.Drawing.SystemColors.ControlText
                    End If
                    CurrentColumnIndex += 1
                Next
            Next

            Dim RowHeight As Integer
            For ii = 0 To .Rows.Count - 1
                RowHeight = CType(.Rows(ii).GetPreferredHeight(), Integer)
                ' Preferred height can come out below the toolbar button height; 23 matches the
                ' floating button's fixed size set in fps_MouseMove.
                If RowHeight < 23 Then RowHeight = 23 'HACK
                .Rows(ii).Height = RowHeight
            Next
        End With
    End Sub

    ''' <summary>
    ''' Writes one cell from the in-memory data. RowIndex is a grid row; the matching workbook is
    ''' found through the row's original-index tag, so this stays correct after sorting.
    ''' </summary>
    Private Sub SynchroniseGridText(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer)
        Dim WorkbookIndex As Integer = GetRowIndex(RowIndex)
        With fpsSheet1
            Select Case ColumnIndex
                Case 0
                    .Cells(RowIndex, ColumnIndex).Text = CType(_Workbooks(WorkbookIndex).Tag, WorkbookTagData).Path
                Case 1
                    .Cells(RowIndex, ColumnIndex).Text = _Workbooks(WorkbookIndex).File.Name
                Case CType(ColumnItem.Profile, Integer)
                    Dim s As String = ""
                    Dim Profile As VbmProfileItem = Connection.Database.TableHandlers.Profile.FindByGuid(_Workbooks(WorkbookIndex).File.ProfileGuid)
                    If Not Profile Is Nothing Then
                        s = Profile.Name
                        ' The profile's full text is kept in the cell tag for the tooltip shown in
                        ' fps_MouseMove.
                        .Cells(RowIndex, ColumnIndex).Tag = Profile.ToString(Connection)
                    End If
                    .Cells(RowIndex, ColumnIndex).Text = s
                Case CType(ColumnItem.FileStatus, Integer)
                    Dim s As String = ""
                    Dim StatusCode As VbmStatusCodeItem = Connection.Database.TableHandlers.FileStatus.FindByGuid(_Workbooks(WorkbookIndex).File.FileStatusGuid)
                    If Not StatusCode Is Nothing Then
                        s = StatusCode.Name
                    End If
                    ' The status name is passed through Translate before display; an empty name is
                    ' translated as it is.
                    .Cells(RowIndex, ColumnIndex).Text = SytarelMain.oAgora.Translate(s)
                Case CType(ColumnItem.ContactName, Integer)
                    Dim s As String = ""
                    Dim Contact As VbmContact = Connection.Database.TableHandlers.Contact.FindByGuid(_Workbooks(WorkbookIndex).File.ContactGuid)
                    If Not Contact Is Nothing Then
                        s = Contact.Name
                        .Cells(RowIndex, ColumnIndex).Tag = Contact.ToString
                    End If
                    .Cells(RowIndex, ColumnIndex).Text = s
                Case CType(ColumnItem.DispatchFilePath, Integer)
                    .Cells(RowIndex, ColumnIndex).Text = _Workbooks(WorkbookIndex).File.DispatchPath
                Case CType(ColumnItem.Comments, Integer)
                    .Cells(RowIndex, ColumnIndex).Text = _Workbooks(WorkbookIndex).File.Comments

                    Dim RowHeight As Integer
                    ' Comments can wrap over several lines, so the row height is recalculated
                    ' whenever that cell changes.
                    RowHeight = CType(.Rows(RowIndex).GetPreferredHeight(), Integer)
                    If RowHeight < 23 Then RowHeight = 23 'HACK
                    .Rows(RowIndex).Height = RowHeight
                Case CType(ColumnItem.NotesWorksheet, Integer)
                    .Cells(RowIndex, ColumnIndex).Text = _Workbooks(WorkbookIndex).Workbook.FindWorksheetNameByCodeName(_Workbooks(WorkbookIndex).Workbook.NotesWorksheet)
                Case CType(ColumnItem.DateDue, Integer)
                    Dim s As String = ""
                    Dim d As DateTime = _Workbooks(WorkbookIndex).File.DateDue
                    ' DateTimeDefault marks an unset date and is shown blank. The due date shows
                    ' the date part only, and the other date columns show the full date and time.
                    If d <> SytarelMain.DateTimeDefault Then
                        s = d.Date.ToShortDateString
                    End If
                    .Cells(RowIndex, ColumnIndex).Text = s
                Case CType(ColumnItem.DateDispatched, Integer)
                    Dim s As String = ""
                    Dim d As DateTime = _Workbooks(WorkbookIndex).File.DateDispatched
                    If d <> SytarelMain.DateTimeDefault Then
                        s = d.ToString
                    End If
                    .Cells(RowIndex, ColumnIndex).Text = s
                Case CType(ColumnItem.DateReceived, Integer)
                    Dim s As String = ""
                    Dim d As DateTime = _Workbooks(WorkbookIndex).File.DateReceived
                    If d <> SytarelMain.DateTimeDefault Then
                        s = d.ToString
                    End If
                    .Cells(RowIndex, ColumnIndex).Text = s
                Case CType(ColumnItem.DateValidated, Integer)
                    Dim s As String = ""
                    Dim d As DateTime = _Workbooks(WorkbookIndex).File.DateValidated
                    If d <> SytarelMain.DateTimeDefault Then
                        s = d.ToString
                    End If
                    .Cells(RowIndex, ColumnIndex).Text = s
                Case CType(ColumnItem.DateTransferred, Integer)
                    Dim s As String = ""
                    Dim d As DateTime = _Workbooks(WorkbookIndex).File.DateTransferred
                    If d <> SytarelMain.DateTimeDefault Then
                        s = d.ToString
                    End If
                    .Cells(RowIndex, ColumnIndex).Text = s
                Case CType(ColumnItem.ProcessingStatus, Integer)
                    .Cells(RowIndex, ColumnIndex).Text = _Workbooks(WorkbookIndex).File.ProcessingStatusName
                ' Every column from CountNonUserDefinedFields onward is a user-defined field.
                ' Example: column 16 reads field index 2 of that workbook's value list.
                Case CType(ColumnItem.CountNonUserDefinedFields, Integer) To Integer.MaxValue
                    Dim s As String = _WorkbookUdfValues(WorkbookIndex)(ColumnIndex - CType(ColumnItem.CountNonUserDefinedFields, Integer)).UdfValue
                    If _Udfs(ColumnIndex - CType(ColumnItem.CountNonUserDefinedFields, Integer)).UdfType = VbmUdfStyle.DateTime Then
                        ' Date fields holding the unset default are shown blank. CDate converts
                        ' the stored text before the comparison.
                        If CDate(s) = SytarelMain.DateTimeDefault Then
                            s = ""
                        End If
                    End If
                    .Cells(RowIndex, ColumnIndex).Text = s
            End Select
        End With
    End Sub

    ''' <summary>
    ''' Both flags make repeat calls do nothing. Me.Close raises Form_Closing, which calls Finish
    ''' again, and an aborting form must not save its widths.
    ''' </summary>
    Private Sub Finish()
        If _IsFormClosing Then Exit Sub
        If _IsAborting Then Exit Sub

        Try
            _IsFormClosing = True

            ' Column widths are saved before closing, while the sheet still has its columns.
            PersistDefaultValues()

            SytarelMain.oNeedle.WindowMetrics.SaveFromForm(Me, _WindowMetrics)
            Me.Close()

            ' Writes made during the session make the connection reload its data once the grid has
            ' closed.
            If _IsWriteOccurred Then Connection.Reset(False)
        Finally
            _IsFormClosing = False
        End Try
    End Sub

    Private Sub tvTransferItem_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvBudgetItem.BeforeExpand
        ' Static flag that blocks re-entry, since expanding or synchronising a node can raise
        ' BeforeExpand again for nested nodes.
        Static tvEntered As Boolean = False

        If tvEntered Then Exit Sub
        tvEntered = True

        Dim ExpandException As Boolean
        With CType(e.Node, TreeNodeExtender)
            ' The item's Expand result decides whether the tree node may open; when Expand reports
            ' an exception the node is rebuilt through Synchronise.
            If .ConsoleTreeItemGet.Expand(ExpandException, Nothing) Then
                e.Cancel = False
                If ExpandException Then .Synchronise()
            Else
                e.Cancel = True
            End If
        End With

        tvEntered = False
    End Sub

    ''' <summary>
    ''' Returns the translated header for a column. Column values from 14 up name a user-defined
    ''' field, and any other value gives "??".
    ''' </summary>
    Private Function ConvertColumnItemToString(ByVal Item As ColumnItem) As String
        Select Case Item
            Case ColumnItem.Path : Return SytarelMain.oAgora.Translate("@BGT_PATH")
            Case ColumnItem.Name : Return SytarelMain.oAgora.Translate("@XLBM_BOOK_NAME")
            Case ColumnItem.Profile : Return SytarelMain.oAgora.Translate("@BGT_PROFNAME1")
            Case ColumnItem.FileStatus : Return SytarelMain.oAgora.Translate("@BGT_STATUS")
            Case ColumnItem.ContactName : Return SytarelMain.oAgora.Translate("@CONTACT_NAME")
            Case ColumnItem.DispatchFilePath : Return SytarelMain.oAgora.Translate("@DISPATCH%", "@FILEPATH")
            Case ColumnItem.Comments : Return SytarelMain.oAgora.Translate("@BGT_COMMENTS")
            Case ColumnItem.NotesWorksheet : Return SytarelMain.oAgora.Translate("@BGT_NOTESHEET")
            Case ColumnItem.DateDue : Return SytarelMain.oAgora.Translate("@BGT_DUEDATE")
            Case ColumnItem.DateDispatched : Return SytarelMain.oAgora.Translate("@DISPATCH_DATE")
            Case ColumnItem.DateReceived : Return SytarelMain.oAgora.Translate("@BGT_DATERECD")
            Case ColumnItem.DateValidated : Return SytarelMain.oAgora.Translate("@BGT_LASTVALID")
            Case ColumnItem.DateTransferred : Return SytarelMain.oAgora.Translate("@BGT_LASTTFER")
            Case ColumnItem.ProcessingStatus : Return SytarelMain.oAgora.Translate("@PROC_STATUS")
            Case CType(ColumnItem.CountNonUserDefinedFields, Integer) To Integer.MaxValue
                Return _Udfs(CType(Item, Integer) - CType(ColumnItem.CountNonUserDefinedFields, Integer)).UdfName
            Case Else
                Return "??"
        End Select
    End Function

    Private Sub RestoreDefaultValues()
        ' Widths are stored per connection under a key ending in the connection's index. An empty
        ' setting leaves _DefaultColumnWidths as Nothing, so every column takes its preferred
        ' width.
        Dim s As String = SytarelMain.oAgora.Client.GetValue("SYTAREL", "wmGridViewDefaults" & Connection.AlchemyConnectionIndex.ToString)
        If s = "" Then Exit Sub
        Try
            _DefaultColumnWidths = New List(Of Single)
            ' PersistDefaultValues writes one width per line. Any conversion failure ends parsing
            ' silently and keeps the widths already added, and SynchroniseGrid uses preferred
            ' widths beyond the end of the list.
            Dim Split As String() = s.Split(ControlChars.Cr)
            For ii = 0 To Split.Length - 1
                _DefaultColumnWidths.Add(CType(Split(ii), Single))
            Next
        Catch
        End Try
    End Sub

    Private Sub PersistDefaultValues()
        Dim sb As New System.Text.StringBuilder
        With fpsSheet1
            For ii = 0 To .Columns.Count - 1
                ' One width per column, fixed and user-defined, in column order, which is the
                ' order RestoreDefaultValues reads them back.
                sb.Append(.Columns(ii).Width.ToString & vbCrLf)
            Next
        End With

        Try
            SytarelMain.oAgora.Client.SetValue("SYTAREL", "wmGridViewDefaults" & Connection.AlchemyConnectionIndex.ToString, sb.ToString)
        Catch ex As Exception
            ' A failed save is only logged, so closing the form is not interrupted.
            SytarelMain.oNeedle.Debug.Diagnostic(ex.Message)
        End Try
    End Sub

    Private Sub fps_CellClick(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.CellClickEventArgs) Handles fps.CellClick
        Connection.EnsureDisplayIsUpToDate()
        If e.ColumnHeader Then
            ' A header click sorts the column. Widening the column to preferred width plus arrow
            ' width keeps the sort arrow from covering the header text.
            If fps.ActiveSheet.Columns(e.Column).Width < fps.ActiveSheet.Columns(e.Column).GetPreferredWidth + _SortIndicatorPictureWidth Then
                fps.ActiveSheet.Columns(e.Column).Width = fps.ActiveSheet.Columns(e.Column).GetPreferredWidth + _SortIndicatorPictureWidth
            End If
        End If
    End Sub

    Private Sub fps_CellDoubleClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles fps.CellDoubleClick
        ' A double-click acts like the "..." button, but only while that button is shown, that is,
        ' over an editable cell of an editable row.
        If cmdAssistFloating.Visible Then cmdAssistFloating_Click(cmdAssistFloating, Nothing)
    End Sub

    Private Sub fps_ColumnWidthChanged(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ColumnWidthChangedEventArgs) Handles fps.ColumnWidthChanged
        If _IsIgnoreEvents Then Exit Sub

        Dim sb As New System.Text.StringBuilder
        ' Only the first changed extent is handled. Each sorted column in it is widened by the
        ' arrow width, and _IsIgnoreEvents stops the width change from raising this handler again.
        Dim Extents As ColumnWidthChangeExtents = CType(e.ColumnList(0), ColumnWidthChangeExtents)

        Try
            _IsIgnoreEvents = True
            For ii = Extents.FirstColumn To Extents.LastColumn
                If fps.ActiveSheet.Columns(ii).SortIndicator = Model.SortIndicator.None Then Continue For
                fps.ActiveSheet.Columns(ii).Width += _SortIndicatorPictureWidth
            Next
        Finally
            _IsIgnoreEvents = False
        End Try
    End Sub

    Private Sub fps_EditModeOn(ByVal sender As Object, ByVal e As System.EventArgs) Handles fps.EditModeOn
        ' In-place editing is always cancelled; values change only through the lookup dialogs,
        ' which write and refresh the grid themselves.
        fps.EditMode = False
    End Sub

    Private Sub fps_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles fps.KeyDown
        Dim CellRanges As CellRange() = GetSelections()
        If CellRanges.Length = 0 Then Exit Sub

        Dim StartColumn As Integer ' zero relative not physical
        Dim EndColumn As Integer 'zero relative not physical

        ' Delete or Backspace clears the selected fields back to empty or default values.
        If e.KeyCode = Keys.Delete Or e.KeyCode = Keys.Back Then

            StartColumn = -1
            EndColumn = -1
            For ii = 0 To CellRanges.Length - 1
                With CellRanges(ii)
                    StartColumn = .Column
                    EndColumn = .Column + .ColumnCount - 1

                    ' A range covering every column means whole rows are selected, so the user
                    ' confirms first; answering anything but Yes stops the whole clear.
                    If (StartColumn = -1 And EndColumn = -1) Or _
                    (StartColumn = 0 And EndColumn = fpsSheet1.Columns.Count - 1) Then

                        If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@DELETE_ALL_ROW") & vbCrLf & _
                                SytarelMain.oAgora.Translate("@CONTINUE?"), SytarelMain.oAgora.Translate("@DEL_ROWS"), MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) <> System.Windows.Forms.DialogResult.Yes Then
                            Exit Sub
                        End If
                    End If

                End With
            Next

            Dim SelectedRows As List(Of Integer) = GetSelectedRows()
            Dim WorkbooksToDelete As New List(Of VbmBudgetFileItemHelperWorkbook)
            Dim SelectionRowToDelete As New List(Of Integer)
            Dim TestIndex As Integer = -1
            For ii = 0 To SelectedRows.Count - 1
                ' Only rows whose edit tag is True are cleared and written; rows without edit
                ' rights are skipped.
                If CBool(fpsSheet1.Cells(SelectedRows(ii), CType(TagDataColumnIndex.IsEditable, Integer)).Tag) Then
                    TestIndex = GetRowIndex(SelectedRows(ii))
                    WorkbooksToDelete.Add(_Workbooks(TestIndex))
                    SelectionRowToDelete.Add(SelectedRows(ii))
                End If
            Next

            If WorkbooksToDelete.Count = 0 Then Exit Sub

            Dim IsAnyEditableField As Boolean = False
            Dim WorkbooksSelectedByCellRange As List(Of VbmBudgetFileItemHelperWorkbook)
            For ii = 0 To CellRanges.Length - 1

                ' Each selected range is cleared only within its own columns and its own editable
                ' rows.
                GetColumnBounds(CellRanges(ii), StartColumn, EndColumn)
                WorkbooksSelectedByCellRange = GetWorkbooksByRange(CellRanges(ii))
                For jj = StartColumn To EndColumn
                    Select Case jj

                        ' Profile and file status are left as they are; they cannot be cleared to
                        ' empty.
                        Case CType(ColumnItem.Profile, Integer) 'Profile

                        Case CType(ColumnItem.FileStatus, Integer) 'status

                        Case CType(ColumnItem.ContactName, Integer)
                            For kk = 0 To WorkbooksSelectedByCellRange.Count - 1
                                ' IsAnyEditableField turns True once any cleared field held a
                                ' value, so selecting cells that are already empty writes nothing.
                                If Not IsAnyEditableField Then IsAnyEditableField = Not WorkbooksSelectedByCellRange(kk).File.ContactGuid = ""
                                WorkbooksSelectedByCellRange(kk).File.ContactGuid = ""
                            Next

                        Case CType(ColumnItem.DispatchFilePath, Integer)
                            For kk = 0 To WorkbooksSelectedByCellRange.Count - 1
                                If Not IsAnyEditableField Then IsAnyEditableField = Not WorkbooksSelectedByCellRange(kk).File.DispatchPath = ""
                                WorkbooksSelectedByCellRange(kk).File.DispatchPath = ""
                            Next

                        Case CType(ColumnItem.Comments, Integer)
                            For kk = 0 To WorkbooksSelectedByCellRange.Count - 1
                                If Not IsAnyEditableField Then IsAnyEditableField = Not WorkbooksSelectedByCellRange(kk).File.Comments = ""
                                WorkbooksSelectedByCellRange(kk).File.Comments = ""
                            Next

                        Case CType(ColumnItem.NotesWorksheet, Integer)
                            For kk = 0 To WorkbooksSelectedByCellRange.Count - 1
                                If Not IsAnyEditableField Then IsAnyEditableField = Not WorkbooksSelectedByCellRange(kk).Workbook.NotesWorksheet = ""
                                WorkbooksSelectedByCellRange(kk).Workbook.NotesWorksheet = ""
                            Next

                        Case CType(ColumnItem.DateDue, Integer)
                            For kk = 0 To WorkbooksSelectedByCellRange.Count - 1
                                If Not IsAnyEditableField Then IsAnyEditableField = Not WorkbooksSelectedByCellRange(kk).File.DateDue = SytarelMain.DateTimeDefault
                                WorkbooksSelectedByCellRange(kk).File.DateDue = SytarelMain.DateTimeDefault
                            Next

                        ' User-defined fields are reset to their type's default and written
                        ' straight to the database one at a time, while the fixed fields cleared
                        ' above are only changed in memory until WriteSafe runs.
                        Case CType(ColumnItem.DateTransferred, Integer) + 1 To Integer.MaxValue 'User-defined fields
                            Dim UdfIndex As Integer = jj - (CType(ColumnItem.DateTransferred, Integer) + 1)
                            For kk = 0 To WorkbooksSelectedByCellRange.Count - 1
                                Dim UdfValue As VbmUserDefinedFieldBudgetItemValue = _WorkbookUdfValues(CType(WorkbooksSelectedByCellRange(kk).Tag, WorkbookTagData).DataIndex)(UdfIndex)
                                If Not IsAnyEditableField Then IsAnyEditableField = Not UdfValue.UdfValue = ""
                                UdfValue.UdfValue = VbmUserDefinedField.GetDefaultValue(_Udfs(UdfIndex).UdfType)
                                If _Udfs(UdfIndex).UdfType = VbmUdfStyle.DateTime Then
                                    ' Date defaults are converted to the user's date format before
                                    ' storing, matching how date values are kept.
                                    UdfValue.UdfValue = VbmUserDefinedField.ConvertValueDateToUserFormat(UdfValue.UdfValue)
                                End If

                                _WorkbookUdfValues(CType(WorkbooksSelectedByCellRange(kk).Tag, WorkbookTagData).DataIndex)(UdfIndex) = UdfValue
                                Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.Update(_Udfs(UdfIndex), UdfValue)
                                Connection.WriteSynchronisationRecord()
                                _IsWriteOccurred = True
                            Next
                    End Select
                Next
            Next

            If Not IsAnyEditableField Then Exit Sub

            Dim IsSuccessResult As Boolean = False
            Dim IsIndeterminateResult As Boolean = False
            Dim RowIndex As Integer
            ' Writes the cleared fixed fields for every editable selected workbook in one
            ' transaction. A failure stops before the grid is refreshed, and a changed budget
            ' makes the connection's filter evaluate again.
            Dim WriteResult As WriteSafeResult = WriteSafe(WorkbooksToDelete, True)
            If CBool(WriteResult And WriteSafeResult.Failed) Then Exit Sub
            If CBool(WriteResult And WriteSafeResult.BudgetChanged) Then Connection.Filter.Evaluate()

            IsSuccessResult = CBool(WriteResult And WriteSafeResult.InvalidContactDetected)
            IsIndeterminateResult = CBool(WriteResult And WriteSafeResult.InvalidProfileDetected)

            ' When another user deleted some workbooks, unmarked rows are refreshed by looking up
            ' their current grid row, since MarkDelete then removes the marked rows and row
            ' positions shift.
            If IsIndeterminateResult Then
                For ii = 0 To CellRanges.Length - 1
                    GetColumnBounds(CellRanges(ii), StartColumn, EndColumn)
                    WorkbooksSelectedByCellRange = GetWorkbooksByRange(CellRanges(ii))

                    For jj = 0 To WorkbooksSelectedByCellRange.Count - 1

                        If Not CType(WorkbooksSelectedByCellRange(jj).Tag, WorkbookTagData).IsMarked Then

                            RowIndex = FindRowIndexByWorkbookDataIndex(CType(WorkbooksSelectedByCellRange(jj).Tag, WorkbookTagData).DataIndex)

                            For kk = StartColumn To EndColumn
                                Select Case kk
                                    Case CType(ColumnItem.Profile, Integer) 'Profile

                                    Case CType(ColumnItem.FileStatus, Integer) 'status

                                    ' From ContactName onward the cleared cell is redrawn together
                                    ' with the processing status, which the write may have
                                    ' changed.
                                    Case CType(ColumnItem.ContactName, Integer) To Integer.MaxValue
                                        SynchroniseGridText(RowIndex, kk)
                                        SynchroniseGridText(RowIndex, CType(ColumnItem.ProcessingStatus, Integer))
                                        If IsSuccessResult Then SynchroniseGridText(RowIndex, CType(ColumnItem.ContactName, Integer))
                                End Select
                            Next
                        End If
                    Next
                Next

                MarkDelete(WorkbooksToDelete)
            Else
                ' With no deletions the grid rows kept their positions, so the recorded grid rows
                ' are refreshed directly.
                For ii = 0 To CellRanges.Length - 1
                    GetColumnBounds(CellRanges(ii), StartColumn, EndColumn)

                    For jj = StartColumn To EndColumn
                        Select Case jj
                            Case CType(ColumnItem.Profile, Integer) 'Profile

                            Case CType(ColumnItem.FileStatus, Integer) 'status

                            Case CType(ColumnItem.ContactName, Integer) To Integer.MaxValue
                                For kk = 0 To SelectionRowToDelete.Count - 1
                                    SynchroniseGridText(SelectionRowToDelete(kk), jj)
                                Next
                        End Select
                    Next
                Next
            End If
        End If

    End Sub

    Private Sub fps_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles fps.MouseMove

        Dim RowHeaderX As Integer = -1 ' -1 means last column
        Dim HitRange As CellRange = fps.GetCellFromPixel(0, RowHeaderX, e.X, e.Y)
        ' A negative RowCount means the point missed the last column viewport, so the hit test is
        ' repeated against viewport 0.
        If HitRange.RowCount < 0 Then
            RowHeaderX = 0
            HitRange = fps.GetCellFromPixel(0, RowHeaderX, e.X, e.Y)
        End If
        Dim r As Rectangle = fps.GetCellRectangle(0, RowHeaderX, HitRange.Row, HitRange.Column)

        With fpsSheet1

            ' Outside the data rows the tooltip is hidden and the tooltip range is left unchanged.
            If HitRange.Row < 0 Or HitRange.Row > .Rows.Count Then
                ToolTip.Hide(fps)
            Else
                Dim sb As New System.Text.StringBuilder
                Dim IsSetToolTip As Boolean = True
                If Not HitRange.Equals(_LastToolTipCellRange) Then

                    Select Case HitRange.Column
                        ' Profile and contact cells show the full text saved in their cell tag;
                        ' other cells show a tooltip only when the column is narrower than its
                        ' preferred width, so truncated text can still be read.
                        Case CType(ColumnItem.Profile, Integer)
                            ToolTip.ToolTipTitle = SytarelMain.oAgora.Translate("@PROFILE")
                            sb.Append(CStr(.Cells(HitRange.Row, HitRange.Column).Tag))
                        Case CType(ColumnItem.ContactName, Integer)
                            ToolTip.ToolTipTitle = SytarelMain.oAgora.Translate("@CONTACT")
                            sb.Append(CStr(.Cells(HitRange.Row, HitRange.Column).Tag))
                        Case Else
                            If .Columns(HitRange.Column).Width < .Columns(HitRange.Column).GetPreferredWidth Then
                                ToolTip.ToolTipTitle = ConvertColumnItemToString(CType(HitRange.Column, ColumnItem))
                                sb.Append(.Cells(HitRange.Row, HitRange.Column).Text)
                            Else
                                IsSetToolTip = False
                            End If
                    End Select

                    If IsSetToolTip Then
                        ToolTip.Show(sb.ToString, fps, r.Right, r.Bottom)
                    Else
                        ToolTip.Hide(fps)
                    End If

                    _LastToolTipCellRange = HitRange
                End If
            End If
        End With

        ' The "..." button appears only over an editable column of a row the user may edit. It
        ' sits just right of the hovered cell, and its Tag keeps the hit range for the click
        ' handler.
        If HitRange.RowCount <= 0 Then
            cmdAssistFloating.Visible = False
        ElseIf Not IsEditableColumn(HitRange.Column) Then
            cmdAssistFloating.Visible = False
        Else
            If Not CBool(fpsSheet1.Cells(HitRange.Row, 1).Tag) Then
                cmdAssistFloating.Visible = False
            Else
                cmdAssistFloating.Top = fps.Top + r.Top + 1
                cmdAssistFloating.Left = fps.Left + r.Right + 1
                cmdAssistFloating.Width = 23
                cmdAssistFloating.Height = 23
                cmdAssistFloating.Visible = True
                cmdAssistFloating.Tag = HitRange
            End If
        End If

    End Sub

    Private Sub InitialiseAssistFloating()
        cmdAssistFloating = New Button
        cmdAssistFloating.Name = "cmdAssistFloating"
        cmdAssistFloating.Text = "..."
        cmdAssistFloating.Visible = False
        ' The button is added to the form rather than the grid, so its position is the grid's
        ' offset plus the cell rectangle.
        Me.Controls.Add(cmdAssistFloating)
        cmdAssistFloating.BringToFront()
        AddHandler cmdAssistFloating.Click, AddressOf cmdAssistFloating_Click
    End Sub

    Private Sub cmdAssistFloating_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Connection.EnsureDisplayIsUpToDate()

        Dim CellRanges As CellRange() = GetSelections()
        If CellRanges.Length = 0 Then Exit Sub

        ' The column to edit comes from the cell last hovered, not from the active cell.
        Dim ClickCellRange As CellRange = CType(CType(sender, Button).Tag, CellRange)

        Dim SelectionRange As CellRange
        Dim RowIndex As Integer
        Dim Workbooks As New List(Of VbmBudgetFileItemHelperWorkbook)
        Dim GridRowIndex As New List(Of Integer)
        RowIndex = -1
        For ii = 0 To CellRanges.Length - 1
            SelectionRange = CellRanges(ii)
            ' Collects the editable rows of every selection range that covers the clicked column,
            ' so one lookup applies to all of them. Example: rows 2 to 5 selected in that column
            ' with row 4 read-only gives rows 2, 3 and 5.
            If SelectionRange.Column <= ClickCellRange.Column And SelectionRange.Column + SelectionRange.ColumnCount - 1 >= ClickCellRange.Column Then
                For jj = SelectionRange.Row To SelectionRange.Row + SelectionRange.RowCount - 1
                    If CBool(fpsSheet1.Cells(jj, CType(TagDataColumnIndex.IsEditable, Integer)).Tag) Then
                        RowIndex = GetRowIndex(jj)
                        Workbooks.Add(_Workbooks(RowIndex))
                        GridRowIndex.Add(jj)
                    End If
                Next
            End If
        Next

        ' With no editable rows in the selection, only the clicked row is edited; the button only
        ' appears over editable rows.
        If Workbooks.Count = 0 Then
            RowIndex = GetRowIndex(ClickCellRange.Row)
            Workbooks.Add(_Workbooks(RowIndex))
            GridRowIndex.Add(ClickCellRange.Row)
        End If

        Try
            ' Each lookup shows its dialog, applies the chosen value to the workbooks in memory
            ' and returns False when cancelled or refused, which skips the write. User-defined
            ' field lookups write to the database themselves.
            Select Case ClickCellRange.Column
                Case CType(ColumnItem.Profile, Integer) 'Profile
                    If Not LookupProfile(Workbooks) Then Exit Sub

                Case CType(ColumnItem.FileStatus, Integer) 'status
                    If Not LookupStatus(Workbooks) Then Exit Sub

                Case CType(ColumnItem.ContactName, Integer)
                    If Not LookupContact(Workbooks) Then Exit Sub

                Case CType(ColumnItem.DispatchFilePath, Integer)
                    If Not LookupDispatchFilePath(Workbooks) Then Exit Sub

                Case CType(ColumnItem.Comments, Integer)
                    If Not LookupComment(Workbooks) Then Exit Sub

                Case CType(ColumnItem.NotesWorksheet, Integer)
                    If Not LookupNotesWorksheet(Workbooks) Then Exit Sub

                Case CType(ColumnItem.DateDue, Integer)
                    If Not LookupDateDue(Workbooks) Then Exit Sub

                Case CType(ColumnItem.DateTransferred, Integer) + 1 To Integer.MaxValue 'User-defined fields
                    If Not LookupUserDefinedField(Workbooks, ClickCellRange.Column - (CType(ColumnItem.DateTransferred, Integer) + 1)) Then Exit Sub

                Case Else
                    SytarelMain.oAgora.Debug.Warning("Lookup fired on read-only column")
                    Exit Sub
            End Select

            Dim IsSuccessResult As Boolean = False
            Dim IsIndeterminateResult As Boolean = False
            ' Only fixed columns go through WriteSafe. A status change passes False, so
            ' RefreshWorkbookDetail keeps the processing status that LookupStatus just computed
            ' instead of reloading the stored one.
            If ClickCellRange.Column < CType(ColumnItem.CountNonUserDefinedFields, Integer) Then
                Dim WriteResult As WriteSafeResult = WriteSafe(Workbooks, ClickCellRange.Column <> CType(ColumnItem.FileStatus, Integer))
                If CBool(WriteResult And WriteSafeResult.Failed) Then Exit Sub
                If CBool(WriteResult And WriteSafeResult.BudgetChanged) Then Connection.Filter.Evaluate()

                IsSuccessResult = CBool(WriteResult And WriteSafeResult.InvalidContactDetected)
                IsIndeterminateResult = CBool(WriteResult And WriteSafeResult.InvalidProfileDetected)
            End If

            ' If other users deleted some workbooks, surviving rows are found again by DataIndex
            ' and refreshed before MarkDelete removes the deleted rows; otherwise the recorded
            ' grid rows are refreshed in place.
            If IsIndeterminateResult Then
                For ii = 0 To Workbooks.Count - 1
                    If Not CType(Workbooks(ii).Tag, WorkbookTagData).IsMarked Then
                        RowIndex = FindRowIndexByWorkbookDataIndex(CType(Workbooks(ii).Tag, WorkbookTagData).DataIndex)
                        SynchroniseGridText(RowIndex, ClickCellRange.Column)
                        SynchroniseReadOnlyColumns(RowIndex)
                        If IsSuccessResult Then SynchroniseGridText(RowIndex, CType(ColumnItem.ContactName, Integer))
                    End If
                Next

                MarkDelete(Workbooks)
            Else
                For ii = 0 To GridRowIndex.Count - 1
                    SynchroniseGridText(GridRowIndex(ii), ClickCellRange.Column)
                    SynchroniseReadOnlyColumns(GridRowIndex(ii))
                    If IsSuccessResult Then SynchroniseGridText(GridRowIndex(ii), CType(ColumnItem.ContactName, Integer))
                Next
            End If

        Finally
            ' Runs even when a lookup is cancelled, so user-defined field writes already made
            ' still make the connection reload.
            If _IsWriteOccurred Then
                Connection.Reset(False)
                _IsWriteOccurred = False
            End If

            fps.Focus()
        End Try

    End Sub

    ''' <summary>
    ''' The first non-empty profile among the workbooks is preselected in the lookup. An empty
    ''' result means cancel, and any other result is set on every workbook.
    ''' </summary>
    Private Function LookupProfile(ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)) As Boolean
        Dim lkpPrfl As String = ""
        Dim CellValue As String
        For ii = 0 To Workbooks.Count - 1
            If Workbooks(ii).File.ProfileGuid <> "" Then
                lkpPrfl = Workbooks(ii).File.ProfileGuid
                Exit For
            End If
        Next

        CellValue = Connection.Database.TableHandlers.Profile.Lookup(lkpPrfl)
        If CellValue = "" Then Return False
        For ii = 0 To Workbooks.Count - 1
            Workbooks(ii).File.ProfileGuid = CellValue
        Next
        Return True
    End Function

    ''' <summary>
    ''' The first non-empty status is preselected. Workbooks with no worksheets are skipped when the
    ''' chosen status allows transfer; the rest get the new status and an updated processing status.
    ''' </summary>
    Private Function LookupStatus(ByRef Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)) As Boolean
        Dim GridRowAffected As Integer = 0
        Dim IsMultipleInvalidSelectionsOkay As Boolean
        Dim IsSkipWorkbook As Boolean

        Dim StatusCode As VbmStatusCodeItem
        Dim CellFilterString As String = ""
        For ii = 0 To Workbooks.Count - 1
            If Workbooks(ii).File.FileStatusGuid <> "" Then
                CellFilterString = Workbooks(ii).File.FileStatusGuid
                Exit For
            End If
        Next

        Dim CellValue As String = Connection.Database.TableHandlers.FileStatus.Lookup(CellFilterString, False)
        If CellValue = "" Then Return False
        StatusCode = Connection.Database.TableHandlers.FileStatus.FindByGuid(CellValue)

        Dim sb As New System.Text.StringBuilder
        GridRowAffected = 0
        Dim WorkbooksToTransfer As New List(Of VbmBudgetFileItemHelperWorkbook)
        For ii = 0 To Workbooks.Count - 1
            IsSkipWorkbook = False

            If Workbooks(ii).Workbook.Worksheets.Count = 0 AndAlso StatusCode.IsTransferAllowed Then
                sb.AppendLine(SytarelMain.oAgora.Translate("@WB_STATUSINV") & " (" & CType(Workbooks(ii).Tag, WorkbookTagData).Path & ")")
                GridRowAffected += 1
                IsSkipWorkbook = True
            End If

            If Not IsSkipWorkbook Then
                WorkbooksToTransfer.Add(Workbooks(ii))
                Workbooks(ii).File.FileStatusGuid = CellValue
                Workbooks(ii).UpdateProcessingStatus(StatusCode)
            End If
        Next

        ' Returns False only when every workbook was skipped. Example: 3 selected with 1 lacking
        ' worksheets updates 2, reports 1 and returns True; with all 3 lacking worksheets it
        ' returns False and nothing is written.
        IsMultipleInvalidSelectionsOkay = (GridRowAffected = Workbooks.Count)

        ' The report of skipped workbooks appears whenever at least one was skipped, with its
        ' window metrics stored per connection.
        If GridRowAffected Then SytarelMain.oNeedle.Report(SytarelMain.oAgora.Translate("@BGT_GV_REPORT"), New WindowMetricDetail("SYTAREL", "wmGridViewReport" & _ConnectionClone.AlchemyConnectionIndex.ToString), sb.ToString, New EventHandler(AddressOf HelpClick))
        If IsMultipleInvalidSelectionsOkay Then Return False Else Return True
    End Function

    ''' <summary>
    ''' Same pattern as the profile lookup: preselect the first non-empty contact, treat an empty
    ''' result as cancel, then set the chosen contact on every workbook.
    ''' </summary>
    Private Function LookupContact(ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)) As Boolean
        Dim lkpCntct As String = ""
        Dim CellValue As String

        For ii = 0 To Workbooks.Count - 1
            If Workbooks(ii).File.ContactGuid <> "" Then
                lkpCntct = Workbooks(ii).File.ContactGuid
                Exit For
            End If
        Next

        CellValue = Connection.Database.TableHandlers.Contact.Lookup(lkpCntct)
        If CellValue = "" Then Return False
        For ii = 0 To Workbooks.Count - 1
            Workbooks(ii).File.ContactGuid = CellValue
        Next
        Return True
    End Function

    Private Function LookupDispatchFilePath(ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)) As Boolean
        Dim CurrentValue As String = ""
        For ii = 0 To Workbooks.Count - 1
            If Workbooks(ii).File.DispatchPath <> "" Then
                CurrentValue = Workbooks(ii).File.DispatchPath
                Exit For
            End If
        Next

        ' The folder dialog starts at the first non-empty dispatch path; Cancel returns False and
        ' leaves every path as it was.
        Dim fbd As New FolderBrowserDialog
        fbd.Description = SytarelMain.oAgora.Translate("@SELECT_PLS3%", "@FILEPATH")
        fbd.ShowNewFolderButton = True
        fbd.SelectedPath = CurrentValue

        If fbd.ShowDialog <> System.Windows.Forms.DialogResult.OK Then Return False

        For ii = 0 To Workbooks.Count - 1
            Workbooks(ii).File.DispatchPath = fbd.SelectedPath
        Next

        Return True
    End Function

    Private Function LookupComment(ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)) As Boolean
        Dim CurrentValue As String = ""
        For ii = 0 To Workbooks.Count - 1
            If Workbooks(ii).File.Comments <> "" Then
                CurrentValue = Workbooks(ii).File.Comments
                Exit For
            End If
        Next

        Dim CellValue As String = ""
        ' The first non-empty comment seeds the multi-line editor, and the edited text replaces
        ' the comment on every workbook.
        If Not LookupTextBoxMultiline(CurrentValue, CellValue) Then Return False
        For ii = 0 To Workbooks.Count - 1
            Workbooks(ii).File.Comments = CellValue
        Next
        Return True
    End Function

    Private Function LookupNotesWorksheet(ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)) As Boolean
        ' Notes worksheets differ per workbook, so exactly one workbook must be selected. Both
        ' message branches end without a Return, so the function yields False and nothing is
        ' written.
        If Workbooks.Count <> 1 Then
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine(SytarelMain.oAgora.Translate("@INVALID_SELECT"))
            sb.Append(SytarelMain.oAgora.Translate("@EDIT_ONLY_ONE", "@BGT_NOTESHEET"))
            SytarelMain.SafeMessage(sb.ToString, "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
        ElseIf Workbooks(0).Workbook.WorksheetDetails.Count = 0 Then
            SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@WS_AVAILNOSEL"), "", MessageBoxButtons.OK, MessageBoxIcon.Hand, Nothing)
        Else
            Dim ws As String = ""
            ' An empty choice from the worksheet lookup counts as cancel.
            ws = Workbooks(0).Workbook.LookupWorksheets(Connection, Workbooks(0).Workbook.NotesWorksheet)
            If ws = "" Then Return False
            Workbooks(0).Workbook.NotesWorksheet = ws
            Return True
        End If
    End Function

    Private Function LookupDateDue(ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook)) As Boolean
        ' Seeds the date dialog with the first set due date, or with DateTimeDefault when none is
        ' set, and applies the chosen date to every workbook.
        Dim CurrentValue As DateTime = SytarelMain.DateTimeDefault
        For ii = 0 To Workbooks.Count - 1
            If Workbooks(ii).File.DateDue <> SytarelMain.DateTimeDefault Then
                CurrentValue = Workbooks(ii).File.DateDue
                Exit For
            End If
        Next

        Dim CellValue As Date
        If Not LookupDate(CurrentValue, CellValue) Then Return False
        For ii = 0 To Workbooks.Count - 1
            Workbooks(ii).File.DateDue = CellValue
        Next
        Return True
    End Function

    ''' <summary>
    ''' Workbooks is ByRef, so when the user narrows the selection to one profile the caller's list
    ''' is replaced as well.
    ''' </summary>
    Private Function LookupUserDefinedField(ByRef Workbooks As List(Of VbmBudgetFileItemHelperWorkbook), ByVal UdfIndex As Integer) As Boolean

        Dim DataIndex As Integer
        Dim udfv As VbmUserDefinedFieldBudgetItemValue
        Dim prfl As VbmProfileItem
        Dim CellValue As String
        Dim sl As New SortedList(Of String, VbmProfileItem)

        ' A profile with Guid from a 0 constructor only seeds the loop; each change of ProfileGuid
        ' looks the profile up and adds it to the sorted list once.
        prfl = New VbmProfileItem(0)
        For ii = 0 To Workbooks.Count - 1
            'First test for profile uniqueness
            If prfl.Guid <> Workbooks(ii).File.ProfileGuid Then
                prfl = Connection.Database.TableHandlers.Profile.FindByGuid(Workbooks(ii).File.ProfileGuid)
                ' A missing profile logs a warning and cancels the whole edit.
                If prfl Is Nothing Then SytarelMain.oAgora.Debug.Warning("Can't find Profile", Workbooks(ii).File.ProfileGuid, ii, Workbooks(ii).File.Name) : Return False
                If Not sl.ContainsKey(prfl.Guid) Then sl.Add(prfl.Guid, prfl)
            End If
        Next

        CellValue = ""
        ' Allowed values depend on the profile, so a selection spanning several profiles makes the
        ' user choose one, and only workbooks of that profile are kept.
        If sl.Count > 1 Then
            'must inform user that they are trying to lookup one profile with multiple different profiles in the data
            If Not LookupProfile(sl, Workbooks, CellValue) Then Return False

            Dim newWorkbooks As New List(Of VbmBudgetFileItemHelperWorkbook)
            For jj = 0 To Workbooks.Count - 1
                If Workbooks(jj).File.ProfileGuid = CellValue Then
                    newWorkbooks.Add(Workbooks(jj))
                End If
            Next
            Workbooks = newWorkbooks
        End If

        'Decipher CurrentValue from the first datapoint
        DataIndex = CType(Workbooks(0).Tag, WorkbookTagData).DataIndex

        CellValue = ""

        'Find first non-empty value
        For ii = 0 To Workbooks.Count - 1
            If Not (_WorkbookUdfValues(CType(Workbooks(ii).Tag, WorkbookTagData).DataIndex)(UdfIndex).UdfValue = "") Then
                CellValue = _WorkbookUdfValues(CType(Workbooks(ii).Tag, WorkbookTagData).DataIndex)(UdfIndex).UdfValue
                Exit For
            End If
        Next

        Dim sl2 As List(Of List(Of String)) = Nothing
        If Not _UdfValues.TryGetValue(Workbooks(0).File.ProfileGuid, sl2) Then
            SytarelMain.oAgora.Debug.Warning("Missing UdfValue list", DataIndex)
            Return False
        End If

        Dim lkpVal As String = ""
        ' A non-empty allowed-value list means a pick from the list; otherwise free input checked
        ' against the field's type. Fields of any other type fall through with lkpVal still empty.
        If sl2(UdfIndex).Count Then
            If Not LookupUserDefinedFieldValue(sl2(UdfIndex), _Udfs(UdfIndex), CellValue, lkpVal) Then Return False
        Else

            Select Case _Udfs(UdfIndex).UdfType
                Case VbmUdfStyle.String : If Not LookupInputText(_Udfs(UdfIndex).UdfName, SytarelMain.oAgora.Translate("@ENTER_VAL_FOR", _Udfs(UdfIndex).UdfName), CellValue, lkpVal) Then Return False
                Case VbmUdfStyle.Numeric : If Not LookupInputNumeric(_Udfs(UdfIndex).UdfName, SytarelMain.oAgora.Translate("@ENTER_VAL_FOR", _Udfs(UdfIndex).UdfName), CellValue, lkpVal) Then Return False
                Case VbmUdfStyle.DateTime : If Not LookupInputDateTime(_Udfs(UdfIndex).UdfName, SytarelMain.oAgora.Translate("@ENTER_VAL_FOR", _Udfs(UdfIndex).UdfName), CellValue, lkpVal) Then Return False
            End Select
        End If

        Dim WorkbookIndex As Integer
        ' Each workbook's value is written at once together with a synchronisation record; the
        ' first failure stops the loop and leaves earlier writes in place.
        For ii = 0 To Workbooks.Count - 1
            WorkbookIndex = CType(Workbooks(ii).Tag, WorkbookTagData).DataIndex
            udfv = _WorkbookUdfValues(WorkbookIndex)(UdfIndex)
            udfv.UdfValue = lkpVal
            _WorkbookUdfValues(WorkbookIndex)(UdfIndex) = udfv
            If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.Update(_Udfs(UdfIndex), udfv) Then Return False
            If Not Connection.WriteSynchronisationRecord Then Return False
            _IsWriteOccurred = True
        Next
        Return True
    End Function

    Private Sub frmLookup_HelpClick() Handles frmLookup.HelpClick
        HelpClick(Nothing, Nothing)
    End Sub

    Private Sub frmLookup_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles frmLookup.Resize
        Select Case _LookupStyle
            ' Single-line dialog styles keep their minimum height when resized in the normal
            ' window state.
            Case LookupStyle.DateTimePicker, LookupStyle.InputText, LookupStyle.InputNumeric, LookupStyle.InputDateTime
                If frmLookup.WindowState <> FormWindowState.Normal Then Exit Sub
                frmLookup.Height = frmLookup.MinimumSize.Height
            Case LookupStyle.ListViewWithInstruction
                If lvLookup.Columns.Count = 0 Then Exit Sub
                Dim TotalColumnWidth As Integer = 0
                ' The list's last column takes the remaining width. Example: list width 400 with
                ' other columns 150 and 100 gives 400 - 250 - 20 = 130.
                For ii = 0 To lvLookup.Columns.Count - 2
                    TotalColumnWidth += lvLookup.Columns(ii).Width
                Next
                lvLookup.Columns(lvLookup.Columns.Count - 1).Width = lvLookup.Width - TotalColumnWidth - 20
        End Select
    End Sub

    Private Sub frm_ProcessData(ByRef Cancel As Boolean) Handles frmLookup.ProcessData
        ' Both checks set or clear an error on the instruction label before the form-wide
        ' validation reads the error provider.
        ValidateInputNumeric()
        ValidateInputDateTime()
        If Not SytarelMain.oNeedle.FormValidation.ValidateFormForContinue(frmLookup.Controls, frmLookup.ErrorProvider1, SytarelMain.ProjectDisplayName, False, True) Then Cancel = True : Exit Sub
        ' A list lookup also needs one selected item. Setting Cancel refuses the OK, and window
        ' metrics are saved only for accepted input.
        If _LookupStyle = LookupStyle.ListViewWithInstruction Then If lvLookup.SelectedItems.Count = 0 Then Cancel = True : Exit Sub
        SytarelMain.oNeedle.WindowMetrics.SaveFromForm(frmLookup, LookupWindowMetrics)
    End Sub

    Private Sub lvLookup_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvLookup.DoubleClick
        frmLookup.OkClick()
    End Sub

    Private Sub txtLookup_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLookup.LostFocus
        ValidateInputNumeric()
        ValidateInputDateTime()
    End Sub

    Private Sub dtpLookupSystem_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dtpLookupSystem.ValueChanged
        If _IsIgnoreEvents Then Exit Sub
        ' Mirrors the system picker into the text box; ValidateInputDateTime sets the picker from
        ' the text under _IsIgnoreEvents so the two do not keep updating each other.
        txtLookup.Text = dtpLookupSystem.Value.ToString
    End Sub

    Private Sub chkShowTime_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowTime.Click
        dtpLookup.ShowTime = chkShowTime.Checked
    End Sub

    Private Sub ValidateInputNumeric()
        ' Runs only for numeric input, since it is also called for every other lookup style.
        If _LookupStyle <> LookupStyle.InputNumeric Then Exit Sub
        Dim dResult As Double
        If Not Double.TryParse(txtLookup.Text, dResult) Then
            frmLookup.ErrorProvider1.SetError(lblInstruction, "Value is not numeric")
        Else
            frmLookup.ErrorProvider1.SetError(lblInstruction, "")
        End If
    End Sub

    Private Sub ValidateInputDateTime()
        If _LookupStyle <> LookupStyle.InputDateTime Then Exit Sub
        Dim dResult As Date
        If Not Date.TryParse(txtLookup.Text, dResult) Then
            frmLookup.ErrorProvider1.SetError(lblInstruction, "Value is not a date")
        Else

            Try
                _IsIgnoreEvents = True
                ' Only the date part is pushed into the picker.
                dtpLookupSystem.Value = dResult.Date
            Finally
                _IsIgnoreEvents = False
            End Try

            frmLookup.ErrorProvider1.SetError(lblInstruction, "")
        End If
    End Sub

    Public Sub HelpClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Connection.EnsureDisplayIsUpToDate()
        SytarelMain.oAgora.HelpDisplay("SYTAREL:GridView")
    End Sub

    ''' <summary>
    ''' Writes the given workbooks' fixed fields in one transaction. The result combines the
    ''' budget-changed flag with flags for workbooks deleted by another user and for contacts that
    ''' no longer exist, or is Failed after a rollback.
    ''' </summary>
    Private Function WriteSafe(ByRef Workbooks As List(Of VbmBudgetFileItemHelperWorkbook), ByVal IsAllowProcessingStatusUpdateFromOtherUser As Boolean) As WriteSafeResult
        Try
            ' When the display cannot be brought up to date, Nothing is returned, which for this
            ' enum is zero with no flags set.
            If Not Connection.EnsureDisplayIsUpToDate Then Return Nothing

            Dim sb As New System.Text.StringBuilder
            Dim DeletedWorkbooks As New List(Of Integer)
            Try
                Dim rowid As Integer
                Dim resultFilter As WriteSafeResult = 0
                Dim resultDelete As WriteSafeResult = 0

                SytarelMain.oAgora.Fenteno.ConnectionBeginTransaction(Connection.Object)

                ' A restructure-in-progress message is added inside the transaction; the Finally
                ' below deletes all system messages on every exit path.
                Dim SystemMessageItem As New VbmSystemMessageItem(VbmSystemMessageStyle.BudgetRestructureInProgress)
                Connection.Database.TableHandlers.SystemMessage.Add(SystemMessageItem)

                For ii = 0 To Workbooks.Count - 1
                    ' Stored dates, and the processing status when allowed, are reloaded before
                    ' each write, so values changed meanwhile by other users are kept.
                    RefreshWorkbookDetail(Workbooks(ii), IsAllowProcessingStatusUpdateFromOtherUser)

                    Dim wseResult As WriteSafeResult = Connection.Database.TableHandlers.BudgetFileWorkbookFile.WriteSafe(Workbooks(ii), True)
                    ' A workbook deleted by someone else is reported and remembered by its
                    ' position so it can be marked below, and its failure does not roll back the
                    ' others.
                    If CBool(wseResult And WriteSafeResult.InvalidProfileDetected) Then
                        resultDelete = resultDelete Or WriteSafeResult.InvalidProfileDetected
                        sb.AppendLine(SytarelMain.oAgora.Translate("@DELETE_BYOTHER") & " (" & CType(Workbooks(ii).Tag, WorkbookTagData).Path & ")")
                        DeletedWorkbooks.Add(ii)
                    Else
                        If CBool(wseResult And WriteSafeResult.Failed) Then GoTo Rollback

                        ' Once BudgetChanged is in resultFilter it stays there; until then, each
                        ' workbook without a budget change sets NoResult.
                        If CBool(wseResult And WriteSafeResult.BudgetChanged) Then
                            If (resultFilter And WriteSafeResult.BudgetChanged) = 0 Then resultFilter = WriteSafeResult.BudgetChanged
                        ElseIf (resultFilter And WriteSafeResult.BudgetChanged) = 0 Then
                            resultFilter = WriteSafeResult.NoResult
                        End If

                        ' Only the first workbook with a missing contact adds a line to the
                        ' report, since the flag is set after it.
                        If CBool(wseResult And WriteSafeResult.InvalidContactDetected) AndAlso Not CBool(resultDelete And WriteSafeResult.InvalidContactDetected) Then
                            resultDelete = resultDelete Or WriteSafeResult.InvalidContactDetected
                            sb.AppendLine(SytarelMain.oAgora.Translate("@CONTACT_DNE") & " (" & CType(Workbooks(ii).Tag, WorkbookTagData).Path & ").")
                        End If
                    End If

                    ' A workbook updated successfully also has all its user-defined field values
                    ' written again; any failure rolls back the whole transaction.
                    If CBool(wseResult And WriteSafeResult.UpdatedSuccessfully) Then
                        For jj = 0 To _Udfs.Count - 1
                            Dim udfValue As VbmUserDefinedFieldBudgetItemValue = _WorkbookUdfValues(CType(Workbooks(ii).Tag, WorkbookTagData).DataIndex)(jj)
                            If Not Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.Update(_Udfs(jj), udfValue) Then GoTo Rollback
                        Next
                    End If
                Next

                ' Old marks are cleared first, so only workbooks deleted in this write are marked.
                ' Each changed tag copy is assigned back to the workbook.
                If DeletedWorkbooks.Count Then MarkClear()

                rowid = -1
                For ii = 0 To DeletedWorkbooks.Count - 1
                    Dim wd As WorkbookTagData = CType(Workbooks(DeletedWorkbooks(ii)).Tag, WorkbookTagData)
                    wd.IsMarked = True
                    Workbooks(DeletedWorkbooks(ii)).Tag = wd
                Next

                ' The commit happens only after the synchronisation record is written; when that
                ' record fails, control falls through to the rollback.
                If Connection.WriteSynchronisationRecord Then
                    SytarelMain.oAgora.Fenteno.ConnectionCommit(Connection.Object)

                    If sb.Length Then
                        SytarelMain.oNeedle.Report(SytarelMain.oAgora.Translate("@BGT_GV_REPORT"), New WindowMetricDetail("SYTAREL", "wmGridViewReportWrite" & _ConnectionClone.AlchemyConnectionIndex.ToString), sb.ToString, New EventHandler(AddressOf HelpClick))
                    End If

                    _IsWriteOccurred = True
                    ' Example: a budget change and one workbook deleted by another user give
                    ' BudgetChanged Or InvalidProfileDetected.
                    Return resultFilter Or resultDelete
                End If

Rollback:
                SytarelMain.oAgora.Fenteno.ConnectionRollback(Connection.Object)
                Return WriteSafeResult.Failed

            Finally
                'Make sure table lock on systemmessage is not left pending
                Connection.Database.TableHandlers.SystemMessage.DeleteAll()
            End Try

        Finally
            fps.Focus()
        End Try
    End Function

    ''' <summary>
    ''' Path, Name, ProcessingStatus and the four tracking dates are read-only; every other column,
    ''' including every user-defined field, can be edited.
    ''' </summary>
    Private Function IsEditableColumn(ByVal ColumnIndex As Integer) As Boolean
        Select Case ColumnIndex
            Case CType(ColumnItem.Path, Integer)
                Return False
            Case CType(ColumnItem.Name, Integer)
                Return False
            Case CType(ColumnItem.ProcessingStatus, Integer)
                Return False
            Case CType(ColumnItem.DateDispatched, Integer)
                Return False
            Case CType(ColumnItem.DateReceived, Integer)
                Return False
            Case CType(ColumnItem.DateValidated, Integer)
                Return False
            Case CType(ColumnItem.DateTransferred, Integer)
                Return False
            Case Else
                Return True
        End Select
    End Function

    Private Function GetRowIndex(ByVal GridRow As Integer) As Integer
        ' Maps a grid row, which may have been sorted or moved, to its index in _Workbooks through
        ' the tag of column 0.
        Return CType(fpsSheet1.Cells(GridRow, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag, Integer)
    End Function

    Private Function GetIsEditable(ByVal GridRow As Integer) As Boolean
        Return CType(fpsSheet1.Cells(GridRow, CType(TagDataColumnIndex.IsEditable, Integer)).Tag, Boolean)
    End Function

    Private Sub tsbHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbHelp.Click
        HelpClick(sender, e)
    End Sub

    Private Sub tsbClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbClose.Click
        Finish()
    End Sub

    Private Sub tsbAutosize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbAutosize.Click
        Connection.EnsureDisplayIsUpToDate()
        Dim CellRanges As CellRange() = GetSelections()
        Dim SelectedRange As CellRange
        For ii = 0 To CellRanges.Length - 1
            SelectedRange = CellRanges(ii)
            ' Resizes each selected column to fit its content, leaving room for the sort arrow
            ' when one is shown.
            For jj = SelectedRange.Column To SelectedRange.Column + SelectedRange.ColumnCount - 1
                If fpsSheet1.Columns(jj).SortIndicator <> Model.SortIndicator.None Then
                    fpsSheet1.Columns(jj).Width = fpsSheet1.Columns(jj).GetPreferredWidth + _SortIndicatorPictureWidth
                Else
                    fpsSheet1.Columns(jj).Width = fpsSheet1.Columns(jj).GetPreferredWidth
                End If
            Next
        Next
    End Sub

    Private Sub tsbSelectAllColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSelectAllColumns.Click
        Connection.EnsureDisplayIsUpToDate()
        ' Adds one selection over the whole sheet.
        fps.Sheets(0).AddSelection(0, 0, fpsSheet1.RowCount, fpsSheet1.ColumnCount)
    End Sub

    Private Sub tsbSelectColumns_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbSelectColumns.Click
        Connection.EnsureDisplayIsUpToDate()
        Dim CellRanges As CellRange() = GetSelections()
        Dim SelectedRange As CellRange
        For ii = 0 To CellRanges.Length - 1
            SelectedRange = CellRanges(ii)
            ' Extends each selected range to every row of its columns.
            fps.Sheets(0).AddSelection(0, SelectedRange.Column, fpsSheet1.Rows.Count, SelectedRange.ColumnCount)
        Next
    End Sub

    Private Sub tsbDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDelete.Click
        Connection.EnsureDisplayIsUpToDate()
        Dim sr As CellRange()
        sr = GetSelections()
        Dim rowIndex As Integer ' This is spreadwise not gridwise
        Dim dedupRowIndex As New List(Of Integer)
        Dim cr As CellRange
        Dim sb As New System.Text.StringBuilder
        Dim skippedRowCount As Integer = 0
        Dim WorkbookIndex As Integer
        Dim sl As New SortedList(Of Integer, VbmBudgetFileItemHelperWorkbook)
        'Determine Selected Row units
        With fpsSheet1
            sb.AppendLine(SytarelMain.oAgora.Translate("@SELECTED_ITEMS"))
            sb.AppendLine()
            ' Collects deletable rows, counting each workbook once. Rows without delete rights are
            ' still listed in the report but marked with an asterisk and not deleted.
            For ii = 0 To sr.Length - 1
                cr = sr(ii)
                For jj = cr.Row To cr.Row + cr.RowCount - 1
                    WorkbookIndex = CType(.Cells(jj, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag, Integer)
                    If dedupRowIndex.IndexOf(WorkbookIndex) <> -1 Then Continue For

                    If CBool(.Cells(jj, CType(TagDataColumnIndex.IsDeletable, Integer)).Tag) Then
                        ' Clones are passed to the delete helper, and each clone's Tag is set to
                        ' its grid row.
                        sl.Add(jj, CType(_Workbooks(WorkbookIndex).Clone, VbmBudgetFileItemHelperWorkbook))
                        sl(jj).Tag = jj
                        dedupRowIndex.Add(WorkbookIndex)
                    Else
                        skippedRowCount += 1
                        sb.Append("* ")
                    End If
                    sb.AppendLine(.Cells(jj, CType(ColumnItem.Name, Integer)).Text & " (" & .Cells(jj, CType(ColumnItem.Path, Integer)).Text & ")")
                Next
            Next

            If skippedRowCount Then
                sb.AppendLine()
                sb.AppendLine("* " & SytarelMain.oAgora.Translate("@SEC_PERM_NODEL"))
            End If

            SytarelMain.oNeedle.Report(SytarelMain.oAgora.Translate("@BGT_GV_REPORT"), New WindowMetricDetail("SYTAREL", "wmGridViewReportDelete" & _ConnectionClone.AlchemyConnectionIndex.ToString), sb.ToString, New EventHandler(AddressOf HelpClick))
            ' The report always appears; nothing is asked or deleted when no selected row may be
            ' deleted.
            If sl.Count = 0 Then Exit Sub
            If SytarelMain.SafeMessage(SytarelMain.oAgora.Translate("@SELECTED_DEL?"), "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, Nothing) <> System.Windows.Forms.DialogResult.Yes Then Exit Sub

            'Execute
            Dim RawSelection As New List(Of VbmBudgetFileItemHelperWorkbook)
            For ii = 0 To sl.Values.Count - 1
                RawSelection.Add(sl.Values.Item(ii))
            Next
            If Not WorkbookHelper.Delete(Connection, RawSelection) Then Exit Sub

            'Mark as deleted in grid index
            For ii = sl.Keys.Count - 1 To 0 Step -1
                .Rows.Item(sl.Keys.Item(ii)).Remove()
            Next
        End With
    End Sub

    Private Sub tsbViewFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbViewFile.Click
        Connection.EnsureDisplayIsUpToDate()
        If Not SytarelMain.oExcel.IsExcelReady Then Exit Sub

        Dim sr As CellRange() = GetSelections()
        Dim cr As CellRange
        'Determine Selected Row units
        For ii = 0 To sr.Length - 1
            cr = sr(ii)
            With fpsSheet1
                ' Every row of every range opens its workbook, so a workbook selected twice opens
                ' twice.
                For jj = cr.Row To cr.Row + cr.RowCount - 1
                    _Workbooks(CInt(.Cells(jj, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag)).OpenInExcel(Connection, "")
                Next
            End With
        Next
    End Sub

    Private Sub tsbPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPrint.Click
        Connection.EnsureDisplayIsUpToDate()

        Dim ReportForm As BudgetReport
        Dim sr As CellRange()
        Dim dedupRowIndex As New List(Of Integer)
        Dim cr As CellRange
        Dim sl As New SortedList(Of Integer, VbmBudgetFileItemHelperWorkbook)
        Dim WsIndex As Integer

        sr = GetSelections()

        'Determine Selected Row units
        With fpsSheet1
            ' Builds a list of distinct workbook clones in _Workbooks order. Each clone's Tag is
            ' set to its tree path string for the report.
            For ii = 0 To sr.Length - 1
                cr = sr(ii)
                For jj = cr.Row To cr.Row + cr.RowCount - 1
                    WsIndex = CType(.Cells(jj, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag, Integer)
                    If dedupRowIndex.IndexOf(WsIndex) <> -1 Then Continue For
                    sl.Add(WsIndex, CType(_Workbooks(WsIndex).Clone, VbmBudgetFileItemHelperWorkbook))
                    sl(WsIndex).Tag = CType(_Workbooks(WsIndex).Tag, WorkbookTagData).Path
                    dedupRowIndex.Add(WsIndex)
                Next
            Next
        End With

        Dim RawSelection As New List(Of VbmBudgetFileItemHelperWorkbook)
        For ii = 0 To sl.Values.Count - 1
            RawSelection.Add(sl.Values.Item(ii))
        Next

        ReportForm = New BudgetReport(Connection.ConnectionIndex, RawSelection, "@BGT_GV_REPORT")
        ReportForm.ShowDialog()
    End Sub

    Private Sub tsbDispatchViaFileSystem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDispatchViaFileSystem.Click
        Connection.EnsureDisplayIsUpToDate()
        ' The dispatch, email and reminder tools all receive the distinct Guids of the selected
        ' workbooks and show the matching form through the controller.
        Dim OneSelectionBookGuids As List(Of String) = GetWorkbookGuidsBySelection()
        Connection.FormControllers.Show(FormControllerShowStyle.DispatchToFileSystem, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", OneSelectionBookGuids, False)
    End Sub

    Private Sub tsbDispatchViaEmail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbDispatchViaEmail.Click
        Connection.EnsureDisplayIsUpToDate()
        Dim OneSelectionBookGuids As List(Of String) = GetWorkbookGuidsBySelection()
        Connection.FormControllers.Show(FormControllerShowStyle.DispatchViaEmail, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", OneSelectionBookGuids, False)
    End Sub

    Private Sub tsbReminders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbReminders.Click
        Connection.EnsureDisplayIsUpToDate()
        Dim OneSelectionBookGuids As List(Of String) = GetWorkbookGuidsBySelection()
        Connection.FormControllers.Show(FormControllerShowStyle.Reminders, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, "", OneSelectionBookGuids, False)
    End Sub

    Private Sub tsbEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbEdit.Click
        Connection.EnsureDisplayIsUpToDate()
        ' Only the first selection is used, and only its top row is edited.
        Dim cr As CellRange = fpsSheet1.GetSelection(0)
        If cr Is Nothing Then Exit Sub
        Dim RowIndex As Integer = CType(fpsSheet1.Cells(cr.Row, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag, Integer)
        Dim workbookGuids As New List(Of String)
        workbookGuids.Add(_Workbooks(RowIndex).File.Guid)
        Connection.FormControllers.Show(FormControllerShowStyle.WorkbookManager, Connection, False, WorkbookUtilityStyle.RecalculateVisionFormulasNot, False, VbmBudgetObjectStyle.Invalid, _Workbooks(RowIndex).File.BudgetGroupGuid, workbookGuids, False)
        ' After the manager form, the workbook and its user-defined field values are reloaded from
        ' the database. The old tag is kept so DataIndex and path stay valid, and the grid row is
        ' redrawn.
        Dim RefreshedWorkbook As VbmBudgetFileItemHelperWorkbook = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(workbookGuids(0))
        RefreshedWorkbook.Tag = _Workbooks(RowIndex).Tag
        _Workbooks(RowIndex) = RefreshedWorkbook
        _WorkbookUdfValues(RowIndex) = Connection.Database.TableHandlers.UserDefinedFieldsBudgetItemValue.FindListByObject(New SytarelBudgetObject(_Workbooks(RowIndex)))

        For ii = 0 To fpsSheet1.Columns.Count - 1
            SynchroniseGridText(cr.Row, ii)
        Next
    End Sub

    ''' <summary>
    ''' Returns the grid row showing the workbook with this DataIndex, or -1 when the row has been
    ''' removed or the index is negative.
    ''' </summary>
    Private Function FindRowIndexByWorkbookDataIndex(ByVal DataIndex As Integer) As Integer
        If DataIndex < 0 Then Return -1

        With fpsSheet1
            Try
                ' Fast path for rows still in crawl order, where row equals DataIndex; a row
                ' number past the end is caught, and the full scan follows.
                If CType(.Cells(DataIndex, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag, Integer) = DataIndex Then Return DataIndex
            Catch
            End Try

            For ii = 0 To .Rows.Count - 1
                If CType(.Cells(ii, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag, Integer) = DataIndex Then Return ii
            Next
        End With
        Return -1
    End Function

    ''' <summary>
    ''' Redraws the columns that writes or other users can change, which RefreshWorkbookDetail
    ''' reloads from the store.
    ''' </summary>
    Private Sub SynchroniseReadOnlyColumns(ByVal RowIndex As Integer)
        SynchroniseGridText(RowIndex, CType(ColumnItem.DateDispatched, Integer))
        SynchroniseGridText(RowIndex, CType(ColumnItem.DateReceived, Integer))
        SynchroniseGridText(RowIndex, CType(ColumnItem.DateValidated, Integer))
        SynchroniseGridText(RowIndex, CType(ColumnItem.DateTransferred, Integer))
        SynchroniseGridText(RowIndex, CType(ColumnItem.ProcessingStatus, Integer))
    End Sub

    ''' <summary>
    ''' A workbook no longer stored leaves the item unchanged; WriteSafe then reports it through the
    ''' handler's result.
    ''' </summary>
    Private Sub RefreshWorkbookDetail(ByRef Item As VbmBudgetFileItemHelperWorkbook, _
                                      ByVal IsAllowProcessingStatusUpdate As Boolean)
        Dim StoredWorkbook As VbmBudgetFileItemHelperWorkbook = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(Item.File.Guid)
        If StoredWorkbook Is Nothing Then Exit Sub

        Item.File.DateDispatched = StoredWorkbook.File.DateDispatched
        Item.File.DateReceived = StoredWorkbook.File.DateReceived
        Item.File.DateValidated = StoredWorkbook.File.DateValidated
        Item.File.DateTransferred = StoredWorkbook.File.DateTransferred
        If IsAllowProcessingStatusUpdate Then Item.File.ProcessingStatus = StoredWorkbook.File.ProcessingStatus
    End Sub


    ''' <summary>
    ''' Reloads the file status and processing status of every grid row from the database and
    ''' redraws those two cells; nothing runs while _IsIgnoreEvents is set.
    ''' </summary>
    Public Sub RefreshData()
        If _IsIgnoreEvents Then Exit Sub

        Dim StoredWorkbook As VbmBudgetFileItemHelperWorkbook = Nothing
        Dim DataIndex As Integer = 0
        For ii = 0 To fpsSheet1.Rows.Count - 1
            DataIndex = CType(fpsSheet1.Cells(ii, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag, Integer)
            StoredWorkbook = Nothing
            StoredWorkbook = Connection.Database.TableHandlers.BudgetFileWorkbookFile.FindByGuid(_Workbooks(DataIndex).File.Guid)
            If StoredWorkbook IsNot Nothing Then
                _Workbooks(DataIndex).File.FileStatusGuid = StoredWorkbook.File.FileStatusGuid
                _Workbooks(DataIndex).File.ProcessingStatus = StoredWorkbook.File.ProcessingStatus
                SynchroniseGridText(ii, CType(ColumnItem.FileStatus, Integer))
                SynchroniseGridText(ii, CType(ColumnItem.ProcessingStatus, Integer))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns the distinct grid rows across every selection in first-seen order; rows are grid
    ''' positions, not workbook indexes.
    ''' </summary>
    Private Function GetSelectedRows() As List(Of Integer)
        Dim FarPointGridRows As New List(Of Integer)
        Dim ActiveCellRanges As CellRange() = GetSelections()
        Dim FarPointCellRange As CellRange
        For ii = 0 To ActiveCellRanges.Length - 1
            FarPointCellRange = ActiveCellRanges(ii)
            For jj = FarPointCellRange.Row To FarPointCellRange.Row + FarPointCellRange.RowCount - 1
                If FarPointGridRows.IndexOf(jj) = -1 Then
                    FarPointGridRows.Add(jj)
                End If
            Next
        Next
        Return FarPointGridRows
    End Function

    Private Sub GetColumnBounds(ByVal cr As CellRange, ByRef ColumnStart As Integer, ByRef ColumnEnd As Integer)
        ColumnStart = cr.Column
        ColumnEnd = cr.Column + cr.ColumnCount - 1
        ' A column of -1 marks a whole-row selection. Example: Column -1 and ColumnCount 17 give
        ' bounds 0 to 17.
        If ColumnStart = -1 Then ColumnStart = 0 : ColumnEnd = cr.ColumnCount
    End Sub

    Private Function GetWorkbooksByRange(ByVal cr As CellRange) As List(Of VbmBudgetFileItemHelperWorkbook)
        Dim Workbooks As New List(Of VbmBudgetFileItemHelperWorkbook)
        For jj = cr.Row To cr.Row + cr.RowCount - 1
            ' Rows without edit rights are left out, so clearing never touches them.
            If Not CBool(fpsSheet1.Cells(jj, CType(TagDataColumnIndex.IsEditable, Integer)).Tag) Then Continue For
            Workbooks.Add(_Workbooks(GetRowIndex(jj)))
        Next
        Return Workbooks
    End Function

    Private Function GetWorkbookGuidsBySelection() As List(Of String)
        ' Counts each workbook once, so overlapping ranges do not repeat a Guid.
        Dim DedupWorkbookIndex As New List(Of Integer)
        Dim sr As CellRange() = GetSelections()
        Dim WorkbookGuids As New List(Of String)
        Dim SelectedRange As CellRange
        Dim WorkbookIndex As Integer
        For ii = 0 To sr.Length - 1
            SelectedRange = sr(ii)
            For jj = SelectedRange.Row To SelectedRange.Row + SelectedRange.RowCount - 1
                WorkbookIndex = CType(fpsSheet1.Cells(jj, CType(TagDataColumnIndex.OriginalIndex, Integer)).Tag, Integer)
                If DedupWorkbookIndex.IndexOf(WorkbookIndex) <> -1 Then Continue For
                WorkbookGuids.Add(_Workbooks(WorkbookIndex).File.Guid)
                DedupWorkbookIndex.Add(WorkbookIndex)
            Next
        Next
        Return WorkbookGuids
    End Function

    Private Sub MarkClear()
        Dim TagData As WorkbookTagData
        ' Clears the mark on every loaded workbook, writing each changed tag copy back.
        For ii = 0 To _Workbooks.Count - 1
            TagData = CType(_Workbooks(ii).Tag, WorkbookTagData)
            TagData.IsMarked = False
            _Workbooks(ii).Tag = TagData
        Next
    End Sub

    Private Sub MarkDelete(ByVal Workbooks As List(Of VbmBudgetFileItemHelperWorkbook))
        Dim TagData As WorkbookTagData
        Dim RowIndex As Integer
        ' Marked workbooks lose their grid row and are flagged deleted. Walking backwards and
        ' finding each row through FindRowIndexByWorkbookDataIndex keeps the indexes right as rows
        ' disappear.
        For ii = Workbooks.Count - 1 To 0 Step -1
            TagData = CType(Workbooks(ii).Tag, WorkbookTagData)
            If Not TagData.IsMarked Then Continue For
            RowIndex = FindRowIndexByWorkbookDataIndex(CType(Workbooks(ii).Tag, WorkbookTagData).DataIndex)
            If RowIndex <> -1 Then
                fpsSheet1.Rows(RowIndex).Remove()
            End If
            TagData.IsMarked = False
            TagData.IsDeleted = True
            Workbooks(ii).Tag = TagData
        Next

        'Ensure no index bugging
        fpsSheet1.ClearSelection()
    End Sub

    Private Function GetSelections() As CellRange()
        ' With nothing selected, the active cell becomes a one-cell range, so every toolbar action
        ' always has a target row.
        If fpsSheet1.SelectionCount = 0 Then
            Dim crs As CellRange() = New CellRange(0) {}
            crs(0) = New CellRange(fpsSheet1.ActiveCell.Row.Index, fpsSheet1.ActiveCell.Column.Index, 1, 1)
            Return crs
        Else
            Return fpsSheet1.GetSelections
        End If
    End Function
End Class
