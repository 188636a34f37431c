' Drives the query definition control's filter grid (dgvFilter) and field selection tree
' (tvSelection). FilterClearAll builds the grid's columns, and FilterDisplay fills one row from a
' qdFilterItem, picking an editor cell by the item's category. Each row's item is stored in the
' Tag of its Icon cell, which is how FilterItemGet and FindFilterItem map rows back to items. The
' super-field and mandatory filter dictionaries are built from the engine's MandatoryFiltersGet
' result, merged with any matching entries already in the query. Adding a filter by drop goes
' through the engine, then redisplays the whole query and selects the new row by its unique code.
Imports Agora.Engine
Imports Agora.Common
Imports Agora.Common.UI.Controls
Imports System.Resources
Imports Microsoft.VisualBasic.CompilerServices
Imports Agora.Gateway

Partial Public Class QueryDefinitionControl
    Inherits System.Windows.Forms.UserControl
#Region " Windows Form Designer generated code "

#End Region

#Region "Private Data Members"
#End Region

#Region "Private Filter Window Methods"

    ''' <summary>
    ''' Empties the grid and rebuilds its column layout. The column count is the number of names in
    ''' FilterWindowColumnIndex, and each column is then addressed by casting an enum value to an
    ''' index, so the enum's values must run 0 to n-1 with no gaps. _ignoreEvents stays True while
    ''' the grid is changed and is reset in Finally even if a step throws.
    ''' </summary>
    Private Sub FilterClearAll()
        Try

            _ignoreEvents = True
            dgvFilter.BackgroundColor = SystemColors.ControlDark
            ' Setting RowCount to 0 before ColumnCount drops every existing row, and with them the
            ' filter items held in their Icon cell Tags.
            dgvFilter.RowCount = 0
            dgvFilter.ColumnCount = System.Enum.GetNames(GetType(FilterWindowColumnIndex)).Length
            dgvFilter.RowHeadersVisible = False

            With dgvFilter
                ' Icon, Description, Lookup and Resolved are read-only and use the read-only
                ' colour; only Value1 and Value2 are left editable at column level.
                .Columns(FilterWindowColumnIndex.Icon).DefaultCellStyle.BackColor = _colours.CellReadOnly
                .Columns(FilterWindowColumnIndex.Icon).Width = 21
                .Columns(FilterWindowColumnIndex.Icon).Resizable = DataGridViewTriState.False
                .Columns(FilterWindowColumnIndex.Icon).ReadOnly = True
                .Columns(FilterWindowColumnIndex.Icon).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(FilterWindowColumnIndex.Icon).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

                .Columns(FilterWindowColumnIndex.Description).HeaderText = Translate("@DESCRIPTION")
                .Columns(FilterWindowColumnIndex.Description).Width = 150
                .Columns(FilterWindowColumnIndex.Description).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(FilterWindowColumnIndex.Description).ReadOnly = True
                .Columns(FilterWindowColumnIndex.Description).DefaultCellStyle.BackColor = _colours.CellReadOnly
                .Columns(FilterWindowColumnIndex.Description).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns(FilterWindowColumnIndex.Lookup).HeaderText = " "
                .Columns(FilterWindowColumnIndex.Lookup).Width = 21
                .Columns(FilterWindowColumnIndex.Lookup).Resizable = DataGridViewTriState.False
                .Columns(FilterWindowColumnIndex.Lookup).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(FilterWindowColumnIndex.Lookup).ReadOnly = True
                .Columns(FilterWindowColumnIndex.Lookup).DefaultCellStyle.BackColor = _colours.CellReadOnly
                .Columns(FilterWindowColumnIndex.Lookup).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns(FilterWindowColumnIndex.Value1).HeaderText = Translate("@XLB_FILTER_FRM")
                .Columns(FilterWindowColumnIndex.Value1).Width = 150
                .Columns(FilterWindowColumnIndex.Value1).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(FilterWindowColumnIndex.Value1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns(FilterWindowColumnIndex.Value2).HeaderText = Translate("@XLB_FILTER_TO")
                .Columns(FilterWindowColumnIndex.Value2).Width = 150
                .Columns(FilterWindowColumnIndex.Value2).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(FilterWindowColumnIndex.Value2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft

                .Columns(FilterWindowColumnIndex.Resolved).HeaderText = Translate("@VALUE")
                .Columns(FilterWindowColumnIndex.Resolved).Width = 150
                .Columns(FilterWindowColumnIndex.Resolved).SortMode = DataGridViewColumnSortMode.NotSortable
                .Columns(FilterWindowColumnIndex.Resolved).ReadOnly = True
                .Columns(FilterWindowColumnIndex.Resolved).DefaultCellStyle.BackColor = _colours.CellReadOnly
                .Columns(FilterWindowColumnIndex.Resolved).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            End With
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        Finally
            _ignoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Writes filterItem into an existing grid row: it sets the text, locks or unlocks the second
    ''' value, sets the editor cell, stores the item in the row, then sets the icon, colours and the
    ''' comparison tooltip. The order of these steps matters for the Icon cell Tag (see below).
    ''' </summary>
    Private Sub FilterDisplay(ByVal filterItem As qdFilterItem, ByVal row As Integer)
        Try
            _ignoreEvents = True
            dgvFilter.Item(FilterWindowColumnIndex.Description, row).Value = filterItem.DisplayName

            ' For each of the two value slots holding a reference, Value is overwritten with the
            ' reference's Name, so the grid shows the name and not the raw stored value.
            If filterItem.IsReference(0) Then
                filterItem.Value(0) = filterItem.Reference(0).Name
            End If
            If filterItem.IsReference(1) Then
                filterItem.Value(1) = filterItem.Reference(1).Name
            End If
            ' ResolvedValue is taken after the reference names are substituted, so it starts from
            ' the values being displayed.
            filterItem.ResolvedValue = filterItem.Value.Clone

            'the value is not shown for product list and query modes
            Select Case filterItem.Category
                ' Query-mode and product rows get a combo box in Value1 further down, so no text
                ' is written to the value and resolved cells here.
                Case FilterItemStyle.QueryMode, FilterItemStyle.Product
                    'value not shown
                Case Else
                    dgvFilter.Item(FilterWindowColumnIndex.Value1, row).Value = filterItem.Value(0)
                    dgvFilter.Item(FilterWindowColumnIndex.Value2, row).Value = filterItem.Value(1)
                    dgvFilter.Item(FilterWindowColumnIndex.Resolved, row).Value = filterItem.GetResolvedValue
            End Select

            'show is the field is single valued
            If filterItem.IsSingleValue Then
                ' A single-valued item has its "to" value blanked and locked, and the lookup
                ' button cell is locked as well; for a range item only Value2 is reopened.
                With dgvFilter.Item(FilterWindowColumnIndex.Value2, row)
                    .Value = ""
                    .ReadOnly = True
                    .Style.BackColor = _colours.CellReadOnly
                End With
                With dgvFilter.Item(FilterWindowColumnIndex.Lookup, row)
                    .ReadOnly = True
                    .Style.BackColor = _colours.CellReadOnly
                End With
            Else
                With dgvFilter.Item(FilterWindowColumnIndex.Value2, row)
                    .ReadOnly = False
                    .Style.BackColor = System.Drawing.SystemColors.Window
                End With
            End If

            'set up input mode
            Select Case filterItem.Category
                Case FilterItemStyle.QueryMode
                    ' The combo lists the keys of _queryModes and selects the key whose mapped
                    ' value equals CodePath. If there is no match, the first key stays selected.
                    ' For example, if CodePath equals the value stored under the second key, that
                    ' second key is shown. An empty _queryModes gives an empty item array, so
                    ' Items(0) throws and the outer Catch logs it.
                    Dim comboBox As New DataGridViewComboBoxCell
                    Dim items As String()
                    ReDim items(_queryModes.Keys.Count - 1)
                    _queryModes.Keys.CopyTo(items, 0)
                    comboBox.Items.AddRange(items)
                    dgvFilter.Item(FilterWindowColumnIndex.Value1, row) = comboBox
                    comboBox.Value = comboBox.Items(0)
                    For Each key As String In _queryModes.Keys
                        If _queryModes(key) = filterItem.CodePath Then
                            comboBox.Value = key
                            Exit For
                        End If
                    Next
                Case FilterItemStyle.Product
                    ' The product list is fetched once and cached in _productList, but _products
                    ' (description to code) is rebuilt on every call. Two products with the same
                    ' description would make Add throw, and the outer Catch would leave the row
                    ' half set up.
                    If _productList Is Nothing Then _productList = _agora.Fenteno.Product.ListGet(True)
                    Dim comboBox As New DataGridViewComboBoxCell
                    _products = New Dictionary(Of String, String)
                    For pIdx As Integer = 0 To _productList.Item.Length - 1
                        _products.Add(_productList.Item(pIdx).Description, _productList.Item(pIdx).Code)
                    Next
                    Dim items As String()
                    ReDim items(_products.Keys.Count - 1)
                    _products.Keys.CopyTo(items, 0)
                    comboBox.Items.AddRange(items)
                    dgvFilter.Item(FilterWindowColumnIndex.Value1, row) = comboBox
                    For Each key As String In _products.Keys
                        ' Codes are compared case-insensitively through ToUpper. When no product
                        ' matches, the combo is left with no value.
                        If _products(key).ToUpper = filterItem.CodePath.ToUpper Then
                            comboBox.Value = key
                            Exit For
                        End If
                    Next
                Case Else
                    ' All other categories get an image button in the Lookup cell for picking a
                    ' value.
                    Dim lookupButton As CommonDataGridViewImageButtonCell = New CommonDataGridViewImageButtonCell(dgvFilter)
                    lookupButton.Image = _icons("lookup").ToBitmap
                    dgvFilter.Item(FilterWindowColumnIndex.Lookup, row) = lookupButton
            End Select

            ' The item must be stored in the Icon cell Tag before that cell is replaced below. The
            ' replacement copies the Tag from the old cell, so this keeps the link FilterItemGet
            ' relies on.
            FilterItemSet(filterItem, row)

            If filterItem.Icon IsNot Nothing Then
                Try
                    Dim iconCell As New DataGridViewImageCell
                    iconCell.Value = filterItem.Icon.ToBitmap
                    iconCell.Tag = dgvFilter.Item(FilterWindowColumnIndex.Icon, row).Tag
                    iconCell.ToolTipText = filterItem.Comments
                    dgvFilter.Item(FilterWindowColumnIndex.Icon, row) = iconCell
                Catch
                End Try
            End If

            'Colour in the referenced cells
            If filterItem.IsReferenceWithoutValueIndicator(0) Then
                ' Value2 is only recoloured for range items, so a single-valued item keeps the
                ' read-only colour given to its "to" cell above.
                dgvFilter.Item(FilterWindowColumnIndex.Value1, row).Style.BackColor = _colours.CellReference
            Else
                dgvFilter.Item(FilterWindowColumnIndex.Value1, row).Style.BackColor = _colours.CellNormal
            End If
            If filterItem.IsSingleValue = False Then
                If filterItem.IsReferenceWithoutValueIndicator(1) Then
                    dgvFilter.Item(FilterWindowColumnIndex.Value2, row).Style.BackColor = _colours.CellReference
                Else
                    dgvFilter.Item(FilterWindowColumnIndex.Value2, row).Style.BackColor = _colours.CellNormal
                End If
            End If

            'tooltip for action
            Select Case filterItem.Action
                ' Equal, greater-than and less-than get no cell comment. Any other action puts an
                ' info comment on Value1 that names the comparison in text.
                Case csDtoQuery.LS_QUERY_FILTER_ACTION.LS_QUERY_FILTER_ACTION_EQUAL, _
                     csDtoQuery.LS_QUERY_FILTER_ACTION.LS_QUERY_FILTER_ACTION_GREATERTHEN, _
                     csDtoQuery.LS_QUERY_FILTER_ACTION.LS_QUERY_FILTER_ACTION_LESSTHEN

                    dgvFilter.Comment(FilterWindowColumnIndex.Value1, row) = Nothing

                Case Else
                    dgvFilter.Comment(FilterWindowColumnIndex.Value1, row) = New CommonDataGridViewMain.CommonDataGridViewCellCommentValue(Translate("@FILTER_COMP_OP"), Me.ConvertFilterActionToText(filterItem.Action), ToolTipIcon.Info)

            End Select


        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        Finally
            _ignoreEvents = False
        End Try
    End Sub

    ''' <summary>
    ''' Asks the engine to add a filter on codepath to query, and returns the new filter's index
    ''' within the query. It returns -1 when CheckFeedback reports a problem or the call throws, so
    ''' callers test for -1 before using the index.
    ''' </summary>
    Private Function FilterAdd(ByRef query As csDtoQueryItem, ByVal codepath As String, ByVal isNormalFilter As Boolean) As Integer
        Dim newFilterItemAdded As Integer
        Try
            If CheckFeedback(_agora.Fenteno.Query.FilterItemAdd(query, codepath, newFilterItemAdded, isNormalFilter)) Then
                Return -1
            Else
                Return newFilterItemAdded
            End If
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Rebuilds _filterSuperFields from the super fields the engine reports for the query
    ''' (MandatoryFiltersGet with True). If that call reports a problem, the method returns early
    ''' and the previous dictionary is kept. A field that already has a filter in the query takes
    ''' its value, action, function and brackets from that filter; otherwise it takes a copy of the
    ''' field's default value.
    ''' </summary>
    Private Sub InitialiseSuperFields(ByVal query As csDtoQueryItem)

        Dim superFields As csDtoFieldList = Nothing
        If CheckFeedback(_agora.Fenteno.Query.MandatoryFiltersGet(query, True, superFields)) Then Return

        _filterSuperFields = New Dictionary(Of String, qdFilterItem)

        Dim filterListIndex As Integer
        If Not superFields.Item Is Nothing Then
            For i As Integer = 0 To superFields.Item.Length - 1
                Dim item As New qdFilterItem()
                item.Category = FilterItemStyle.Superfield
                item.Description = Translate(superFields.Item(i).Description)
                item.CodePath = superFields.Item(i).CodePath
                item.IsSingleValue = superFields.Item(i).Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.LS_FIELD_FILTER_MODE_SINGLEVALUE
                item.Comments = superFields.Item(i).Comments
                item.Locked = False
                ' The index returned is -1 when the query has no filter for this code path; a
                ' found index points into query.FilterList.
                filterListIndex = query.FindFilterItem(item.CodePath, 1)
                If filterListIndex = -1 Then
                    item.Value = superFields.Item(i).DefaultValue.Clone
                Else
                    item.Value = query.FilterList.Item(filterListIndex).Value.Clone
                    item.Action = query.FilterList.Item(filterListIndex).Action
                    item.ApplyFunction = query.FilterList.Item(filterListIndex).ApplyFunction
                    item.BracketOpening = query.FilterList.Item(filterListIndex).BracketOpening
                    item.BracketClosing = query.FilterList.Item(filterListIndex).BracketClosing
                End If
                FilterItemReferenceSet(item, 0, item.Value(0))
                FilterItemReferenceSet(item, 1, item.Value(1))
                ' The dictionary is keyed by CodePath, so a code path returned twice makes Add
                ' throw. This method has no Try, so the exception reaches the caller.
                _filterSuperFields.Add(item.CodePath, item)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Must run after InitialiseSuperFields, because it walks _filterSuperFields and would fail on
    ''' Nothing. For each super field found among the query's filters, it updates the item's
    ''' references from that filter's values.
    ''' </summary>
    Private Sub InitialiseSuperFieldReferences(ByVal query As csDtoQueryItem)
        'sort out the references for the super fields
        Dim dummyFields As csDtoFieldList = Nothing
        Dim item As qdFilterItem
        Dim filterListIndex As Integer
        For Each key As String In _filterSuperFields.Keys
            item = _filterSuperFields(key)
            filterListIndex = query.FindFilterItem(item.CodePath)
            If filterListIndex <> -1 Then
                Me.FilterItemReferenceUpdate(query.FilterList.Item(filterListIndex).Value, item)
                ' When the first value is still empty after the update, the query is passed to
                ' ValidateAndClean. The feedback list it returns is not examined here.
                If item.Value(0) = "" Then
                    Dim feedbackList As csDtoQueryFeedBackList = _agora.Fenteno.Query.ValidateAndClean(query)
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same pattern as InitialiseSuperFields, but with MandatoryFiltersGet given False.
    ''' Table-modifier fields are marked TableModifier and every other field is marked Mandatory.
    ''' The result replaces _filterMandatoryFields.
    ''' </summary>
    Private Sub InitialiseMandatoryFilters(ByVal query As csDtoQueryItem)

        Dim mandatoryFields As csDtoFieldList = Nothing
        If CheckFeedback(_agora.Fenteno.Query.MandatoryFiltersGet(query, False, mandatoryFields)) Then Return

        _filterMandatoryFields = New Dictionary(Of String, qdFilterItem)

        If Not mandatoryFields.Item Is Nothing Then
            Dim filterListIndex As Integer
            For i As Integer = 0 To mandatoryFields.Item.Length - 1
                Dim item As New qdFilterItem
                If mandatoryFields.Item(i).Category = csDtoFieldItem.LS_FIELD_CATEGORY.LS_FIELD_CATEGORY_TABLEMODIFIER Then
                    item.Category = FilterItemStyle.TableModifier
                Else
                    item.Category = FilterItemStyle.Mandatory
                End If
                item.Description = Translate(mandatoryFields.Item(i).Description)
                item.CodePath = mandatoryFields.Item(i).CodePath
                item.IsSingleValue = mandatoryFields.Item(i).Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.LS_FIELD_FILTER_MODE_SINGLEVALUE
                item.Comments = mandatoryFields.Item(i).Comments
                item.Locked = False
                filterListIndex = query.FindFilterItem(item.CodePath, 1)
                If filterListIndex = -1 Then
                    item.Value = mandatoryFields.Item(i).DefaultValue.Clone
                    ' Defaults are filled so that neither slot is empty: a default of ("", "")
                    ' becomes ("<ALL>", "<ALL>"), and ("A", "") becomes ("A", "A").
                    If item.Value(0) = "" Then
                        item.Value(0) = "<ALL>"
                    End If
                    If item.Value(1) = "" Then
                        item.Value(1) = item.Value(0)
                    End If
                Else
                    item.Value = query.FilterList.Item(filterListIndex).Value.Clone
                    item.Action = query.FilterList.Item(filterListIndex).Action
                    item.ApplyFunction = query.FilterList.Item(filterListIndex).ApplyFunction
                    item.BracketOpening = query.FilterList.Item(filterListIndex).BracketOpening
                    item.BracketClosing = query.FilterList.Item(filterListIndex).BracketClosing
                End If

                FilterItemReferenceSet(item, 0, item.Value(0))
                FilterItemReferenceSet(item, 1, item.Value(1))

                ' For mandatory fields the references are refreshed from the query's filter
                ' straight away, instead of in a separate pass as for super fields.
                If filterListIndex <> -1 Then
                    Me.FilterItemReferenceUpdate(query.FilterList.Item(filterListIndex).Value, item)
                End If

                _filterMandatoryFields.Add(item.CodePath, item)
            Next

        End If

    End Sub

#End Region

#Region "Private Selection Tree Methods"
    ''' <summary>
    ''' Clears the tree, then fills its top level from the engine's tree list for the current query,
    ''' passing Nothing as the branch. If the engine reports a problem, the tree is left empty.
    ''' </summary>
    Private Sub SelectionTreeDisplay()
        Try
            tvSelection.Nodes.Clear()
            Dim query As csDtoQueryItem = Me.GetQueryItem()
            Dim treeList As New csDtoTreeList
            If CheckFeedback(_agora.Fenteno.Tree.ListGet(query, treeList)) Then Exit Sub
            SelectionTreeDisplayTreeDetails(treeList, Nothing)
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Turns a flat tree list into nested nodes under branchNode, or at the tree root when
    ''' branchNode is Nothing. Group and group-exit markers push and pop nodeStack, and
    ''' nodeStack(nodeStackIdx) is the parent for ordinary items. Slot 0 holds branchNode itself.
    ''' </summary>
    Private Sub SelectionTreeDisplayTreeDetails(ByVal treeList As csDtoTreeList, ByVal branchNode As TreeNode)
        Dim newNode As TreeNode
        Dim nodeStack As New List(Of TreeNode)(20)
        Dim nodeStackIdx As Integer = 0

        Try
            If treeList.Item Is Nothing Then
                'Nothing to expand in this node, so don't show them
                Exit Sub
            Else
                nodeStack.Add(branchNode)
                For itemIdx As Integer = 0 To treeList.Item.Length - 1

                    Dim defaultImage As String
                    With treeList.Item(itemIdx)
                        Select Case .Category
                            Case csDtoTree.LS_TREE_NODE_CATEGORY.LS_TREE_NODE_CATEGORY_TABLE
                                If nodeStack(nodeStackIdx) Is Nothing Then
                                    newNode = Me.tvSelection.Nodes.Add(.Table.UserCode & " " & .Description)
                                Else
                                    newNode = nodeStack(nodeStackIdx).Nodes.Add(.Table.UserCode & " " & .Description)
                                End If
                                newNode.Name = .CodePath
                                newNode.ImageKey = "table"
                                newNode.SelectedImageKey = "table"
                                ' The ".." child only makes the tree show an expand marker for
                                ' table nodes. newNode now points at that child, not at the table
                                ' node.
                                newNode = newNode.Nodes.Add("..") ' This is so it will expand
                            Case csDtoTree.LS_TREE_NODE_CATEGORY.LS_TREE_NODE_CATEGORY_LOOKUPFIELD_POPUP_VIEWER
                                If nodeStack(nodeStackIdx) Is Nothing Then
                                    newNode = Me.tvSelection.Nodes.Add(.Description)
                                Else
                                    newNode = nodeStack(nodeStackIdx).Nodes.Add(.Description)
                                End If
                                newNode.ForeColor = Me._colours.NodeJoinLookup
                                newNode.Name = .CodePath
                                newNode = newNode.Nodes.Add("..") ' This is so it will expand
                            Case csDtoTree.LS_TREE_NODE_CATEGORY.LS_TREE_NODE_CATEGORY_FIELDDETAIL_STACKGROUP
                                ' A group node is always added directly under branchNode (or the
                                ' root), not under the current stack top. Items that follow go
                                ' into it until the matching exit. For example, the list Group G,
                                ' Field f, Exit, Field h puts f under G and h back under
                                ' branchNode.
                                nodeStackIdx = nodeStackIdx + 1
                                If branchNode Is Nothing Then
                                    nodeStack.Add(Me.tvSelection.Nodes.Add(.Description))
                                Else
                                    nodeStack.Add(branchNode.Nodes.Add(.Description))
                                End If
                                nodeStack(nodeStackIdx).Name = .CodePath
                                nodeStack(nodeStackIdx).ImageKey = "folderClosed"
                                nodeStack(nodeStackIdx).SelectedImageKey = "folderOpen"
                            Case csDtoTree.LS_TREE_NODE_CATEGORY.LS_TREE_NODE_CATEGORY_FIELDDETAIL_STACKGROUP_EXIT
                                ' An exit with no open group would push the index below zero, so
                                ' it is clamped to 0 and a warning is logged.
                                nodeStack.RemoveAt(nodeStackIdx)
                                nodeStackIdx = nodeStackIdx - 1
                                If nodeStackIdx < 0 Then
                                    nodeStackIdx = 0
                                    _agora.Debug.Warning("Field Grouping stack is unbalanced")
                                End If
                            Case Else
                                If nodeStack(nodeStackIdx) Is Nothing Then
                                    newNode = Me.tvSelection.Nodes.Add(.Description)
                                Else
                                    newNode = nodeStack(nodeStackIdx).Nodes.Add(.Description)
                                End If
                                newNode.Name = .CodePath
                                ' Select Case True takes the first true case, so a node that is
                                ' both a measure and special gets the measure colour. A join
                                ' hierarchy is coloured only when it is neither.
                                Select Case True
                                    Case .IsMeasure
                                        newNode.ForeColor = Me._colours.NodeMeasure
                                    Case .IsSpecial
                                        newNode.ForeColor = Me._colours.NodeSpecial
                                    Case .Category = csDtoTree.LS_TREE_NODE_CATEGORY.LS_TREE_NODE_CATEGORY_JOIN_HIERARCHY
                                        newNode.ForeColor = Me._colours.NodeHierarchy
                                End Select
                                ' Join hierarchy nodes use the "hierarchy" image, and all other
                                ' items get an image derived from their data type.
                                If .Category = csDtoTree.LS_TREE_NODE_CATEGORY.LS_TREE_NODE_CATEGORY_JOIN_HIERARCHY Then
                                    defaultImage = "hierarchy"
                                Else
                                    defaultImage = CommonUIBase.ConvertFieldItemDataTypeToImageKey(.DataType)
                                End If
                                newNode.ImageKey = defaultImage
                                newNode.SelectedImageKey = defaultImage
                        End Select
                    End With
                Next
            End If
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub
#End Region

#Region "Private Filter Item Control Methods"

    ''' <summary>
    ''' The Icon cell's Tag is the only link between a grid row and its qdFilterItem.
    ''' </summary>
    Private Sub FilterItemSet(ByVal filterItem As qdFilterItem, ByVal Row As Integer)
        Try
            dgvFilter.Item(FilterWindowColumnIndex.Icon, Row).Tag = filterItem
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when the row index is out of range or the Tag holds something other than a
    ''' qdFilterItem; the failure is logged.
    ''' </summary>
    Private Function FilterItemGet(ByVal row As Integer) As qdFilterItem
        Try
            Dim filterItem As qdFilterItem
            filterItem = CType(dgvFilter.Item(FilterWindowColumnIndex.Icon, row).Tag, qdFilterItem)
            Return filterItem
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Scans rows in order and returns the first row whose item has the given unique code, or -1 if
    ''' none does. Each row must carry an item in its Icon Tag, because a row without one makes
    ''' GetUniqueCode raise NullReferenceException, which is not caught here.
    ''' </summary>
    Private Function FindFilterItem(ByVal uniqueCode As String) As Integer
        Dim filterItem As qdFilterItem

        For rowIdx As Integer = 0 To dgvFilter.RowCount - 1
            filterItem = Me.FilterItemGet(rowIdx)
            If filterItem.GetUniqueCode = uniqueCode Then
                Return rowIdx
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Adds a filter for a field dropped onto the grid, then redisplays the query and moves the
    ''' cursor to the new row's "from" cell. A Nothing field, or a failed add, leaves the grid
    ''' unchanged.
    ''' </summary>
    Private Sub FilterAddByDropItem(ByVal fieldItem As csDtoFieldItem)
        Try
            If fieldItem Is Nothing Then Exit Sub

            Dim filterIndex As Integer
            Dim query As csDtoQueryItem = Me.GetQueryItem()
            filterIndex = Me.FilterAdd(query, fieldItem.CodePath, True)
            If filterIndex = -1 Then Exit Sub

            ' The unique code is read from the query before QueryDisplay runs, so the new row can
            ' then be found by that code in the redisplayed grid.
            Dim filterItem As New qdFilterItem(query, filterIndex)
            Dim codeToFind As String = filterItem.GetUniqueCode()

            QueryDisplay(query, False, False, False)

            Dim row As Integer = Me.FindFilterItem(codeToFind)
            If row <> -1 Then
                dgvFilter.CurrentCell = dgvFilter.Item(FilterWindowColumnIndex.Value1, row)
                dgvFilter.Focus()
            End If
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub

#End Region

End Class
