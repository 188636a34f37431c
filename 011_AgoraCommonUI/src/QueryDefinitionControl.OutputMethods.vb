' Manages the output grid of the query definition control, along with the filter lookup, filter
' edit and selection tree events that feed the query. OutputClearAll lays out the fixed output
' columns. OutputDisplay then fills one row from an output item, choosing its extraction types and
' number formats from the field's data type, its category and the query mode, and stores the item
' in the Icon cell's Tag so OutputItemGet can recover it. New fields, from a tree double-click or
' a list of code paths, go through the query layer and the whole query is then redrawn with
' QueryDisplay. Filter lookups and typed edits write back through FilterItemReferenceSet and may
' revalidate the query; a validation result that reloads fields clears the selection tree before
' redrawing. Tree branches load lazily, replacing a lone ".." placeholder child on first expand.
Imports Agora.Common
Imports Agora.Common.UI
Imports Agora.Common.UI.Controls
Imports Agora.Engine
Imports Agora.Gateway
Partial Public Class QueryDefinitionControl
	Inherits System.Windows.Forms.UserControl

#Region " Windows Form Designer generated code "

#End Region

#Region "Attributes"

#End Region

#Region "Output Methods"

	''' <summary>
	''' Resets the output grid to an empty layout, with one column per OutputWindowColumnIndex name,
	''' and configures each column by its enum index. Every column is NotSortable, so rows keep the
	''' query's own order rather than a user sort. Any exception is only logged as a warning.
	''' </summary>
	Private Sub OutputClearAll()
		Try
			With dgvOutput
				.BackgroundColor = System.Drawing.SystemColors.ControlDark
				' Rows are dropped before the columns are reset, so no row from an earlier query
				' survives the new layout.
				.RowCount = 0
				' The column count comes from the enum's name count, so the enum values used as
				' indexes below must run 0 to n-1; with the eight names configured here, the grid
				' gets eight columns.
				.ColumnCount = System.Enum.GetNames(GetType(OutputWindowColumnIndex)).Length

				.RowHeadersVisible = False
				With .Columns(OutputWindowColumnIndex.Icon)
					.Width = 21
					.Resizable = DataGridViewTriState.NotSet
					.ReadOnly = True
					.SortMode = DataGridViewColumnSortMode.NotSortable
					.DefaultCellStyle.BackColor = _colours.CellReadOnly
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				End With
				With .Columns(OutputWindowColumnIndex.Description)
					.HeaderText = CommonUIBase.Translate("@DESCRIPTION")
					.Width = 132
					.ReadOnly = True
					.SortMode = DataGridViewColumnSortMode.NotSortable
					.DefaultCellStyle.BackColor = _colours.CellReadOnly
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
				End With
				With .Columns(OutputWindowColumnIndex.ExtractionType)
					.HeaderText = CommonUIBase.Translate("@EXTRACT_TYPE")
					.Width = 100
					.SortMode = DataGridViewColumnSortMode.NotSortable
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
				End With
				With .Columns(OutputWindowColumnIndex.Sort)
					.HeaderText = CommonUIBase.Translate("@SORTING")
					.Width = 70
					.SortMode = DataGridViewColumnSortMode.NotSortable
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				End With
				With .Columns(OutputWindowColumnIndex.ReverseSign)
					.HeaderText = "-"
					.Width = 18
					.Resizable = DataGridViewTriState.NotSet
					.SortMode = DataGridViewColumnSortMode.NotSortable
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				End With
				With .Columns(OutputWindowColumnIndex.Scaling)
					.HeaderText = CommonUIBase.Translate("@SCALING")
					.Width = 50
					.SortMode = DataGridViewColumnSortMode.NotSortable
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
				End With
				With .Columns(OutputWindowColumnIndex.DisplayName)
					.HeaderText = CommonUIBase.Translate("@DISPLAY_NAME")
					.Width = 150
					.SortMode = DataGridViewColumnSortMode.NotSortable
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
				End With
				With .Columns(OutputWindowColumnIndex.NumberFormat)
					.HeaderText = CommonUIBase.Translate("@FORMAT")
					.Width = 155
					.SortMode = DataGridViewColumnSortMode.NotSortable
					.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
				End With
				.RowCount = 0
			End With
		Catch ex As Exception
			_agora.Debug.Warning(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Fills one output row from an item. A hierarchy field always gets the hierarchy extraction
	''' types. In the statistical modes, the listed numeric and text types get numeric aggregations
	''' and every other type gets text-and-date aggregations. Any other mode gets no aggregations.
	''' Errors are logged and the rest of the row is left as it was.
	''' </summary>
	Private Function OutputDisplay(ByVal outputItem As qdOutputItem, ByVal row As Integer) As Boolean
		Dim defaultComboBoxCell As DataGridViewComboBoxCell

		Dim formatItems() As String
		Dim defaultExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE
		Dim defaultSet As Boolean
		Dim currentExtractFound As Boolean

		Dim queryMode As csDtoQuery.LS_QUERY_MODE

		Try
			' The filter's CodePath text holds the query mode number; non-numeric text makes CInt
			' throw, and the catch below logs it.
			queryMode = CInt(_filterQueryMode.CodePath)

			' A single empty entry means "no preset formats". Types that the inner Select below
			' does not list, such as String, keep it, and the format cell then stays a plain text
			' cell.
			formatItems = {""}
			dgvOutput.Item(OutputWindowColumnIndex.Description, row).Value = CommonUIBase.Translate(outputItem.Description)
			Select Case outputItem.FieldItem.DataType
				Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.DecimalType,
				  csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Number,
				  csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.BitField,
				  csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.String,
				  csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IMAGE_VARCHAR,
				  csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LARGE_VARCHAR,
				  csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.TEXT_VARCHAR,
				  csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Boolean
					' Category Hierarchy overrides both the data type and the query mode.
					If outputItem.FieldItem.Category = csDtoFieldItem.LS_FIELD_CATEGORY.Hierarchy Then
						outputItem.AvailableExtractTypes = _outputExtractTypesHierarchy
					Else
						Select Case queryMode
							Case csDtoQuery.LS_QUERY_MODE.StatisticalAverage, csDtoQuery.LS_QUERY_MODE.StatisticalSum
								outputItem.AvailableExtractTypes = _outputExtractTypesAggregationsNumeric
							Case Else
								outputItem.AvailableExtractTypes = _outputExtractTypesNoAggregations
						End Select
					End If


					Select Case outputItem.FieldItem.DataType
						Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.DecimalType
							Dim currencySymbol As String
							' Uses the current culture's currency symbol; with "£" the second
							' entry becomes "£##,##0.00;(£##,##0.00)", so negative amounts show in
							' brackets.
							currencySymbol = System.Globalization.CultureInfo.CurrentCulture.NumberFormat.CurrencySymbol
							formatItems = {"",
							  currencySymbol + "##,##0.00;(" + currencySymbol + "##,##0.00)",
							  currencySymbol + "0.00;(" + currencySymbol + "0.00)"}
						Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Number
							formatItems = {"",
							   "##,##0.00;(##,##0.00)",
							   "0.00;(0.00)"}
						' These types get whole-number formats with no decimal places.
						Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.BitField,
						csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IMAGE_VARCHAR,
						csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LARGE_VARCHAR,
						csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.TEXT_VARCHAR,
						csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Boolean
							formatItems = {"",
								 "##,##0;(##,##0)",
								 "0;(0)"}
					End Select


				' Dates and every type not listed above get no preset formats, only a choice of
				' extraction types.
				Case Else
					If outputItem.FieldItem.Category = csDtoFieldItem.LS_FIELD_CATEGORY.Hierarchy Then
						outputItem.AvailableExtractTypes = _outputExtractTypesHierarchy
					Else
						Select Case queryMode
							Case csDtoQuery.LS_QUERY_MODE.StatisticalAverage, csDtoQuery.LS_QUERY_MODE.StatisticalSum
								outputItem.AvailableExtractTypes = _outputExtractTypesAggregationsTextAndDates
							Case Else
								outputItem.AvailableExtractTypes = _outputExtractTypesNoAggregations
						End Select
					End If
			End Select

			defaultComboBoxCell = New DataGridViewComboBoxCell
			' The keys are copied into an array of size Count, because VB array bounds are upper
			' indexes. An empty dictionary gives a zero-length array, and Items(0) below then
			' throws and is logged.
			Dim keyItems(outputItem.AvailableExtractTypes.Keys.Count - 1) As String
			outputItem.AvailableExtractTypes.Keys.CopyTo(keyItems, 0)
			defaultComboBoxCell.Items.AddRange(keyItems)


			' The combo cell is placed in the grid before its Value is set; its starting value is
			' the first key.
			dgvOutput.Item(OutputWindowColumnIndex.ExtractionType, row) = defaultComboBoxCell
			defaultComboBoxCell.Value = defaultComboBoxCell.Items(0)
			currentExtractFound = False
			defaultSet = False
			' Walks the keys in dictionary order, remembering the first key's type as the fallback
			' default. If the item's current ExtractType matches one of the values, that key
			' becomes the cell value. Example: an item still holding an aggregation type after the
			' mode changes to a non-statistical one finds no match, so it is reset to the first
			' key's type.
			For Each extractName As String In outputItem.AvailableExtractTypes.Keys
				If Not defaultSet Then
					defaultExtractType = outputItem.AvailableExtractTypes.Item(extractName)
					defaultSet = True
				End If

				If outputItem.AvailableExtractTypes.Item(extractName) = outputItem.ExtractType Then
					defaultComboBoxCell.Value = extractName
					currentExtractFound = True
					Exit For
				End If
			Next
			If Not currentExtractFound Then
				outputItem.ExtractType = defaultExtractType
			End If
			' Only the placeholder {""} gives a plain text cell; any real preset list builds an
			' editable combo cell instead.
			If formatItems.Length = 1 And formatItems(0) = "" Then
				dgvOutput.Item(OutputWindowColumnIndex.NumberFormat, row).Value = outputItem.NumberFormat
			Else
				Dim numberCell As Controls.CommonDataGridViewComboBoxCell
				numberCell = New Controls.CommonDataGridViewComboBoxCell
				numberCell.Items.AddRange(formatItems)
				numberCell.IsEditable = True
				dgvOutput.Item(OutputWindowColumnIndex.NumberFormat, row) = numberCell
				' A format typed earlier may not be one of the presets, so it is appended and the
				' combo's value is then always among its items.
				If Not numberCell.Items.Contains(outputItem.NumberFormat) Then
					numberCell.Items.Add(outputItem.NumberFormat)
				End If
				numberCell.Value = outputItem.NumberFormat
			End If

			If Not outputItem.Icon Is Nothing Then
				' Cannot create icon cell directly, use workaround. When formatter method created by MS this defect
				' can be corrected.

				Try
					' Any failure converting or placing the icon is ignored, leaving the row's
					' default Icon cell in place.
					Dim iconImage As Image
					iconImage = outputItem.Icon.ToBitmap

					Dim imageCell As DataGridViewImageCell
					imageCell = New DataGridViewImageCell
					imageCell.Value = iconImage
					dgvOutput.Item(OutputWindowColumnIndex.Icon, row) = imageCell
				Catch
				End Try


			End If

			Dim sortcell As Controls.CommonDataGridViewSortCell
			' The sort cell is built with the grid itself and takes its data from the item's
			' GetSortData.
			sortcell = New Controls.CommonDataGridViewSortCell(dgvOutput)
			sortcell.SortData = outputItem.GetSortData
			dgvOutput.Item(OutputWindowColumnIndex.Sort, row) = sortcell

			' Reverse-sign and scaling are editable only for these types. TEXT_VARCHAR, dates and
			' all other types keep their default cells, locked and shown in the read-only colour.
			Select Case outputItem.FieldItem.DataType
				Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Number,
				 csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.DecimalType,
				 csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.BitField,
				 csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.String,
				 csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.Boolean,
				 csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IMAGE_VARCHAR,
				 csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.LARGE_VARCHAR

					Dim reverseSignCell As DataGridViewCheckBoxCell
					reverseSignCell = New DataGridViewCheckBoxCell
					reverseSignCell.Value = outputItem.ReverseSign
					dgvOutput.Item(OutputWindowColumnIndex.ReverseSign, row) = reverseSignCell
					dgvOutput.Item(OutputWindowColumnIndex.Scaling, row).Value = outputItem.Scaling

				Case Else
					dgvOutput.Item(OutputWindowColumnIndex.ReverseSign, row).ReadOnly = True
					dgvOutput.Item(OutputWindowColumnIndex.ReverseSign, row).Style.BackColor = _colours.CellReadOnly
					dgvOutput.Item(OutputWindowColumnIndex.Scaling, row).ReadOnly = True
					dgvOutput.Item(OutputWindowColumnIndex.Scaling, row).Style.BackColor = _colours.CellReadOnly
			End Select

			dgvOutput.Item(OutputWindowColumnIndex.DisplayName, row).Value = outputItem.DisplayName

			' The Icon cell is replaced by an image cell further up when the item has an icon, and a
			' replaced cell loses its Tag. So the item must be stored after that swap, or
			' OutputItemGet would return Nothing for rows with icons.
			OutputItemSet(outputItem, row)

		Catch ex As Exception
			_agora.Debug.Warning(ex.Message)
		End Try

	End Function

	''' <summary>
	''' Adds one field by code path to the current query through the query layer, then redraws the
	''' query. It does nothing when there is no query item.
	''' </summary>
	Private Sub OutputAdd(ByVal codepath As String)
		Dim itemQuery As csDtoQueryItem

		itemQuery = GetQueryItem()
		If itemQuery Is Nothing Then
			Return
		End If
		_agora.Fenteno.Query.OutputItemAdd(itemQuery, codepath)
		QueryDisplay(itemQuery, False, False, False)
	End Sub

	''' <summary>
	''' Same as the single-path overload, but passes a whole array of code paths to the query layer
	''' in one call before redrawing.
	''' </summary>
	Private Sub OutputAdd(ByVal codepath() As String)
		Dim itemQuery As csDtoQueryItem

		itemQuery = GetQueryItem()
		If itemQuery Is Nothing Then
			Return
		End If
		_agora.Fenteno.Query.OutputItemAdd(itemQuery, codepath)
		QueryDisplay(itemQuery, False, False, False)
	End Sub

	''' <summary>
	''' The Icon cell's Tag is the row's only link back to its output item; OutputItemGet reads it
	''' back from there.
	''' </summary>
	Private Sub OutputItemSet(ByVal outputItem As qdOutputItem, ByVal row As Integer)
		Try
			dgvOutput.Item(OutputWindowColumnIndex.Icon, row).Tag = outputItem
		Catch ex As Exception
			_agora.Debug.Warning(ex.Message)
		End Try
	End Sub

	Private Function OutputItemGet(ByVal row As Integer) As qdOutputItem
		Try
			' CType throws when the Tag holds another type; the exception is logged and Nothing is
			' returned. An empty Tag also gives Nothing.
			OutputItemGet = CType(dgvOutput.Item(OutputWindowColumnIndex.Icon, row).Tag, qdOutputItem)
		Catch ex As Exception
			_agora.Debug.Warning(ex.Message)
			OutputItemGet = Nothing
		End Try
	End Function

#End Region

#Region "Query Filter Events"

	''' <summary>
	''' Opens a lookup for one filter row and handles the result according to the row's category.
	''' Cancelling the dialog, or an unchanged first value, ends the method with nothing written.
	''' The Finally block restores the cursor on every exit path, including the early Returns.
	''' </summary>
	Private Sub FilterLookup(ByVal row As Integer)
		Dim queryItem As qdFilterItem
		Dim lookupBuilder As GeneralLookup

		Dim objText As csDtoLookup
		Dim itemQuery As csDtoQueryItem

		Dim feedbackList As csDtoQueryFeedBackList
		Dim feedbackListNew As csDtoQueryFeedBackList

		Try
			queryItem = FilterItemGet(row)

			If queryItem Is Nothing Then
				Return
			End If

			Me.Cursor = Cursors.WaitCursor

			lookupBuilder = New GeneralLookup(_agora)
			objText = New csDtoLookup

			itemQuery = GetQueryItem()
			itemQuery.FilterCleardown(queryItem.CodePath)
			Select Case queryItem.Category
				Case FilterItemStyle.TableModifier, FilterItemStyle.Superfield
					Const subIndex As Integer = 0
					' The lookup works on a clone of the value array, so the row's own values
					' change only through FilterItemReferenceSet after the dialog is accepted.
					objText.Value = CType(queryItem.Value.Clone, String())
					If Not lookupBuilder.Show(itemQuery, queryItem.CodePath, objText) Then
						Return
					End If

					' Only the first value is compared; if it is unchanged, nothing is written
					' back.
					If objText.Value(subIndex) = queryItem.Value(subIndex) Then
						Exit Sub
					End If

					' Values that ValueIsReference matches get a leading apostrophe before they
					' are stored; a picked value X is written as 'X.
					If Me.ValueIsReference(objText.Value(0)) Then
						objText.Value(0) = "'" + objText.Value(0)
					End If
					If Me.ValueIsReference(objText.Value(1)) Then
						objText.Value(1) = "'" + objText.Value(1)
					End If

					FilterItemReferenceSet(queryItem, 0, objText.Value(0))
					FilterItemReferenceSet(queryItem, 1, objText.Value(1))

					' The query item is fetched again so that validation sees the values just
					' written.
					itemQuery = GetQueryItem()

					' Only the first feedback item's category is examined. The three table-changed
					' reload categories clear the tree and redraw it; any other feedback goes to
					' CheckFeedback, which ends the method when it returns True.
					feedbackListNew = _agora.Fenteno.Query.ValidateAndClean(itemQuery)
					If Not feedbackListNew.Item Is Nothing Then
						Select Case feedbackListNew.Item(0).Category
							Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.RemovedButReloadedBecauseTableChangedTypeImportAllOutputFields, _
										csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.RemovedButReloadedBecauseTableChangedTypeImportRelevantFields, _
										csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.RemovedButReloadedBecauseTableChangedTypeImportNoFields

								SelectionTreeClearAll()
								QueryDisplay(itemQuery, True, True, False)
								Return
							Case Else
								If CheckFeedback(feedbackListNew) Then Return
						End Select
					End If
					QueryDisplay(itemQuery, True, False, True)


				' Table rows use a lookup with an empty code path. The chosen code becomes both
				' the query's TableCode and the row's code path, and the table details then supply
				' the internal code, the "end-user code / description" text and the extended
				' description shown as a cell comment.
				Case FilterItemStyle.Table

					objText.Value(0) = queryItem.CodePath
					objText.Value(1) = queryItem.CodePath
					If Not lookupBuilder.Show(itemQuery, "", objText) Then
						Return
					End If
					If objText.Value(0) = queryItem.CodePath Then
						Exit Sub
					End If

					queryItem.CodePath = objText.Value(0)
					itemQuery.TableCode = objText.Value(0)
					Dim tableDetails As New csDtoTableItem
					If CheckFeedback(_agora.Fenteno.Table.DetailsGet(itemQuery, tableDetails)) Then Return

					' The row keeps the internal code as its path, while Value(0) keeps the code
					' that the lookup returned.
					queryItem.CodePath = tableDetails.CodeInternal
					queryItem.Value(0) = objText.Value(0)
					queryItem.Value(1) = tableDetails.CodeEndUser & " / " & tableDetails.Description
					queryItem.Comments = New Controls.CommonDataGridViewMain.CommonDataGridViewCellCommentValue(CommonUIBase.Translate("@DESCRIPTION"), tableDetails.DecriptionExtended, ToolTipIcon.Info).ToString
					feedbackList = _agora.Fenteno.Query.ValidateAndClean(itemQuery)
					If Not feedbackList.Item Is Nothing Then
						Select Case feedbackList.Item(0).Category
							Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.RemovedButReloadedBecauseTableChangedTypeImportAllOutputFields, _
										csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.RemovedButReloadedBecauseTableChangedTypeImportRelevantFields, _
										csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.RemovedButReloadedBecauseTableChangedTypeImportNoFields

								SelectionTreeClearAll()
								QueryDisplay(itemQuery, True, True, False)
								Return
							Case Else
								If CheckFeedback(feedbackList) Then Exit Sub
						End Select
					End If
					QueryDisplay(itemQuery, True, True, False)

				' Referenced values are shown resolved in the dialog, so the user edits actual
				' values. Action is reset to ActionUnknown both before and after the dialog. Only
				' this row is redrawn with FilterDisplay; the query is not revalidated.
				Case FilterItemStyle.Normal, FilterItemStyle.Mandatory
					objText.Value = CType(queryItem.Value.Clone, String())

					If queryItem.IsReference(0) Then
						objText.Value(0) = queryItem.ResolvedValue(0)
					End If
					If queryItem.IsReference(1) Then
						objText.Value(1) = queryItem.ResolvedValue(1)
					End If
					queryItem.Action = csDtoQuery.LS_QUERY_FILTER_ACTION.ActionUnknown
					If Not lookupBuilder.Show(itemQuery, queryItem.CodePath, objText) Then
						Return
					End If
					queryItem.Action = csDtoQuery.LS_QUERY_FILTER_ACTION.ActionUnknown
					If Me.ValueIsReference(objText.Value(0)) Then
						objText.Value(0) = "'" + objText.Value(0)
					End If
					If Me.ValueIsReference(objText.Value(1)) Then
						objText.Value(1) = "'" + objText.Value(1)
					End If

					FilterItemReferenceSet(queryItem, 0, objText.Value(0))
					FilterItemReferenceSet(queryItem, 1, objText.Value(1))
					FilterDisplay(queryItem, row)

			End Select

		Catch ex As Exception
			_agora.Debug.Warning(ex.Message)
		Finally
			Me.Cursor = Cursors.Arrow
		End Try

	End Sub

	''' <summary>
	''' Applies a value typed into a filter row's Value1 or Value2 cell. _ignoreEvents is raised
	''' while this runs and is cleared in Finally on every exit path. Read-only cells and any other
	''' column are ignored.
	''' </summary>
	Private Sub FilterValueChange(ByVal row As Integer, ByVal column As Integer)
		Dim queryItem As qdFilterItem

		Dim subIndex As Integer
		Dim objText As String
		Dim ignoreResolve As Boolean

		Try
			_ignoreEvents = True
			Select Case column
				Case FilterWindowColumnIndex.Value1, FilterWindowColumnIndex.Value2
					If dgvFilter.Item(column, row).ReadOnly = False Then
						queryItem = FilterItemGet(row)
						Select Case queryItem.Category
							' Only these categories accept typed values; any other category
							' returns without changes.
							Case FilterItemStyle.Superfield, FilterItemStyle.Table, FilterItemStyle.TableModifier, FilterItemStyle.Mandatory, FilterItemStyle.Normal

							Case Else
								Return
						End Select

						subIndex = 0
						' The Value1 column edits Value(0), and the Value2 column edits Value(1).
						If column = FilterWindowColumnIndex.Value2 Then
							subIndex = 1
						End If

						objText = CType(dgvFilter.Item(column, row).Value, String)
						If objText Is Nothing Then objText = ""

						' For Superfield, Mandatory, TableModifier and Table rows, a blank entry
						' is reverted to the stored value; Normal rows may be cleared.
						If objText.Trim = "" AndAlso (queryItem.Category = FilterItemStyle.Superfield Or queryItem.Category = FilterItemStyle.Mandatory Or queryItem.Category = FilterItemStyle.TableModifier Or queryItem.Category = FilterItemStyle.Table) Then
							dgvFilter.Item(column, row).Value = queryItem.Value(subIndex)
							Exit Sub
						End If

						' Table rows change only through the lookup, so typed text is left in the
						' cell but not stored.
						If queryItem.Category = FilterItemStyle.Table Then
							Exit Sub
						End If

						' When editing the first value while the second is empty, or when the
						' second is "<ALL>", the Value2 column is rewritten from the item after the set,
						' together with its colour.
						ignoreResolve = ((subIndex = 0) And (queryItem.Value(1) = "")) Or queryItem.Value(1) = "<ALL>"

						Me.FilterItemReferenceSet(queryItem, subIndex, objText)
						If ignoreResolve Then
							' A reference in Value(1) is shown by its name rather than by its
							' value.
							If queryItem.IsReference(1) Then
								dgvFilter.Item(FilterWindowColumnIndex.Value2, row).Value = queryItem.Reference(1).Name
							Else
								dgvFilter.Item(FilterWindowColumnIndex.Value2, row).Value = queryItem.Value(1)
							End If

							If queryItem.IsReferenceWithoutValueIndicator(1) Then
								dgvFilter.Item(FilterWindowColumnIndex.Value2, row).Style.BackColor = _colours.CellReference
							Else
								dgvFilter.Item(FilterWindowColumnIndex.Value2, row).Style.BackColor = _colours.CellNormal
							End If
						End If
						' The Resolved column always shows the resolved value after an edit.
						dgvFilter.Item(FilterWindowColumnIndex.Resolved, row).Value = queryItem.GetResolvedValue

						' The edited cell gets the reference colour when it holds a reference
						' without a value indicator; otherwise it gets the normal colour.
						If queryItem.IsReferenceWithoutValueIndicator(subIndex) Then
							dgvFilter.Item(column, row).Style.BackColor = _colours.CellReference
						Else
							dgvFilter.Item(column, row).Style.BackColor = _colours.CellNormal
						End If

						' The updated item is stored back on the row after all the cell writes.
						FilterItemSet(queryItem, row)
					End If
			End Select
		Catch ex As Exception
			_agora.Debug.Warning(ex.Message)
		Finally
			_ignoreEvents = False
		End Try
	End Sub

#End Region

#Region "Selection Tree Events"

	''' <summary>
	''' Loads a tree branch on first expand. Only a node whose single descendant at any depth is the
	''' ".." placeholder is loaded. The placeholder is removed before loading, so if loading fails
	''' the node stays empty and a later expand does not retry it.
	''' </summary>
	Private Sub tvSelection_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvSelection.BeforeExpand
		Dim treeParent As TreeNode

		Try
			treeParent = e.Node
			If treeParent.GetNodeCount(True) <> 1 Then Return

			If treeParent.Nodes(0).Text <> ".." Then Return
			treeParent.Nodes(0).Remove()

			Dim itemQuery As csDtoQueryItem
			itemQuery = GetQueryItem()

			Dim listBranchList As New csDtoTreeList
			If CheckFeedback(_agora.Fenteno.Tree.ListBranchGet(itemQuery, treeParent.Name, listBranchList)) Then Return

			SelectionTreeDisplayTreeDetails(listBranchList, treeParent)
			' Newly added nodes get their background colours synchronised with the rest of the
			' tree.
			SynchroniseSelectionTreeBackgroundColour()

		Catch ex As Exception
			_agora.Debug.Warning(ex.Message)
		End Try
	End Sub

	''' <summary>
	''' Only leaf nodes add an output field, using the node's Name as the code path. An unexpanded
	''' branch still holds its ".." placeholder, so double-clicking it adds nothing.
	''' </summary>
	Private Sub tvSelection_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvSelection.DoubleClick
		Dim selectedNode As TreeNode
		Try
			selectedNode = tvSelection.SelectedNode
			If selectedNode Is Nothing Then Return
			If selectedNode.Nodes.Count = 0 Then
				Me.OutputAdd(selectedNode.Name)
			End If
		Catch ex As Exception
			_agora.Debug.Warning(ex.Message)
		End Try
	End Sub

#End Region

#Region "Filter Event Handlers"

	''' <summary>
	''' On a right-click, a cell outside the current selection first becomes the current cell, so
	''' the context menu acts on the cell that was clicked. The menu is placed at the pointer by
	''' adding the cell-relative e.X and e.Y to the cell's rectangle. Exceptions are ignored, for
	''' example on header clicks, where a row index of -1 makes Item throw.
	''' </summary>
	Private Sub dgvFilter_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgvFilter.CellMouseUp
		Dim cellRange As Controls.CommonDataGridViewCellRange
		Dim menuCoordinates As Point
		Dim cellRectangle As Rectangle

		Try
			Select Case e.Button
				Case Windows.Forms.MouseButtons.Right
					If dgvFilter.Item(e.ColumnIndex, e.RowIndex).Selected = False Then
						dgvFilter.CurrentCell = dgvFilter.Item(e.ColumnIndex, e.RowIndex)
					End If

					cellRange = dgvFilter.GetSelection
					SynchroniseFilterContextMenu(cellRange)
					cellRectangle = dgvFilter.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
					menuCoordinates = New Point(cellRectangle.Left + e.X, cellRectangle.Top + e.Y)
					_cmsFilter.Show(dgvFilter, menuCoordinates)

			End Select
		Catch
		End Try

	End Sub

#End Region

End Class
