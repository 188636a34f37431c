' Turns SQL text into the query grids and back, and sets the control up for use. Initialise stores
' the gateway object and loads icons, query mode names, grid settings, drag handlers and
' translations. Reading SQL calls GetQueryItem, which builds a query item from the filter and
' output grid rows, then has the engine convert it to text. Writing SQL goes through UpdateSql,
' which converts the text to a query item and displays it, or applies InitialiseDefaults when the
' text is blank. Initialise must run before SQL, UpdateSql or GetQueryItem, because each of them
' uses _agora.
Imports Agora.Common.Base

Partial Public Class QueryDefinitionControl
    Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

#End Region

    ''' <summary>
    ''' Hidden floating control used as the drag image. It is created in Initialise, and the shared
    ''' _DragOver handler is attached to it.
    ''' </summary>
    Private WithEvents _dragImage As Common.UI.Controls.CommonDragImage


    ''' <summary>
    ''' Assigning Nothing installs a new DefaultReferenceProvider instead, so this setter can never
    ''' leave the provider cleared.
    ''' </summary>
    Public Property ReferenceProvider() As CommonUIReferenceProvider
        Get
            Return _referenceProvider
        End Get
        Set(ByVal value As CommonUIReferenceProvider)
            If value Is Nothing Then
                _referenceProvider = New DefaultReferenceProvider
            Else
                _referenceProvider = value
            End If
        End Set
    End Property

#Region " Properties "

    ''' <summary>
    ''' Gets the SQL statement based on the current status of the filter.
    ''' </summary>
    <System.ComponentModel.DesignerSerializationVisibility( _
        System.ComponentModel.DesignerSerializationVisibility.Hidden), _
    System.ComponentModel.Browsable(False)> _
    Public Property SQL() As String
        Get
            ' Any failure while building or converting the query is logged as a warning, and the
            ' getter returns an empty string instead of throwing.
            Try
                Dim query As Engine.csDtoQueryItem = Me.GetQueryItem()
                ' GetQueryItem returns Nothing when building the query item failed, so empty text
                ' is returned.
                If query Is Nothing Then
                    Return ""
                Else
                    Dim sqlText As String = ""
                    ' The SQL text comes back through the sqlText argument. The call's own return
                    ' value is ignored here.
                    _agora.Fenteno.Query.ConvertQueryToSQL(query, sqlText)
                    Return sqlText
                End If
            Catch ex As Exception
                Me._agora.Debug.Warning(ex.Message)
            End Try
            Return ""
        End Get
        Set(ByVal value As String)
            ' value is plain SQL to be converted into a fenteno-query.
            Try
                ' Blank or whitespace-only text clears the grids through UpdateSql's default path.
                ' A Nothing value throws here and ends in the empty Catch, leaving the grids
                ' unchanged.
                If value.Trim = "" Then
                    Me.UpdateSql("", False)
                Else
                    ' This conversion only checks the SQL. The query item is discarded, and
                    ' UpdateSql converts the same text again to display it.
                    Dim query As New Engine.csDtoQueryItem
                    ' A True result from CheckFeedback is treated as a failed conversion: the user
                    ' sees the invalid-SQL message and the grids are reset to defaults.
                    If CommonUIBase.CheckFeedback(_agora.Fenteno.Query.ConvertSQLToQuery(value, query), False) Then
                        Me.SafeMessage(CommonUIBase.Translate("@INVALID_GEN2", "@SQL&"), "", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Me.UpdateSql("", False)
                        Return
                    End If
                    ' Passing False means UpdateSql does not ignore possible errors during its own
                    ' conversion.
                    Me.UpdateSql(value, False)
                End If
            Catch
                ' SQL is invalid - do nothing.
            End Try
        End Set
    End Property

#End Region


    ''' <summary>
    ''' _ignoreEvents is raised while the filter, output and selection tree are cleared. The Finally
    ''' block lowers it even if a step throws, and any exception is swallowed.
    ''' </summary>
    Private Sub ucQueryDefinition_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            _ignoreEvents = True

            Me.FilterClearAll()
            Me.OutputClearAll()
            Me.SelectionTreeClearAll()

            ' The Sort, ReverseSign and Scaling columns start hidden.
            Me.dgvOutput.Columns(OutputWindowColumnIndex.Sort).Visible = False
            ' Columns are looked up by OutputWindowColumnIndex values, so these hide-by-index
            ' lines depend on that enum matching the grid's column order.
            Me.dgvOutput.Columns(OutputWindowColumnIndex.ReverseSign).Visible = False
            Me.dgvOutput.Columns(OutputWindowColumnIndex.Scaling).Visible = False

        Catch
        Finally
            _ignoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Sets up the whole control and should run once the gateway object is available. The steps are
    ''' ordered: _agora is stored first, and TranslateControl runs last, after every child control
    ''' has been created and added.
    ''' </summary>
    Public Sub Initialise(ByVal oAgora As Gateway.csAgora)
        Me._agora = oAgora

        ' Runs before any icon is read from CommonUiBase.Icons below.
        Common.UI.CommonUiBase.Initialise()

        ' The dictionary is built fresh on each call, so repeated calls never add the same key
        ' twice to it. All icons here use the 16-pixel style.
        _icons = New Dictionary(Of String, System.Drawing.Icon)
        _icons.Add("datatypeCurrency", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeCurrency", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("datatypeDate", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeDate", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("datatypeNumber", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeNumber", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("datatypePercent", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypePercent", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("datatypePeriod", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypePeriod", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("datatypeString", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeString", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("datatypeTime", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeTime", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("delete", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "delete", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("lookup", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "lookup", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("database", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "database", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("view", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "view", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("navigateTop", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "navigateTop", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("navigateUp", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "navigateUp", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("navigateDown", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "navigateDown", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("navigateBottom", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "navigateBottom", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("table", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "table", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("tableJoin", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "tableJoin", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("hierarchy", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "hierarchy", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("folderClosed", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "folderClosed", Common.Base.CommonIconStyle.Xp16))
        _icons.Add("folderOpen", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "folderOpen", Common.Base.CommonIconStyle.Xp16))


        ' Tree images mix sizes: the table, join, hierarchy and folder icons use the 32-pixel
        ' style, and the data-type icons use the 16-pixel style.
        _imgList.Images.Add("table", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "table", Common.Base.CommonIconStyle.Xp32))
        _imgList.Images.Add("datatypeCurrency", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeCurrency", Common.Base.CommonIconStyle.Xp16))
        _imgList.Images.Add("datatypeDate", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeDate", Common.Base.CommonIconStyle.Xp16))
        _imgList.Images.Add("datatypeNumber", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeNumber", Common.Base.CommonIconStyle.Xp16))
        _imgList.Images.Add("datatypePercent", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypePercent", Common.Base.CommonIconStyle.Xp16))
        _imgList.Images.Add("datatypePeriod", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypePeriod", Common.Base.CommonIconStyle.Xp16))
        _imgList.Images.Add("datatypeString", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeString", Common.Base.CommonIconStyle.Xp16))
        _imgList.Images.Add("datatypeTime", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "datatypeTime", Common.Base.CommonIconStyle.Xp16))
        _imgList.Images.Add("tableJoin", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "tableJoin", Common.Base.CommonIconStyle.Xp32))
        _imgList.Images.Add("hierarchy", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "hierarchy", Common.Base.CommonIconStyle.Xp32))
        _imgList.Images.Add("folderClosed", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "folderClosed", Common.Base.CommonIconStyle.Xp32))
        _imgList.Images.Add("folderOpen", CommonBase.Resources.GetIcon(Common.UI.CommonUiBase.Icons, "folderOpen", Common.Base.CommonIconStyle.Xp32))

        tvSelection.ImageList = _imgList

        ' Maps display names to engine query mode codes. Note that the "Data Link" name maps to
        ' QMODE_DETAIL_LINK.
        Me._queryModes = New Dictionary(Of String, String)
        Me._queryModes.Add("Summary Report", Engine.csDtoQuery.LS_QUERY_MODE.QMODE_SUMMARY_REPORT)
        Me._queryModes.Add("Detail Report", Engine.csDtoQuery.LS_QUERY_MODE.QMODE_DETAIL_REPORT)
        Me._queryModes.Add("Summary Link", Engine.csDtoQuery.LS_QUERY_MODE.QMODE_SUMMARY_LINK)
        Me._queryModes.Add("Data Link", Engine.csDtoQuery.LS_QUERY_MODE.QMODE_DETAIL_LINK)
        Me._queryModes.Add("Task", Engine.csDtoQuery.LS_QUERY_MODE.QMODE_TASK)

        ' Both grids get the same settings before their own Initialise is called. Each grid is
        ' then followed by its context-menu setup.
        With Me.dgvFilter
            .AllowDrag = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToResizeRows = False
            .AllowUserToResizeColumns = True
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = True
            .ShowCellToolTips = False
            .Initialise()
        End With
        Me.InitialiseFilterContextMenu()

        With Me.dgvOutput
            .AllowDrag = True
            .AllowDrop = True
            .AllowUserToAddRows = False
            .AllowUserToResizeRows = False
            .AllowUserToResizeColumns = True
            .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

            .SelectionMode = DataGridViewSelectionMode.CellSelect
            .MultiSelect = True
            .ShowCellToolTips = False
            .Initialise()
        End With
        Me.InitialiseOutputContextMenu()
        Me.InitialiseOutputData()

        ' Zero delays with ShowAlways make tooltips appear at once and stay up, even when the
        ' control is not focused.
        _toolTip.AutoPopDelay = 0
        _toolTip.InitialDelay = 0
        _toolTip.AutomaticDelay = 0
        _toolTip.ReshowDelay = 0
        _toolTip.ShowAlways = True

        'create drag image
        _dragImage = New Common.UI.Controls.CommonDragImage
        _dragImage.BorderStyle = BorderStyle.FixedSingle
        _dragImage.BackColor = SystemColors.Window
        _dragImage.AllowDrop = True
        ' The drag image is made hidden and added to Controls. Child index 0 puts it at the top of
        ' the z-order, so it draws over the grids and tree when it is shown.
        _dragImage.Visible = False 'create it and hide it !
        Me.Controls.Add(_dragImage)
        Me.Controls.SetChildIndex(_dragImage, 0)

        ' The same _DragOver handler is attached to the drag image, the tree, both grids, the
        ' splitters and the toolbar, so drag feedback continues wherever the pointer moves inside
        ' the control.
        AddHandler _dragImage.DragOver, AddressOf _DragOver
        AddHandler tvSelection.DragOver, AddressOf _DragOver
        AddHandler dgvOutput.DragOver, AddressOf _DragOver
        AddHandler dgvFilter.DragOver, AddressOf _DragOver

        AddHandler splBottom.DragOver, AddressOf _DragOver
        AddHandler splMain.DragOver, AddressOf _DragOver
        AddHandler tsOptions.DragOver, AddressOf _DragOver

        ' Matches the toolbar colour to the bottom splitter before the options bar is
        ' synchronised.
        Me.tsOptions.BackColor = Me.splBottom.BackColor

        Me.SynchroniseOptionsBar()

        ''' * * * * * All COntrol should now be present * * * * *
        CommonUIBase.TranslateControl(Me)

    End Sub

    ''' <summary>
    ''' Builds the engine query item from the current grids. It uses _filterQueryMode.CodePath as
    ''' the constructor argument, and product and table start empty. Any exception is logged, and
    ''' Nothing is returned.
    ''' </summary>
    Private Function GetQueryItem() As Engine.csDtoQueryItem
        Try
            Dim query As New Engine.csDtoQueryItem(Me._filterQueryMode.CodePath)
            query.ProductCode = ""
            query.TableCode = ""
            ' Query mode, product and table rows set header fields on the query instead of
            ' becoming filter items. For example, a QueryMode row with CodePath "2" sets QueryMode
            ' to 2, while "abc" sets it to 0.
            For row As Integer = 0 To Me.dgvFilter.RowCount - 1
                Dim fi As qdFilterItem = FilterItemGet(row)
                Select Case fi.Category
                    Case FilterItemStyle.QueryMode
                        Dim queryMode As Integer
                        If Integer.TryParse(fi.CodePath, queryMode) Then
                            query.QueryMode = queryMode
                        Else
                            'Invalid value
                            query.QueryMode = 0
                        End If
                    Case FilterItemStyle.Product
                        query.ProductCode = fi.CodePath
                    Case FilterItemStyle.Table
                        query.TableCode = fi.CodePath
                    Case Else
                        ' The new filter item is appended, so its index is FilterListCount - 1.
                        ' The same index is used for its action, function and bracket settings and
                        ' for FilterItemReferenceSet.
                        query.FilterList.Add(fi.CodePath, fi.Value(0), fi.Value(1), fi.MultipleNumber)
                        With query.FilterList(query.FilterListCount - 1)
                            .Action = fi.Action
                            .ApplyFunction = fi.ApplyFunction
                            .BracketOpening = fi.BracketOpening
                            .BracketClosing = fi.BracketClosing
                        End With
                        Me.FilterItemReferenceSet(fi, query, query.FilterListCount - 1)
                End Select
            Next
            For row As Integer = 0 To Me.dgvOutput.RowCount - 1
                Dim oi As qdOutputItem = OutputItemGet(row)
                ' Output rows that return no item are skipped, so the output list can end up
                ' shorter than the grid's row count.
                If Not oi Is Nothing Then
                    With query.OutputList.Add
                        .CodePath = oi.CodePath
                        .Comment = oi.Comment
                        .ExtractType = oi.ExtractType
                        ' Sort index and sort mode are both taken from the item's Sort object.
                        .SortIndex = oi.Sort.Index
                        .SortMode = oi.Sort.Mode
                        .ReverseSign = oi.ReverseSign
                        .Alaise = oi.DisplayName
                        .SegmentOffset = oi.SegmentOffset
                        .SegmentLength = oi.SegmentLength
                        .Format = oi.NumberFormat
                        .ScalingOutsideAggregations = oi.Scaling
                    End With
                End If
            Next
            Return query
        Catch ex As Exception
            Me._agora.Debug.Warning(ex.Message)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Loads a query into the grids from SQL text. Blank text applies the defaults instead. If a
    ''' conversion fails, the method exits and the grids keep their current content.
    ''' isIgnorePossibleErrors is passed to CheckFeedback inverted.
    ''' </summary>
    Public Sub UpdateSql(ByVal sqlStatement As String, ByVal isIgnorePossibleErrors As Boolean)
        Try
            Dim query As New Engine.csDtoQueryItem
            If sqlStatement.Trim = "" Then
                InitialiseDefaults(query)
                ' The defaults path and the converted-SQL path below call QueryDisplay with
                ' different last arguments: False here, True there.
                Me.QueryDisplay(query, True, False, False)
            Else
                If CommonUIBase.CheckFeedback(_agora.Fenteno.Query.ConvertSQLToQuery(sqlStatement, query), Not isIgnorePossibleErrors) Then
                    Exit Sub
                End If

                ' Only the SQL path clears _filterQueryMode before display. The defaults path
                ' leaves it as it was.
                Me._filterQueryMode = Nothing
                Me.QueryDisplay(query, True, False, True)
            End If

            ' Nodes.Count is used as a Boolean, so any non-zero count scrolls the first tree node
            ' into view.
            If Me.tvSelection.Nodes.Count Then Me.tvSelection.Nodes(0).EnsureVisible()
        Catch ex As Exception
            Me._agora.Debug.Warning(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills an empty query with default product, default super-field filters and default table.
    ''' With no default product, nothing at all is applied.
    ''' </summary>
    Private Sub InitialiseDefaults(ByVal query As Engine.csDtoQueryItem)
        If _defaultProduct = "" Then
            Exit Sub
        End If

        query.ProductCode = _defaultProduct
        Dim fldId As Integer = 0
        If _defaultSuperField.Count Then
            For Each s As String In _defaultSuperField.Keys
                ' fldId is passed to FilterItemAdd and then used to index the filter list. That
                ' item's Value is replaced with the Clone of the stored default for key s.
                _agora.Fenteno.Query.FilterItemAdd(query, s, fldId, False)
                query.FilterList(fldId).Value = _defaultSuperField(s).Clone
            Next
        End If
        ' The default table is set only when a default product exists and the default table is
        ' non-empty.
        If _defaultTable = "" Then
            Exit Sub
        End If

        query.TableCode = _defaultTable
    End Sub


End Class
