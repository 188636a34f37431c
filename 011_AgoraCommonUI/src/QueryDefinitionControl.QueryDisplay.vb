Imports System.Collections.Generic
Imports System.Windows.Forms
Imports Agora.Common.UI.Controls
Imports Agora.Common.UI.Controls.CommonDataGridViewBase
Imports Agora.Common.UI.Controls.CommonDataGridViewMain
Imports Agora.Common.Base.CommonBase
Imports Agora.Engine
Imports Agora.Gateway
Partial Public Class QueryDefinitionControl
    Inherits System.Windows.Forms.UserControl

#Region "Fields"

#End Region

#Region "Methods - Private"

    ''' <summary>
    ''' The sole entry point to filter and output control initialisation.
    ''' </summary>
    Private Sub QueryDisplay(ByVal query As csDtoQueryItem, _
        Optional ByVal IsRefreshSelectionTree As Boolean = False, Optional ByVal IsBuildFromProductFilter As Boolean = False, _
        Optional ByVal SelectionTreeExpandWithOutputItems As Boolean = False)
        Try
            ' Save state.
            Dim filterCurrent As CommonDataGridViewCellRange = dgvFilter.GetSelection
            Dim outputCurrent As CommonDataGridViewCellRange = dgvOutput.GetSelection
            Dim filterCellSelected As CommonDataGridViewCellRange = dgvFilter.GetCellRange(dgvFilter.CurrentCell)
            Dim outputCellSelected As CommonDataGridViewCellRange = dgvOutput.GetCellRange(dgvOutput.CurrentCell)

            ' Clear filter and output datasources.
            FilterClearAll()
            OutputClearAll()

            ' Build all required filter items for display. Either those built from the user's Product choice or those contained within the QueryItem.
            If _filterQueryMode Is Nothing Then

                ' Build Query Mode filter.
                Dim filterItem As New qdFilterItem
                ' _filterQueryMode being Nothing marks the first display. Query mode and product
                ' are built once and reused on later calls until this field is cleared.
                filterItem.Category = FilterItemStyle.QueryMode
                filterItem.Description = Translate("@MODE")
                If query.QueryMode = csDtoQuery.LS_QUERY_MODE.LS_UNDEFINED Then
                    query.QueryMode = csDtoQuery.LS_QUERY_MODE.LS_ENQUIRY
                End If
                ' CodePath holds the mode's numeric enum value as text.
                filterItem.CodePath = CStr(CInt(query.QueryMode))
                filterItem.IsSingleValue = True
                filterItem.Locked = True
                _filterQueryMode = filterItem

                ' Build Product filter.
                _productCurrent = _agora.Fenteno.Product.Find(query.ProductCode, True)
                If _productCurrent Is Nothing Then
                    query.ProductCode = ""
                    query.FilterList.Clear()
                    query.TableCode = ""
                    _productCurrent = _agora.Fenteno.Product.Find("", True)
                End If

                filterItem = New qdFilterItem
                filterItem.Category = FilterItemStyle.Product
                filterItem.Description = Translate("@PRODUCT")
                If query.ProductCode = "" Then
                    filterItem.CodePath = _productCurrent.Code
                    ' Writes the fallback product's code back so the query and the filter row
                    ' agree.
                    query.ProductCode = _productCurrent.Code

                Else
                    filterItem.CodePath = query.ProductCode
                End If

                filterItem.IsSingleValue = True
                filterItem.Locked = True
                filterItem.Value(0) = _productCurrent.Description
                If _productCurrent.Branding.IconSmall IsNot Nothing Then
                    ' The product icon is decoded from bytes and scaled to 16 by 16 for the grid
                    ' cell.
                    Using iconStream As New IO.MemoryStream(_productCurrent.Branding.IconSmall)
                        Using iconSource As Bitmap = CType(System.Drawing.Image.FromStream(iconStream), Bitmap)
                            filterItem.Icon = ConvertBitmapToIcon(ResizeBitmap(iconSource, 16, 16))
                        End Using
                    End Using
                End If

                Dim comments As New CommonDataGridViewCellCommentValue(Translate("@BGT_VERSION"), _productCurrent.Version, ToolTipIcon.Info)
                filterItem.Comments = comments.ToString
                _filterProduct = filterItem

                ' We now have the first query item. There's no point in carrying on when this occurs, AND, simulates a user changing the product.
                IsBuildFromProductFilter = True
            End If

            ' Build range of superfields specific to the product.
            If IsBuildFromProductFilter Then
                ' On first display this flag was forced True above, so superfields, table and
                ' mandatory filters are always built then. Later calls rebuild them only when the
                ' caller asks.
                InitialiseSuperFields(query)

                ' Build Table filter.
                Dim filterItem As New qdFilterItem
                filterItem.Category = FilterItemStyle.Table
                filterItem.Description = Translate("@TABLE")
                filterItem.CodePath = ""
                filterItem.IsSingleValue = True
                filterItem.Comments = ""
                filterItem.Locked = True
                ' The icon set must contain a "table" entry, otherwise the lookup throws and the
                ' display stops.
                filterItem.Icon = _icons("table")

                If query.TableCode <> "" Then
                    filterItem.CodePath = query.TableCode
                    filterItem.Value(0) = query.TableCode
                    Dim table As New csDtoTableItem

                    ' A True result is treated as failure. The table code is cleared from both
                    ' query and filter, so the mandatory filters below are skipped and only the
                    ' rows up to the table are displayed.
                    If CheckFeedback(_agora.Fenteno.Table.DetailsGet(query, table), False) Then
                        query.TableCode = ""
                        filterItem.CodePath = ""
                        filterItem.Value(0) = ""

                    Else
                        Dim comment As New CommonDataGridViewCellCommentValue(Translate("@DESCRIPTION"), table.DecriptionExtended, ToolTipIcon.Info)
                        filterItem.Comments = comment.ToString
                    End If
                End If
                _filterTable = filterItem

                ' Build range of mandatory field filters for selected table. There's no point if no table present.
                If query.TableCode <> "" Then
                    InitialiseMandatoryFilters(query)
                End If

                ' Create a list of unique superfield table references based on the current product.
                InitialiseSuperFieldReferences(query)
            End If

            ' Display all required filter items.
            dgvFilter.RowCount += 1
            ' Row order is fixed: mode, product, superfields, table, mandatory filters, then the
            ' query's own filters. Superfields and table appear only once the product resolves,
            ' and the later rows only once the table does.
            FilterDisplay(_filterQueryMode, dgvFilter.RowCount - 1)

            dgvFilter.RowCount += 1
            FilterDisplay(_filterProduct, dgvFilter.RowCount - 1)

            If _filterProduct.ResolvedValue(0) <> "" Then
                For Each filter As qdFilterItem In _filterSuperFields.Values
                    dgvFilter.RowCount += 1
                    FilterDisplay(filter, dgvFilter.RowCount - 1)
                Next

                dgvFilter.RowCount += 1
                FilterDisplay(_filterTable, dgvFilter.RowCount - 1)
            End If

            If _filterTable.ResolvedValue(0) <> "" Then

                ' Display list of available mandatory filters.
                For Each filter As qdFilterItem In _filterMandatoryFields.Values
                    dgvFilter.RowCount += 1
                    FilterDisplay(filter, dgvFilter.RowCount - 1)
                Next

                ' Display the query's defined filters that are not pre-defined superfields or mandatory fields.
                If Not query.FilterList.Item Is Nothing Then
                    For indexFilterQuery As Integer = 0 To query.FilterList.Item.Length - 1
                        Dim create As Boolean = False

                        ' Is it a multivalued field that the user has previously defined?
                        If query.FilterList.Item(indexFilterQuery).Index = 1 Then
                            ' An entry with Index 1 whose code path is already a superfield or
                            ' mandatory field was drawn above, so it is not drawn again. Entries
                            ' with any other Index are always drawn as further multiples.
                            If Not _filterSuperFields.ContainsKey(query.FilterList.Item(indexFilterQuery).CodePath) Then
                                If Not _filterMandatoryFields.ContainsKey(query.FilterList.Item(indexFilterQuery).CodePath) Then
                                    create = True
                                End If
                            End If
                        Else
                            create = True
                        End If

                        If create Then

                            ' It's a defined filter, and not in our list of mandatory filters.
                            Dim filterItem As New qdFilterItem(query, indexFilterQuery)

                            If filterItem.MultipleNumber = 1 Then
                                dgvFilter.RowCount += 1
                                FilterDisplay(filterItem, dgvFilter.RowCount - 1)

                            Else
                                ' It's a multi-valued filter item.
                                ' First time it might have a null mandatory field to clone the label from.
                                If _filterMandatoryFields.ContainsKey(query.FilterList.Item(indexFilterQuery).CodePath) Then
                                    ' Multiples after the first take their label from the
                                    ' mandatory field of the same code path, so all rows of a
                                    ' field read alike.
                                    filterItem.Description = _filterMandatoryFields.Item(query.FilterList.Item(indexFilterQuery).CodePath).Description
                                End If
                                ' The references are first set from the plain values, then
                                ' replaced by any names held in the query's four-element value
                                ' array.
                                FilterItemReferenceSet(filterItem, 0, filterItem.Value(0))
                                FilterItemReferenceSet(filterItem, 1, filterItem.Value(1))
                                FilterItemReferenceUpdate(query.FilterList.Item(indexFilterQuery).Value, filterItem)
                                filterItem.Action = query.FilterList.Item(indexFilterQuery).Action
                                filterItem.ApplyFunction = query.FilterList.Item(indexFilterQuery).ApplyFunction
                                filterItem.BracketOpening = query.FilterList.Item(indexFilterQuery).BracketOpening
                                filterItem.BracketClosing = query.FilterList.Item(indexFilterQuery).BracketClosing

                                ' Does this qdFilterItem have a gap?
                                Dim indexGap As Integer = FindFilterItem(qdFilterItem.GetUniqueCode(filterItem.CodePath, filterItem.MultipleNumber - 1)) + 1
                                ' The new row goes directly after the row of the previous multiple
                                ' of the same field. For example, if the previous multiple is on
                                ' row 5 of 6 rows, the index is 6 and the row is appended;
                                ' otherwise a row is inserted there and the rows below shift down.
                                If indexGap = dgvFilter.RowCount Then
                                    dgvFilter.RowCount += 1
                                    FilterDisplay(filterItem, dgvFilter.RowCount - 1)

                                Else
                                    dgvFilter.Rows.Insert(indexGap, 1)
                                    FilterDisplay(filterItem, indexGap)
                                End If
                            End If
                        End If
                    Next
                End If
            End If

            ' Make sure all SDRs are resolved correctly. The nature of QD means we don't know when exactly to resolve these guys.
            ' A one stop shop approach is to just read through every resolved field in the grid and test whether or not the references were successfully returned.
            ' In most cases, short of a scenario where the user deletes classifications by other means, the SDRs will stay resolved until the login session.
            FilterItemReferenceValidate()

            ' Make sure tree is in sync with filter items.
            If _filterTable.ResolvedValue(0) <> "" Then
                If IsRefreshSelectionTree Then
                    SelectionTreeDisplay()
                End If
            End If

            If query.OutputList.Item IsNot Nothing Then

                ' Add output items to grid.
                Dim rowIndex As Integer = dgvOutput.RowCount
                ' rowIndex is taken before RowCount grows, so output i lands on row rowIndex + i.
                dgvOutput.RowCount += query.OutputList.Item.Length

                For IndexOutputQuery As Integer = 0 To query.OutputList.Item.Length - 1
                    Dim itemOutput As qdOutputItem = ConvertOutputItemFromDtoToQd(query.OutputList.Item(IndexOutputQuery))
                    OutputDisplay(itemOutput, rowIndex + IndexOutputQuery)
                    If SelectionTreeExpandWithOutputItems Then
                        ' The returned node is not used. The call is made only when expansion to
                        ' output items is requested.
                        SelectionTreeGetNode(itemOutput.CodePath)
                    End If
                Next
            End If
            ' This runs after the outputs are added because it reads them back through
            ' GetQueryItem.
            SynchroniseSelectionTreeBackgroundColour()
            SynchroniseOptionsBar()

            ' Restore state.
            dgvFilter.SetSelection(filterCurrent)
            dgvOutput.SetSelection(outputCurrent)

            ' The current cell is restored after the selection so that it ends up current.
            dgvFilter.SetCurrentCell(filterCellSelected)
            dgvOutput.SetCurrentCell(outputCellSelected)

        Catch ex As Exception
            ' Any exception ends the rebuild at that point. The grids may be partly filled and the
            ' saved selection is not restored.
            _agora.Debug.Warning(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Updates the reference array of the given filterItem, and sets the value array to the resolved values of the same references.
    ''' </summary>
    ''' <remarks>For querying purposes must only be called when the filterItem is in either FilterItemStyle.Mandatory or FilterItemStyle.Superfield category. They are the only categories with Value(0 or 1) as references.</remarks>
    Private Function FilterItemReferenceSet(ByVal filterItem As qdFilterItem, ByVal query As csDtoQueryItem, ByVal filterIndex As Integer) As Boolean
        ' Four elements (0 to 3), matching the layout read by FilterItemReferenceUpdate.
        Dim reference(3) As String

        If filterItem.IsReference(0) Or filterItem.IsReference(1) Then
            ' Assign to reference array. Use default string for all index values other than QueryMandatoryFieldIndexToData and QueryMandatoryFieldIndexToHighData.
            reference(0) = filterItem.ResolvedValue(0)
            reference(1) = filterItem.ResolvedValue(1)

            ' Assign the SDR name to the correct index values.
            If filterItem.IsReference(0) Then
                reference(2) = filterItem.Reference(0).Name
            End If

            ' Assign the SDR name to the correct index values.
            If filterItem.IsReference(1) Then
                reference(3) = filterItem.Reference(1).Name
            End If

            ' Writes, for example, {"A", "B", "nameA", Nothing} when only the lower end is a
            ' reference. The query's filter at filterIndex must already exist. Returns False,
            ' leaving the query untouched, when neither end is a reference.
            query.FilterList.Item(filterIndex).Value = reference

            Return True

        Else
            Return False
        End If
    End Function
    Private Sub FilterItemReferenceSet(ByVal filterItem As qdFilterItem, ByVal dataIndex As Integer, ByVal value As String)

        If value Is Nothing Then
            value = ""
        End If
        Dim reference As CommonUIReference = _referenceProvider._GetReference(value)

        If filterItem.IsSingleValue Then
            filterItem.Reference(0) = reference
            filterItem.Reference(1) = reference
            If reference Is Nothing Then
                filterItem.Value(0) = value

            Else
                filterItem.Value(0) = reference.Name
            End If
            If reference Is Nothing Then
                filterItem.Value(1) = value

            Else
                filterItem.Value(1) = reference.Name
            End If

        Else
            filterItem.Reference(dataIndex) = reference
            If reference Is Nothing Then
                filterItem.Value(dataIndex) = value

            Else
                filterItem.Value(dataIndex) = reference.Name
            End If

            ' And binds tighter than Or, so slot 1 takes the slot 0 reference when it is an empty
            ' non-reference, or whenever it is "<ALL>", even if it is a reference. A range entered
            ' as a single value therefore starts out with both ends equal.
            If dataIndex = 0 Then

                ' It's multi-valued. Add this item the pod of purple filters.
                If Not filterItem.IsReference(1) And filterItem.Value(1) = "" Or filterItem.Value(1) = "<ALL>" Then
                    filterItem.Reference(1) = reference
                    If reference Is Nothing Then
                        filterItem.Value(1) = value

                    Else
                        filterItem.Value(1) = reference.Name
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Updates the reference array of the given queryItem, and sets the value array to the resolved values of the same references.
    ''' </summary>
    ''' <remarks>For querying purposes must only be called when the filterItem is in either FilterItemStyle.Mandatory or FilterItemStyle.Superfield category. They are the only categories with Value(0 or 1) as references.</remarks>
    Private Sub FilterItemReferenceUpdate(ByVal value As String(), ByVal filterItem As qdFilterItem)
        ' Is the current value array configured to have references in the AGform and QUERY codeset scheme of data organisation?
        If value.Length = 4 Then

            ' The resolved and literal value are both non-null or empty strings.
            If value(2) IsNot Nothing Then
                ' The array layout is (0) literal from, (1) literal to, (2) reference name for
                ' from, (3) reference name for to. A name of Nothing means that end is not a
                ' reference. Arrays of any other length are left alone.
                filterItem.Reference(0) = _referenceProvider._GetReference(value(2))
                If filterItem.IsReference(0) Then
                    filterItem.Value(0) = filterItem.Reference(0).Name
                    If Not filterItem.IsReferenceWithoutValueIndicator(0) Then
                        filterItem.Value(0) = CStr(filterItem.Reference(0).Value)
                    End If

                    ' Grows Value to four elements so the literal survives at index 2 (index 3 for
                    ' the upper end) while index 0 or 1 shows the resolved text.
                    ' FilterItemReferenceValidate reads these copies and trims them away again.
                    ReDim Preserve filterItem.Value(3)
                    filterItem.Value(2) = value(0)
                End If
            End If

            ' The resolved and literal value are both non-null or empty strings.
            If value(3) IsNot Nothing Then
                filterItem.Reference(1) = _referenceProvider._GetReference(value(3))
                If filterItem.IsReference(1) Then
                    filterItem.Value(1) = CStr(filterItem.Reference(1).Name.Clone)
                    If Not filterItem.IsReferenceWithoutValueIndicator(1) Then
                        filterItem.Value(1) = CStr(filterItem.Reference(1).Value)
                    End If

                    ReDim Preserve filterItem.Value(3)
                    filterItem.Value(3) = value(1)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Validates all resolved references to their current existence in the thesaurus.
    ''' If a resolved value returns a <c>null</c> SDR then the reference is currupt, and is corrected here.
    ''' </summary>
    ''' <remarks>This function can be called once on window initialisation, and on very select occasions as necessary.</remarks>
    Private Sub FilterItemReferenceValidate()

        ' Loop through each displayed filter item.
        Dim filterItem As qdFilterItem
        ' Only rows whose lower end is a reference without a value indicator are examined. Each
        ' examined row may cost server calls.
        For rowIndex As Integer = 0 To dgvFilter.RowCount - 1
            filterItem = FilterItemGet(rowIndex)

            ' Is this a potential problem filter item?
            If filterItem.IsReference(0) AndAlso filterItem.IsReferenceWithoutValueIndicator(0) Then

                ' It's important to check every single reference because sometimes even though an SDR is valid, it's check digit may not be.
                ' If we only checked the SDR and ignored the check digit and it happened to contain a valid SDR but potentially invalid resolved value,
                ' we would accept a modified SDR check digit even when the user has changed the existing resolved value.
                Dim isInvalid As Boolean
                Dim isUpdated As Boolean
                ' ResolvedValue is passed as the value array, so only items whose resolved array
                ' still has four elements are checked.
                FilterItemReferenceValidate(filterItem.ResolvedValue, filterItem, isInvalid, isUpdated)
                If isInvalid Then
                    Continue For
                End If

                ' Was the first reference updated?
                If isUpdated Then
                    ' The row is redrawn only when a value changed and the literal was not
                    ' cleared.
                    FilterDisplay(filterItem, rowIndex)
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Validates the given multivalued value array against the thesaurus.
    ''' If a resolved value returns a <c>null</c> SDR then the reference is currupt, and is corrected here.
    ''' </summary>
    Private Sub FilterItemReferenceValidate(ByVal value As String(), ByVal filterItem As qdFilterItem, ByRef isInvalid As Boolean, ByRef isUpdated As Boolean)
        isInvalid = False
        isUpdated = False

        ' Test if it's an array that references a thesaurus item.
        If value.Length = 4 Then

            ' Is the resolved string array above a potential problem filter item?
            If value(2) IsNot Nothing Then

                '  Is it in the current environment?
                Dim isValueFound As Boolean = False

                ' Value is a valid reference. Does the SDR check digit match the literal resolved value?
                If filterItem.IsReference(0) Then
                    ' Two stages. The resolved value is checked first. If it fails, the reference
                    ' is dropped and the display falls back to value(2). Then the literal is
                    ' checked, and if that also fails it is blanked and isInvalid is set.
                    Select Case filterItem.Category
                        Case FilterItemStyle.Superfield
                            ' Each call fetches the product's whole superfield value list from the
                            ' server.
                            isValueFound = IsValidSuperfieldValue(filterItem.CodePath, filterItem.ResolvedValue(0))
                        Case FilterItemStyle.Table
                            ' A user cannot mutliselect the table code when adding a filter to the 2nd or more position.
                            ' When a product code changes the TableCode setting is removed, forcing a deliberate choice on the user to add another table.
                            ' At least let us look at it this way in any case. No point in creating a function that always returns false just to say no table code can be validated.
                            isValueFound = False
                        Case Else
                            ' In QD prior to version 10.1 the date and numeric fields were not validated against the host. Only the dictionary cache. This new version
                            ' is a bit smarter, BUT VERY EXPENSIVE. In this loop it isn't too clever to do round trips just to find out if the SDR is valid.
                            isValueFound = IsValidFieldValue(filterItem.CodePath, filterItem.ResolvedValue(0))
                    End Select

                    If Not isValueFound Then

                        ' Value is a corrupt reference. Clear it.
                        filterItem.Reference(0) = Nothing
                        filterItem.Value(0) = value(2)
                        isUpdated = True
                    End If
                End If

                ' Is the value in the literal value?
                If Not isValueFound Then
                    Select Case filterItem.Category
                        Case FilterItemStyle.Superfield
                            isValueFound = IsValidSuperfieldValue(filterItem.CodePath, filterItem.Value(0))
                        Case FilterItemStyle.Table
                            isValueFound = IsValidTableValue(filterItem.CodePath, filterItem.Value(0))
                        Case Else
                            ' In QD prior to version 10.1 the date and numeric fields were not validated against the host. Only the dictionary cache. This new version
                            ' is a bit smarter, BUT VERY EXPENSIVE. In this loop it isn't too clever to do round trips just to find out if the SDR is valid.
                            isValueFound = IsValidFieldValue(filterItem.CodePath, filterItem.Value(0))
                    End Select

                    If Not isValueFound Then

                        ' Value is a corrupt literal. Clear it.
                        filterItem.Value(0) = ""
                        isUpdated = True
                        isInvalid = True
                    End If
                End If
            End If

            ' Is the resolved string array above a potential problem filter item?
            If value(3) IsNot Nothing Then

                '  Is it in the current environment?
                Dim isValueFound As Boolean = False

                ' Value is a valid reference. Does the SDR check digit match the literal resolved value?
                If filterItem.IsReference(1) Then
                    Select Case filterItem.Category
                        Case FilterItemStyle.Superfield
                            isValueFound = IsValidSuperfieldValue(filterItem.CodePath, filterItem.ResolvedValue(1))
                        Case FilterItemStyle.Table
                            ' A user cannot mutliselect the table code when adding a filter to the 2nd or more position.
                            ' When a product code changes the TableCode setting is removed, forcing a deliberate choice on the user to add another table.
                            ' At least let us look at it this way in any case. No point in creating a function that always returns false just to say no table code can be validated.
                            isValueFound = False
                        Case Else
                            ' In QD prior to version 10.1 the date and numeric fields were not validated against the host. Only the dictionary cache. This new version
                            ' is a bit smarter, BUT VERY EXPENSIVE. In this loop it isn't too clever to do round trips just to find out if the SDR is valid.
                            isValueFound = IsValidFieldValue(filterItem.CodePath, filterItem.ResolvedValue(1))
                    End Select
                    If Not isValueFound Then

                        ' Value is a corrupt reference. Clear it.
                        filterItem.Reference(1) = Nothing
                        filterItem.Value(1) = value(3)
                        isUpdated = True
                    End If
                End If

                ' Is the value in the literal value?
                If Not isValueFound Then
                    Select Case filterItem.Category
                        Case FilterItemStyle.Superfield
                            isValueFound = IsValidSuperfieldValue(filterItem.CodePath, filterItem.Value(1))
                        Case FilterItemStyle.Table
                            isValueFound = IsValidTableValue(filterItem.CodePath, filterItem.Value(1))
                        Case Else
                            ' In QD prior to version 10.1 the date and numeric fields were not validated against the host. Only the dictionary cache. This new version
                            ' is a bit smarter, BUT VERY EXPENSIVE. In this loop it isn't too clever to do round trips just to find out if the SDR is valid.
                            isValueFound = IsValidFieldValue(filterItem.CodePath, filterItem.Value(1))
                    End Select
                    If Not isValueFound Then

                        ' Value is a corrupt literal. Clear it.
                        filterItem.Value(1) = ""
                        isUpdated = True
                        isInvalid = True
                    End If
                End If
            End If

            ' Trim excess array items.
            ReDim Preserve filterItem.Value(1)
            ' This trim comes last because value may be the same array as ResolvedValue, and
            ' value(2) and value(3) are read above. Both arrays go back to two elements,
            ' discarding the literal copies that FilterItemReferenceUpdate appended at indexes 2
            ' and 3.
            ReDim Preserve filterItem.ResolvedValue(1)
        End If
    End Sub
    Private Sub SynchroniseSelectionTreeBackgroundColour()
        Dim queryItem As csDtoQueryItem = GetQueryItem()
        ' The previous list is copied before clearing so that nodes no longer output can be found
        ' and reset below.
        Dim codePathsOutputsPrevious As New List(Of String)(_selectionOutputCodePaths)
        _selectionOutputCodePaths.Clear()

        ' This is not designed to be fast, just accurate.
        Dim nodes() As TreeNode
        For IndexOutputQuery As Integer = 0 To queryItem.OutputListCount - 1
            ' Nodes are found by key anywhere in the tree. Only the first match is coloured.
            nodes = tvSelection.Nodes.Find(queryItem.OutputList.Item(IndexOutputQuery).CodePath, True)

            If nodes.Length <> 0 Then
                _selectionOutputCodePaths.Add(queryItem.OutputList.Item(IndexOutputQuery).CodePath)
                nodes(0).BackColor = _colours.NodeOutput
            End If
        Next

        ' What remains must be nodes that were made normal again. As to test, let's make sure we're actually dealing with normal nodes
        ' before updating them. There is the possibility that being outputted can be transposed to a different type of node such as a hierarchy.
        For IndexOutputQuery As Integer = codePathsOutputsPrevious.Count - 1 To 0 Step -1
            ' Paths that are still outputs keep their output colour. Only dropped paths are reset,
            ' and only if a node with that key still exists.
            If _selectionOutputCodePaths.IndexOf(codePathsOutputsPrevious(IndexOutputQuery)) = -1 Then
                nodes = tvSelection.Nodes.Find(codePathsOutputsPrevious(IndexOutputQuery), True)

                If nodes.Length <> 0 Then
                    nodes(0).BackColor = _colours.NodeNormal
                End If
            End If
        Next
    End Sub
    Private Function IsValidSuperfieldValue(ByVal codePath As String, ByVal value As String) As Boolean
        Dim listSuperFieldValue As csDtoQuerySuperFieldValueList = Nothing
        ' Any fetch failure or an empty list counts as invalid, which leads callers to clear the
        ' value.
        If CheckFeedback(_agora.Fenteno.Query.SuperFieldValuesGet(_filterProduct.CodePath, listSuperFieldValue)) Then
            Return False
        End If
        If listSuperFieldValue Is Nothing Then
            Return False
        End If
        If listSuperFieldValue.Item Is Nothing Then
            Return False
        End If

        For indexValue As Integer = 0 To listSuperFieldValue.Item.Length - 1
            ' A value matches only when both its code path and its code match.
            If listSuperFieldValue.Item(indexValue).CodePath = codePath And listSuperFieldValue.Item(indexValue).Code = value Then
                Return True
            End If
        Next

        Return False
    End Function
    Private Function IsValidTableValue(ByVal codePath As String, ByVal value As String) As Boolean
        Dim listTable As csDtoTableList = Nothing
        listTable = _agora.Fenteno.Table.ListGet(_filterProduct.CodePath)
        If listTable Is Nothing Then
            Return False
        End If
        If listTable.Item Is Nothing Then
            Return False
        End If

        For indexValue As Integer = 0 To listTable.Item.Length - 1
            ' Matches the value against CodeEndUser of any table of the current product.
            If listTable.Item(indexValue).CodeEndUser = value Then
                Return True
            End If
        Next

        Return False
    End Function
    ''' <summary>
    ''' Validates value by running a filter validation using it, as resolved and literal values against the given codePath.
    ''' </summary>
    Private Function IsValidFieldValue(ByVal codePath As String, ByVal value As String) As Boolean
        Dim listSuperFieldValue As csDtoQuerySuperFieldValueList = Nothing
        Dim query As csDtoQueryItem = GetQueryItem()
        Dim index As Integer = query.FindFilterItem(codePath)
        If index = -1 Then
            Return False
        End If
        ' Shortens the filter list so it ends at this filter, then puts the candidate into both
        ' bounds. For example, with 7 filters and index 3 the list keeps 4 entries, so this filter
        ' and the ones before it are what ValidateAndClean sees.
        ReDim Preserve query.FilterList.Item(index)
        query.FilterList.Item(index).Value(0) = value
        query.FilterList.Item(index).Value(1) = value
        ' A True result from CheckFeedback is treated as failure. On success the filter counts as
        ' invalid only if ValidateAndClean dropped it: 4 entries cut down to 3 leaves index 3 past
        ' the end. Each call is a server round trip, so checking many rows costs one trip per
        ' value.
        If CheckFeedback(_agora.Fenteno.Query.ValidateAndClean(query), False) Then
            Return False

        Else
            ' Value is invalid if the entry has been removed from the item list.
            If index >= query.FilterListCount Then
                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Convenience overload for use by the hosting control to notify a customisable message to the user.
    ''' </summary>
    Private Sub SafeMessage(ByVal text As String)
        SafeMessage(text, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub
    ''' <summary>
    ''' Convenience overload for use by the hosting control to notify a customisable message to the user.
    ''' </summary>
    Private Function SafeMessage(ByVal text As String, ByVal caption As String, ByVal buttons As System.Windows.Forms.MessageBoxButtons, ByVal icon As System.Windows.Forms.MessageBoxIcon) As DialogResult
        ' An empty caption is replaced by the hosting form's text. ParentForm is Nothing when the
        ' control is not on a form.
        If caption = "" Then
            caption = ParentForm.Text
        End If
        Return CommonUIBase.CommonMessageBox(text, caption, buttons, icon)
    End Function
#End Region

    ''' <summary>
    ''' Occurs when the user enters the splitter region of the bottom splitter.
    ''' </summary>
    Private Sub splBottom_Panel2_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles splBottom.MouseEnter
        ' Protect the control from any rendering conflicts that may occur when the output drag / drop DataGridView tries to re-order it's columns.
        ' As strange as this sounds, the QueryDefinition output datagridview does behave this way when the user selects a column header and drag in either direction out of the column boundaries.
        ' This does seem consistent with the rendering of column swaping in any case.
        Me.Cursor = Cursors.VSplit
        ' The drag starts from the current splitter distance. MouseMove adds deltas to it and
        ' MouseUp applies the total.
        _splBottomPanel2Result = splBottom.SplitterDistance
    End Sub
    ''' <summary>
    ''' Occurs when the user leaves the splitter region of the bottom splitter.
    ''' </summary>
    Private Sub splBottom_Panel2_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles splBottom.MouseLeave
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Occurs when the user first clicks down on the splitter.
    ''' </summary>
    Private Sub splBottom_Panel2_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles splBottom.MouseDown

        ' Only handle left button.
        If e.Button <> Windows.Forms.MouseButtons.Left Then
            Return
        End If

        ' Moves are tracked only while the left button is held.
        _splBottomPanel2MouseDown = True
    End Sub
    ''' <summary>
    ''' Occurs when the user lifts the mouse off the splitter to drop the changes.
    ''' </summary>
    Private Sub splBottom_Panel2_Mouseup(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles splBottom.MouseUp
        If _splBottomPanel2MouseDown Then
            _splBottomPanel2MouseDown = False

            ' Erases the last frame before the splitter moves; Nothing here means Rectangle.Empty.
            If _splBottomPanel2RectanglePrevious <> Nothing Then
                ControlPaint.DrawReversibleFrame(_splBottomPanel2RectanglePrevious, _colours.SelectionDrag, FrameStyle.Thick)
            End If

            ' Finally, update the splitter's location to the point where the MouseUp event occured.
            splBottom.SplitterDistance = _splBottomPanel2Result

            ' Resetting both to empty lets the next drag start with a fresh offset and baseline.
            _splBottomPanel2RectanglePrevious = Nothing
            _splBottomPanel2LocationOffset = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Occurs on any position change of the mouse down splitter.
    ''' </summary>
    Private Sub splBottom_Panel2_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles splBottom.MouseMove
        If _splBottomPanel2MouseDown Then

            If _splBottomPanel2LocationOffset = Nothing Then
                _splBottomPanel2LocationOffset = e.Location
            End If

            ' The offset keeps the frame at the same place relative to the pointer as when the
            ' drag began. The top edge sits just below splMain's splitter.
            Dim pointScreen As Point = PointToScreen(New Point(splBottom.Panel2.Left + e.X - _splBottomPanel2LocationOffset.X, splMain.Top + splMain.SplitterDistance + splMain.SplitterWidth))

            ' Make a new rectangle at the same location as the tvSelection's RHS border. Match it to the dimensions of the selection area.
            Dim rectangleCurrent As New Rectangle(pointScreen, New Size(tsOptions.Width, splBottom.Panel2.Height))

            ' Clip the rectangle to be within the panel2 edges.
            Dim rangePoint As New Point(ParentForm.Left + splBottom.Panel1MinSize + splBottom.SplitterWidth + splBottom.Margin.Left, ParentForm.Left + ParentForm.Width - rectangleCurrent.Width - splBottom.Panel2MinSize - splBottom.SplitterWidth - splBottom.Margin.Right)
            ' rangePoint holds the minimum X in X and the maximum X in Y, in screen coordinates.
            If rectangleCurrent.X < rangePoint.X Then
                rectangleCurrent.X = rangePoint.X
            End If
            If rectangleCurrent.X > rangePoint.Y Then
                rectangleCurrent.X = rangePoint.Y
            End If

            ' Erase the previous rectangle.
            If _splBottomPanel2RectanglePrevious <> Nothing Then
                ' DrawReversibleFrame inverts the screen, so drawing the same rectangle again
                ' erases it.
                ControlPaint.DrawReversibleFrame(_splBottomPanel2RectanglePrevious, _colours.SelectionDrag, FrameStyle.Thick)
            End If

            ' Draw the new rectangle by calling DrawReversibleFrame again.
            ControlPaint.DrawReversibleFrame(rectangleCurrent, _colours.SelectionDrag, FrameStyle.Thick)

            ' If this is not the initial rectangle then
            ' increment the final size of the splitter.
            If _splBottomPanel2RectanglePrevious.X <> 0 Then
                ' The first frame only sets a baseline. After that each move adds its horizontal
                ' shift, for example from X 400 to 410 adds 10.
                _splBottomPanel2Result += rectangleCurrent.X - _splBottomPanel2RectanglePrevious.X
            End If

            ' Update the remaining state information.
            _splBottomPanel2RectanglePrevious = rectangleCurrent
        End If
    End Sub

#Region "Methods - Public"

    ''' <summary>
    ''' Returns a <c>Boolean</c> representing valid query settings; if there aren't any errors and warnings to speak of.
    ''' </summary>
    Public Function ValidateQuery() As Boolean
        Try
            Dim queryItem As csDtoQueryItem = GetQueryItem()
            If queryItem Is Nothing Then
                Return False
            End If

            ' A query must have at least one output column. Any exception also counts as invalid.
            If queryItem.OutputListCount = 0 Then
                SafeMessage(Translate("@ONE_MUST"), Translate("@OUTPUT"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Return True
        Catch ex As Exception
            _agora.Debug.Warning(ex.Message)
            Return False
        End Try
    End Function
#End Region

    ''' <summary>
    ''' Hides the tooltip box when the user's mouse pointer exits the filter datagrid area.
    ''' </summary>
    Private Sub dgvFilter_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgvFilter.MouseLeave
        _toolTip.Hide(Me)
    End Sub

#Region "Superfield Functions"

    ''' <summary>
    ''' This check may well still be required as certain invalid superfields may remain in some point when certain conditions are met.
    ''' </summary>
    Private Sub ClearSuperFields(ByVal query As csDtoQueryItem)
        Dim listSF As csDtoFieldList = Nothing
        If CheckFeedback(_agora.Fenteno.Query.MandatoryFiltersGet(query, True, listSF)) Then
            Return
        End If
        If listSF Is Nothing Then
            Return
        End If
        If listSF.Item Is Nothing Then
            Return
        End If
        Dim index As Integer
        Dim mandatoryFieldCorruption As Boolean
        ' Only the Value of each item is replaced, so the dictionary's keys stay unchanged while
        ' it is enumerated.
        For Each codePath As String In _filterSuperFields.Keys
            ' Once one superfield value fails, every superfield after it in dictionary enumeration
            ' order is blanked without being checked. Those before it keep their values. Blanking
            ' happens both on the filter item and on the query's matching filter, when there is
            ' one.
            If mandatoryFieldCorruption Then
                _filterSuperFields(codePath).Value = New String() {"", ""}
                index = query.FindFilterItem(codePath)
                If index <> -1 Then
                    query.FilterList.Item(index).Value = New String() {"", ""}
                End If
            Else
                If Not IsValidSuperfieldValue(codePath, _filterSuperFields(codePath).Value(0)) Then
                    mandatoryFieldCorruption = True
                    _filterSuperFields(codePath).Value = New String() {"", ""}
                    index = query.FindFilterItem(codePath)
                    If index <> -1 Then
                        query.FilterList.Item(index).Value = New String() {"", ""}
                    End If
                End If
            End If
        Next
    End Sub

#End Region

    ''' <summary>
    ''' When a user changes a colour in the options menu to style the interface, a series of well scripted GUI work
    ''' arounds are carried out to make the update with the least amount of impact upon other aspects of the UI.
    ''' If the barebones data is stored in the AGcolour structure, then we are able to reset the contorl's state to one
    ''' that respects the previous settings regardless of any window closure which in tern wipes AGcolour clean.
    ''' </summary>
    Partial Private Class Colours
        Private _cellReadOnly As Color = System.Drawing.Color.AliceBlue
        Private _cellNormal As Color = System.Drawing.Color.White
        Private _cellReference As Color = System.Drawing.Color.Yellow

        Private _nodeJoinLookup As Color = Color.Brown
        Private _nodeMeasure As Color = Color.Red
        Private _nodeSpecial As Color = Color.Blue
        Private _nodeHierarchy As Color = Color.Green
        ''' <summary>
        ''' Marks tree nodes that are current output columns. NodeNormal restores them.
        ''' </summary>
        Private _nodeOutput As Color = Color.LawnGreen
        Private _nodeNormal As Color = Color.White

        ''' <summary>
        ''' Passed to DrawReversibleFrame while the bottom splitter is dragged.
        ''' </summary>
        Private _selectionDrag As Color = Color.Black
        ''' <summary>
        ''' Cell style used to represent a normal filter dgOutput field.
        ''' </summary>
        Public Property CellNormal() As Color
            Get
                Return _cellNormal
            End Get
            Set(ByVal value As Color)
                _cellNormal = value
            End Set
        End Property
        ''' <summary>
        ''' Cell style used to represent a read-only field at either the List or OutputDetails DataGridView levels.
        ''' </summary>
        Public Property CellReadOnly() As Color
            Get
                Return _cellReadOnly
            End Get
            Set(ByVal value As Color)
                _cellReadOnly = value
            End Set
        End Property
        ''' <summary>
        ''' Cell style reserved for STRENGTHENED REFERENCE coloring if there is a highlight colour in future.
        ''' </summary>
        Public Property CellReference() As Color
            Get
                Return _cellReference
            End Get
            Set(ByVal value As Color)
                _cellReference = value
            End Set
        End Property
        ''' <summary>
        ''' Tree node hierarchy type style.
        ''' </summary>
        Public Property NodeHierarchy() As Color
            Get
                Return _nodeHierarchy
            End Get
            Set(ByVal value As Color)
                _nodeHierarchy = value
            End Set
        End Property

        ''' <summary>
        ''' Tree node JoinLookup type style.
        ''' </summary>
        Public Property NodeJoinLookup() As Color
            Get
                Return _nodeJoinLookup
            End Get
            Set(ByVal value As Color)
                _nodeJoinLookup = value
            End Set
        End Property
        ''' <summary>
        ''' Tree node Measure type style.
        ''' </summary>
        Public Property NodeMeasure() As Color
            Get
                Return _nodeMeasure
            End Get
            Set(ByVal value As Color)
                _nodeMeasure = value
            End Set
        End Property
        ''' <summary>
        ''' Tree node normal type style.
        ''' </summary>
        Public Property NodeNormal() As Color
            Get
                Return _nodeNormal
            End Get
            Set(ByVal value As Color)
                _nodeNormal = value
            End Set
        End Property
    End Class
End Class
