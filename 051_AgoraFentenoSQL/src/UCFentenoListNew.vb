' Implements a user control that shows a lookup hierarchy in a tree and keeps it in step with a
' shared clsCommon object, which owns the current query, the query mode, the hidden-table and
' code-path flags, and the tree loading helpers. Nodes load their children lazily: a node with no
' children yet gets a single "..." placeholder. BeforeExpand then calls DisplayItemDetailsOnTree
' with ExpandList True, which loads tables or fields through clsCommon. AfterExpand records
' whether that load actually replaced the placeholder. Selection, double-click and the lookup menu
' read the clsNodeProperties in each node's Tag to fill the property grid, the current query or
' the SQL editor. clsCommon raises events so the query mode menu and the code path menu item
' follow its state.
Imports Agora.Engine
Imports Agora.Engine.csDtoLookupHierarchyListItem
Imports Agora.Gateway
Imports Agora.CommonUI

Partial Public Class UCFentenoListNew
	
	''' <summary>
	''' Shared helper set by the constructor; every handler below reads and writes tree, query and
	''' menu state through it, so it must not be Nothing once the control is in use.
	''' </summary>
	Dim clsCommon As clsCommon

	''' <summary>
	''' The argument is typed Object and is converted to clsCommon on assignment, so an object of
	''' another type fails with an InvalidCastException here.
	''' </summary>
	Public Sub New(ByVal classobj As Object)
		MyBase.New()

		clsCommon = classobj
		' The same object is also held in the WithEvents field clsCommonEvents, so its QueryModeTypeChange and
		' CodePathChange events reach UpdateQModeDropDownList and UpdateHideCodePath. The
		' assignment happens before InitializeComponent, so the handlers are wired from
		' construction on.
		clsCommonEvents = clsCommon

		InitializeComponent()
	End Sub

	' CLASS: Summary
	' **************************************************************************************************************
	' CLASS: Common Methods and Function for tree processing
	' **************************************************************************************************************

	Private WithEvents clsCommonEvents As clsCommon

	' **************************************************************************************************************
	' SUB: DisplayItemDetailsOnTree
	' Display item properties
	' **************************************************************************************************************
	Private Sub DisplayItemDetailsOnTree(ByVal tvSelectedItem As TreeNode, Optional ByVal ExpandList As Boolean = True)

		' Placeholder child with the text "..."; a node holding only this child still shows an
		' expand glyph, and AfterExpand uses the same text to tell that a load produced nothing.
		Dim dummyNode As New TreeNode()
		' Both are late bound, so Category, FentenoDetails and ProductInfo are resolved at run
		' time from whatever object sits in the node's Tag.
		Dim tmpObject, productInfo As Object
		Dim tmpNodeProperties As clsNodeProperties

		Try

			' A call with no selected node does nothing; the Tag is used without a Nothing check
			' below, so a node without a Tag raises and ends in the Catch.
			If tvSelectedItem Is Nothing Then Exit Sub
			tmpObject = tvSelectedItem.Tag

			' Each category chooses what goes on the property grid and, only when ExpandList is
			' True and the node has not been expanded before, which children are loaded.
			Select Case tmpObject.Category

				' Fenteno node: on the first real expansion its tables are loaded; on later calls,
				' or on selection only, it updates the current query instead.
				Case LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.fenteno
					Me.clsCommon.DisplayFentenoPropertiesOnPropertyGridNEW(tvSelectedItem, tmpObject.FentenoDetails)
					' ExpandedOnce is set by AfterExpand and by the lookup menu, so it blocks a
					' second load of a node that already has real children.
					tmpNodeProperties = DirectCast(tvSelectedItem.Tag, clsNodeProperties)
					If Not tmpNodeProperties.ExpandedOnce And ExpandList Then
						' load module's table
						If Not Me.clsCommon.GetTableListNEW(tvSelectedItem, False, "", "") Then
							' When the table load fails, the node goes back to a single "..."
							' child and both flags are cleared, so the next expansion tries the
							' load again.
							dummyNode.Text = "..."
							Me.clsCommon.SetTvExpandedOnceTag(tvSelectedItem, False)
							Me.clsCommon.SetTvExpandedTag(tvSelectedItem, False)
							ExpandList = False
							tvSelectedItem.Nodes.Clear()
							tvSelectedItem.Nodes.AddRange(New TreeNode() {dummyNode})
							Exit Sub

						End If
					Else
						' Add Source of User Query
						If Not Me.clsCommon.pQuery Is Nothing Then
							' track product
							If tvSelectedItem.FirstNode Is Nothing Then
								' With no children yet, the product information is taken from the
								' fenteno node itself; otherwise it is taken from the first child.
								productInfo = tvSelectedItem.Tag
							Else
								' The first child's Tag supplies the product information, so the
								' current query follows the first loaded table under this fenteno.
								productInfo = tvSelectedItem.FirstNode.Tag
							End If
							If Not productInfo Is Nothing Then
								If Not productInfo.ProductInfo Is Nothing Then
									' pQuery is only replaced when one already exists; the ElseIf
									' below covers the case where no query has been set yet.
									Me.clsCommon.pQuery = productInfo.ProductInfo
								End If
							End If
						ElseIf Nothing Is Me.clsCommon.pQuery And ExpandList Then
							' Check if item has tables
							' this methods checks criteria for displaying datalink icon next to the item
							If Not Me.clsCommon.GetTableListNEW(tvSelectedItem, False, "", "") Then
								' This failure path resets the placeholder and ExpandedOnce but,
								' unlike the first-load path, leaves the Expanded tag alone and
								' does not leave the method early.
								dummyNode.Text = "..."
								Me.clsCommon.SetTvExpandedOnceTag(tvSelectedItem, False)
								ExpandList = False
								tvSelectedItem.Nodes.Clear()
								tvSelectedItem.Nodes.AddRange(New TreeNode() {dummyNode})
							End If
						End If

					End If

				' Group node: the property grid is blanked and, on first expansion, the group's
				' tables are loaded by passing True together with the group's CodePath and
				' Description.
				Case LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.fenteno_group
					Me.clsCommon.DisplayBlankOnPropertyList()
					tmpNodeProperties = DirectCast(tvSelectedItem.Tag, clsNodeProperties)
					If Not tmpNodeProperties.ExpandedOnce And ExpandList Then
						' load module's group list
						If Not Me.clsCommon.GetTableListNEW(tvSelectedItem, True, tmpNodeProperties.CodePath, tmpNodeProperties.Description) Then
							' Same reset as for a fenteno node: a single "..." child and cleared
							' flags let the next expansion try the group load again.
							dummyNode.Text = "..."
							Me.clsCommon.SetTvExpandedOnceTag(tvSelectedItem, False)
							Me.clsCommon.SetTvExpandedTag(tvSelectedItem, False)
							ExpandList = False
							tvSelectedItem.Nodes.Clear()
							tvSelectedItem.Nodes.AddRange(New TreeNode() {dummyNode})
							Exit Sub
						End If
					End If

				' Table and task nodes make their own ProductInfo the current query before the
				' table properties are shown, so the grid and later lookups use that product.
				Case LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.table, LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.task
					If Not tvSelectedItem.Tag Is Nothing Then
						productInfo = tvSelectedItem.Tag
						If Not productInfo.ProductInfo Is Nothing Then
							Me.clsCommon.pQuery = productInfo.ProductInfo
						End If
					End If
					Me.clsCommon.DisplayTablePropertiesOnPropertyGridNEW(tvSelectedItem)
					tmpNodeProperties = DirectCast(tvSelectedItem.Tag, clsNodeProperties)
					' Fields are loaded only on the first expansion; selection alone, with
					' ExpandList False, shows properties without touching the children.
					If Not tmpNodeProperties.ExpandedOnce And ExpandList Then
						If tmpObject.category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.tableFct Then
							' remove dummy
							Me.clsCommon.RemoveDummyNEW(tvSelectedItem)
						Else
							' load fields
							Me.clsCommon.GetFieldListNEW(tvSelectedItem)
						End If
					End If

				' Relation, item and superitem nodes are leaves here: they set the current query
				' and show item properties but never load children.
				Case LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.relation, LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.item, _
					 LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.superitem
					' Set the PE's poQuery object if an Information Window was opened by directly
					' double-clicking this information window
					If Not tvSelectedItem.Tag Is Nothing Then
						productInfo = tvSelectedItem.Tag
						If Not productInfo.ProductInfo Is Nothing Then
							Me.clsCommon.pQuery = productInfo.ProductInfo
						End If
					End If
					Me.clsCommon.DisplayItemPropertiesOnPropertyGridNEW(tvSelectedItem)

				' Dimension and group nodes behave like items for the current query and the grid,
				' but can also load a field list on first expansion.
				Case LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.dimension, LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.group

					' Set the PE's poQuery object if an Information Window was opened by directly
					' double-clicking this information window
					If Not tvSelectedItem.Tag Is Nothing Then
						productInfo = tvSelectedItem.Tag
						If Not productInfo.ProductInfo Is Nothing Then
							Me.clsCommon.pQuery = productInfo.ProductInfo
						End If
					End If

					Me.clsCommon.DisplayItemPropertiesOnPropertyGridNEW(tvSelectedItem)
					tmpNodeProperties = DirectCast(tvSelectedItem.Tag, clsNodeProperties)
					If Not tmpNodeProperties.ExpandedOnce And ExpandList Then
						If tmpObject.category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.tableFct Then
							' remove dummy
							Me.clsCommon.RemoveDummyNEW(tvSelectedItem)
						Else
							' load fields
							Me.clsCommon.GetFieldListNEW(tvSelectedItem)
						End If
					End If

				' Nodes of category other only set the current query and use the separate property
				' display for this category.
				Case LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.other
					' Set the PE's poQuery object if an Information Window was opened by directly
					' double-clicking this information window
					If Not tvSelectedItem.Tag Is Nothing Then
						productInfo = tvSelectedItem.Tag
						If Not productInfo.ProductInfo Is Nothing Then
							Me.clsCommon.pQuery = productInfo.ProductInfo
						End If
					End If
					Me.clsCommon.DisplayOtherItemPropertiesOnPropertyGridNEW(tvSelectedItem)

				' Any other category blanks the grid and, on first expansion, just drops the "..."
				' placeholder, so the node expands to no children.
				Case Else
					Me.clsCommon.DisplayBlankOnPropertyList()
					tmpNodeProperties = DirectCast(tvSelectedItem.Tag, clsNodeProperties)
					If Not tmpNodeProperties.ExpandedOnce And ExpandList Then
						' remove dummy
						Me.clsCommon.RemoveDummyNEW(tvSelectedItem)
					End If
			End Select

		Catch e As Exception
			' Inside a Catch, the Err object carries the caught exception's message; the wait
			' cursor that BeforeExpand may have turned on is cleared here as well.
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Application.UseWaitCursor = False
			Application.DoEvents()
			Exit Sub
		End Try

	End Sub

	' **************************************************************************************************************
	' SUB: tvFentenoListNew_AfterExpand
	' Update Expanded Tag. needed for vanishing icon w/ treeview multiselect property set to false
	' **************************************************************************************************************
	Private Sub tvFentenoList_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFentenoListNew.AfterExpand

		Try
			' The expanded node is selected first, so the checks below and the tag updates all act
			' on the same node.
			tvFentenoListNew.SelectedNode = e.Node
			' A lone "..." child after expansion means the load added nothing; the node is marked
			' not expanded and the whole tree collapses, so the empty node does not stay open.
			If Me.tvFentenoListNew.SelectedNode.Nodes.Count = 1 Then
				If Me.tvFentenoListNew.SelectedNode.Nodes(0).Text = "..." Then
					Me.clsCommon.SetTvExpandedTag(Me.tvFentenoListNew.SelectedNode, False)
					Me.clsCommon.SetTvExpandedOnceTag(Me.tvFentenoListNew.SelectedNode, False)
					Me.tvFentenoListNew.SelectedNode.TreeView.CollapseAll()
				End If
			Else
				' Any other child count means the node now has real content; ExpandedOnce stops
				' DisplayItemDetailsOnTree from loading it again.
				Me.clsCommon.SetTvExpandedTag(Me.tvFentenoListNew.SelectedNode, True)
				Me.clsCommon.SetTvExpandedOnceTag(Me.tvFentenoListNew.SelectedNode, True)
			End If
		Catch e1 As Exception
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Exit Sub
		End Try

	End Sub

	' **************************************************************************************************************
	' SUB: tvFentenoListNew_AfterSelect
	' **************************************************************************************************************
	Private Sub tvFentenoListNew_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFentenoListNew.AfterSelect

		' With ExpandList False a fenteno node always takes its Else branch, so a plain selection
		' can switch the current query but never loads tables.
		Try
			' Display generic description inside property window
			' no need to actively click the node. it will highlight all date TVNodes

			DisplayItemDetailsOnTree(Me.tvFentenoListNew.SelectedNode, False)

			' Resets a busy cursor and pumps messages so the property grid repaints before the
			' handler returns.
			Me.Cursor = Cursors.Default
			Application.DoEvents()
			Exit Sub

		Catch e1 As Exception
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Exit Sub
		End Try

	End Sub

	' **************************************************************************************************************
	' SUB:tvFentenoListNew_BeforeExpand
	' **************************************************************************************************************
	Private Sub tvFentenoListNew_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles tvFentenoListNew.BeforeExpand

		Dim tmpObject As Object = Nothing

		Try
			' The tree is disabled and the wait cursor shown during a load; DoEvents lets both
			' appear before the slow calls begin.
			Me.tvFentenoListNew.Enabled = False
			Application.UseWaitCursor = True
			Application.DoEvents()

			' show expanding icon
			If Not e.Node.Tag Is Nothing Then

				tmpObject = e.Node.Tag
				' Setting SelectedNode raises AfterSelect, so the property grid is filled with
				' ExpandList False before the call below loads children with ExpandList True.
				tvFentenoListNew.SelectedNode = e.Node

				If tmpObject Is Nothing Then Exit Sub

				Select Case tmpObject.Category

					' Fenteno and group nodes are selected again with a message pump before their
					' tables load, so the selection is painted before the wait.
					Case LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.fenteno
						Me.tvFentenoListNew.SelectedNode = e.Node
						Application.DoEvents()

					Case LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.fenteno_group
						Me.tvFentenoListNew.SelectedNode = e.Node
						Application.DoEvents()

				End Select

				' expand items
				DisplayItemDetailsOnTree(e.Node, True)

			End If

		Catch e1 As Exception
			' The error path restores the tree and the cursor itself, because the lines after the
			' Try are skipped by Exit Sub.
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Me.tvFentenoListNew.Enabled = True
			Application.UseWaitCursor = False
			Exit Sub
		End Try

		' Normal path: the tree is enabled again after DisplayItemDetailsOnTree and the cursor
		' change is pumped so it shows at once.
		Me.tvFentenoListNew.Enabled = True
		Application.UseWaitCursor = False
		Application.DoEvents()

	End Sub

	' **************************************************************************************************************
	' SUB:tvFentenoListNew_DoubleClick
	' **************************************************************************************************************
	Private Sub tvFentenoListNew_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvFentenoListNew.DoubleClick

		Dim tmpNode As clsNodeProperties

		Try
			tmpNode = New clsNodeProperties
			' The node's Tag must be a clsNodeProperties; any other Tag type, or no selected node,
			' ends in the Catch with a message.
			tmpNode = DirectCast(tvFentenoListNew.SelectedNode.Tag, clsNodeProperties)

			If tmpNode.Category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.item Or tmpNode.Category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.superitem Then
				Me.clsCommon.pUserCtrlSQLEditor.EditCtrlSetText("[" & tmpNode.CodePath & "] /*" & tmpNode.Description & "*/")
			End If
			Application.UseWaitCursor = False
			Application.DoEvents()

		Catch e1 As Exception
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Exit Sub
		End Try

	End Sub

	' **************************************************************************************************************
	' SUB: tvFentenoListNew_DragEnter
	' **************************************************************************************************************
	Private Sub tvFentenoListNew_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvFentenoListNew.DragEnter

		' Only data in the TreeNode format is accepted, and only as a move; any other data keeps
		' the default effect of None.
		If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
			e.Effect = DragDropEffects.Move
		End If

	End Sub

	' **************************************************************************************************************
	' SUB: tvFentenoListNew_ItemDrag
	' **************************************************************************************************************
	Private Sub tvFentenoListNew_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvFentenoListNew.ItemDrag

		Try
			tvFentenoListNew.SelectedNode = CType(e.Item, TreeNode)
			' The dragged item becomes the selected node first, so the data sent to DoDragDrop is
			' the node that was actually dragged.
			DoDragDrop(tvFentenoListNew.SelectedNode, DragDropEffects.All)
			Exit Sub

		Catch e1 As Exception
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Exit Sub
		End Try

	End Sub

	' **************************************************************************************************************
	' SUB: tvFentenoListNew_NodeMouseClick
	' **************************************************************************************************************
	Private Sub tvFentenoListNew_NodeMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvFentenoListNew.NodeMouseClick
		' Selecting the clicked node here makes a right click's context menu act on that node
		' rather than on the one selected before.
		Try
			' Reset selected Node
			tvFentenoListNew.SelectedNode = e.Node

			' If CTRL-ALT right click show the menu item for viewing classic query view
			If My.Computer.Keyboard.AltKeyDown And My.Computer.Keyboard.CtrlKeyDown And e.Button = MouseButtons.Right Then
				' Ctrl and Alt held with a right click reveals the classic query menu item;
				' nothing in this control hides it again.
				Me.viewClassicQuery.Visible = True
			End If

		Catch e1 As Exception
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Exit Sub
		End Try

	End Sub

	' **************************************************************************************************************
	' SUB: UCFentenoListNew_Disposed
	' release everything just in case of memory leak
	' **************************************************************************************************************
	Private Sub UCFentenoListNew_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
		Try
			' Clears the control's reference to the tree when the control is disposed.
			Me.tvFentenoListNew = Nothing
		Catch e1 As Exception
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Exit Sub
		End Try

	End Sub

	' **************************************************************************************************************
	' SUB: DisplayLookupToolStripMenuItem_Click
	' **************************************************************************************************************
	Private Sub DisplayLookupToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DisplayLookupToolStripMenuItem.Click

		' **************************************************************************************************************
		' Function: LaunchLookup
		' Purpose: Display lookup form if available
		' **************************************************************************************************************

		Try

			' Lookup for the selected node: a fenteno node just loads its tables; otherwise a
			' query item is built from the current query and its mandatory filters, the lookup
			' form is shown, and the picked values are turned into a WHERE clause.
			Dim genLK As New GeneralLookup(Me.clsCommon.poAgora)
			Dim dummyNode As New TreeNode()
			Dim tmpNodeProperties As clsNodeProperties = Nothing
			Dim LookupCheck As Boolean = False
			Dim i As Integer = 0
			Dim k As Integer = 0
			Dim objLookup As New csDtoLookup
			Dim BetClause As String = ""
			Dim InClause As String = ""
			Dim WhereClause As String = ""
			Dim objFieldQueryLink As New csDtoQueryItem
			Dim objFieldItemMandatoryFilters As csDtoFieldList = Nothing
			Dim objFieldItemFromQuery As csDtoFieldItem = Nothing
			Dim queryFieldDetailsFeedback As csDtoQueryFeedBackList
			Dim queryMandatoryFiltersFeedback As csDtoQueryFeedBackList

			' For a fenteno node the menu loads and expands its tables instead of opening a
			' lookup; a failed load leaves the node unchanged.
			If Not tvFentenoListNew.SelectedNode.Tag Is Nothing Then
				tmpNodeProperties = DirectCast(tvFentenoListNew.SelectedNode.Tag, clsNodeProperties)
				If tmpNodeProperties.Category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.fenteno Then
					If Not Me.clsCommon.GetTableListNEW(tvFentenoListNew.SelectedNode, False, "", "") Then Exit Sub
					' Both tags are set before Expand so that the BeforeExpand run of
					' DisplayItemDetailsOnTree finds ExpandedOnce True and does not load the
					' tables a second time.
					Me.clsCommon.SetTvExpandedOnceTag(tvFentenoListNew.SelectedNode, True)
					Me.clsCommon.SetTvExpandedTag(tvFentenoListNew.SelectedNode, True)
					tvFentenoListNew.SelectedNode.Expand()
					Exit Sub
				End If
			End If

			' Without a current query, no lookup is shown.
			If Me.clsCommon.pQuery Is Nothing Then
				' The message text is looked up through the engine's culture object by its key, so
				' it appears in the user's language.
				MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@LOOKUP_NO_AVAL"), MsgBoxStyle.Exclamation, "Datalink SQL")
				Exit Sub
			End If

			' prepare here the objFieldQueryLink    as a starting point for the MandatoryFilterGet and the FieldDetailsGet,
			' when calling LaunchLookup,   the objFieldQueryLink should have been formed using the clsCommonEvents.pQuery object
			objFieldQueryLink = New csDtoQueryItem(CType(CInt(Me.clsCommon.pQueryMode), csDtoQuery.LS_QUERY_MODE), _
			  tmpNodeProperties.ProductCode, tmpNodeProperties.TableInternalCode)

			' Only the first filter of the current query, with its first value, is copied into the
			' new query item.
			If  Not Me.clsCommon.pQuery.FilterList Is Nothing AndAlso  _
			Not Me.clsCommon.pQuery.FilterList.Item Is Nothing Then
				objFieldQueryLink.FilterList.Add(Me.clsCommon.pQuery.FilterList.Item(0).CodePath, _
				 Me.clsCommon.pQuery.FilterList.Item(0).Value(0))
			End If

			' we need the following,   because the FieldDeatilsGet apparently only looks at the last entry in the
			' FilterList collection
			queryMandatoryFiltersFeedback = Me.clsCommon.poAgora.Fenteno.Query.MandatoryFiltersGet(objFieldQueryLink, False, objFieldItemMandatoryFilters)

			' Now, add the rest of the Filter List collection to the objFieldQueryLink object, as needed
			If Not queryMandatoryFiltersFeedback Is Nothing AndAlso _
			  Not objFieldItemMandatoryFilters Is Nothing AndAlso Not objFieldItemMandatoryFilters.Item Is Nothing Then
				' Each mandatory filter is added with its first default value, or with "<ALL>"
				' when that value is empty; for example F1 with default X and F2 with none add
				' (F1, X) and (F2, <ALL>).
				For i = 0 To UBound(objFieldItemMandatoryFilters.Item)
					If objFieldItemMandatoryFilters.Item(i).DefaultValue(0) <> "" Then
						objFieldQueryLink.FilterList.Add(objFieldItemMandatoryFilters.Item(i).CodePath, _
						 objFieldItemMandatoryFilters.Item(i).DefaultValue(0))
					Else
						objFieldQueryLink.FilterList.Add(objFieldItemMandatoryFilters.Item(i).CodePath, _
						 "<ALL>")
					End If
				Next
			End If

			' Field details are requested for the selected node's CodePath against the query item
			' built above with all its filters.
			queryFieldDetailsFeedback = Me.clsCommon.poAgora.Fenteno.Query.FieldDetailsGet(objFieldQueryLink, _
			  tmpNodeProperties.CodePath, objFieldItemFromQuery)

			' Any feedback item means no lookup for this field: the message is shown once per item
			' and the handler ends without opening the form.
			If Not queryFieldDetailsFeedback.Item Is Nothing Then
				For k = 0 To UBound(queryFieldDetailsFeedback.Item)
					MsgBox(Me.clsCommon.poAgora.Culture.TransMes("@LOOKUP_NO_AVAL"), MsgBoxStyle.Exclamation, "Datalink SQL")
				Next
				Exit Sub
			End If

			' The field list is loaded only when both TableModValue and TableModCodePath hold
			' text.
			If Not tmpNodeProperties.TableModValue = "" And Not tmpNodeProperties.TableModCodePath = "" Then
				' load fields if not empty or not 0 to get all fields from mod or link table
				Me.clsCommon.GetFieldListNEW(tvFentenoListNew.SelectedNode)
			End If

			' Only item and superitem nodes reach the lookup form; every other category ends here,
			' after the field load above.
			If Not tmpNodeProperties.Category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.item And Not tmpNodeProperties.Category = LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.superitem Then Exit Sub

			' objLookup receives the user's choice; when Show returns False nothing is written to
			' the editor.
			LookupCheck = genLK.Show(objFieldQueryLink, tmpNodeProperties.CodePath, objLookup)
			If LookupCheck = True Then
				' reset clauses
				InClause = ""
				BetClause = ""
				WhereClause = ""
				' Without list entries and with both range values empty there is nothing to build,
				' so the editor is left unchanged.
				If objLookup.SelectionList.Item Is Nothing And objLookup.Value(0) = "" And objLookup.Value(1) = "" Then Exit Sub
				' Two empty range values mean the user picked list entries: entries whose two
				' values match go to the IN list, and every other entry becomes its own BETWEEN
				' range.
				If objLookup.Value(0) = "" And objLookup.Value(1) = "" Then

					' Create InList
					For i = 0 To UBound(objLookup.SelectionList.Item)

						' if not added to list clause, then add to Between clause
						If objLookup.SelectionList.Item(i).Value(0) = objLookup.SelectionList.Item(i).Value(1) Then
							' A value that holds a single quote goes between double quotes, as
							' the engine's SQL has no escape. For example, it's becomes "it's".
							InClause = InClause & frmLookup.SqlLiteral(objLookup.SelectionList.Item(i).Value(0)) & ","
						Else
							' Create Between Clause
							' not good if range is included and normal items are joined
							' need to use lookup.BetweenClause
							If Not BetClause = "" Then BetClause = BetClause & " OR "
							BetClause = BetClause & "[" & tmpNodeProperties.CodePath & "] BETWEEN " & _
							frmLookup.SqlLiteral(objLookup.SelectionList.Item(i).Value(0)) & " AND " & _
							frmLookup.SqlLiteral(objLookup.SelectionList.Item(i).Value(1))
						End If

					Next
				Else
					' Between Value
					If objLookup.Value(0) = objLookup.Value(1) Then
						' A range whose two ends are equal is kept as a single value, so it later
						' becomes an equality test instead of a BETWEEN.
						InClause = frmLookup.SqlLiteral(objLookup.Value(0))
					Else
						BetClause = "[" & tmpNodeProperties.CodePath & "] BETWEEN " & _
						frmLookup.SqlLiteral(objLookup.Value(0)) & " AND " & frmLookup.SqlLiteral(objLookup.Value(1))
					End If
				End If

				' Parse clause
				If Not InClause = "" Then
					' Mid from the last position returns the last character, so this strips a
					' trailing comma; for example litA,litB, becomes litA,litB.
					If Not Mid(InClause, Len(InClause), Len(InClause)) <> "," Then
						InClause = Mid(InClause, 1, Len(InClause) - 1)
					End If
				End If

				If Not BetClause = "" Then
					' Several ranges are joined with OR,
					' e.g. "[C] BETWEEN '1' AND '5' OR [C] BETWEEN '7' AND '9'".
					If Not Mid(BetClause, Len(BetClause), Len(BetClause)) <> "," Then
						BetClause = Mid(BetClause, 1, Len(BetClause) - 1)
					End If
				End If

				' Prepare WhereClause
				If Not InClause = "" And Not BetClause = "" Then
					' Both parts are joined with OR, e.g. "[C] IN ('A') OR [C] BETWEEN '1' AND
					' '5'".
					WhereClause = "[" & tmpNodeProperties.CodePath & "] IN (" & InClause & _
					 ") OR " & BetClause
				ElseIf InClause = "" And Not BetClause = "" Then
					' Ranges alone become the whole clause, already joined with OR and carrying
					' the column name.
					WhereClause = BetClause
				ElseIf Not InClause = "" And BetClause = "" Then
					' With no comma in the list it holds one value, giving [C] = lit; two or more
					' values give [C] IN (litA,litB).
					If InStr(1, InClause, ",") = 0 Then
						WhereClause = "[" & tmpNodeProperties.CodePath & "]" & " = " & InClause
					Else
						WhereClause = "[" & tmpNodeProperties.CodePath & "] IN (" & InClause & ")"
					End If
				End If

				' Send WhereClause to the SQL editor
				Me.clsCommon.pUserCtrlSQLEditor.EditCtrlSetText(WhereClause)

				objFieldQueryLink = Nothing

			End If


		Catch e1 As Exception
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Exit Sub
		End Try


	End Sub

	' **************************************************************************************************************
	' SUB: RefreshToolStripMenuItem_Click
	' **************************************************************************************************************
	Private Sub RefreshToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshToolStripMenuItem.Click

		Try
			' Rebuilds the tree through clsCommon with the current query mode and hidden-table
			' setting.
			Me.clsCommon.RefreshTreeNEW()

		Catch e1 As Exception
			MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Datalink SQL")
			Exit Sub
		End Try

	End Sub

	' **************************************************************************************************************
	' SUB: FindToolStripMenuItem_Click
	' **************************************************************************************************************
	Private Sub FindToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FindToolStripMenuItem.Click
		' The search itself runs in clsCommon.
		Me.clsCommon.FindTextNEW()
	End Sub

	' **************************************************************************************************************
	' SUB: UCFentenoListNew_Load
	' **************************************************************************************************************
	Private Sub UCFentenoListNew_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

	End Sub


	' **************************************************************************************************************
	' SUB: mnuViewQModeAll_Click
	' **************************************************************************************************************
	Private Sub mnuViewQModeAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewQModeAll.Click

		' **************************************************************************************************************
		' NOTES:   set pQueryModeto IS_PROMPT and pShowHiddenTables = False to display Query Mode w/ Show Hidden Tables menu backcolor as a toggle                                     
		' **************************************************************************************************************

		Me.clsCommon.pQueryMode = Me.clsCommon.pQType.IS_PROMPT
		' All resets the hidden-table flag so that the prompt mode shows the plain list; the
		' include-hidden item turns the same flag on.
		Me.clsCommon.pShowHiddenTables = False

		' These handlers only change the shared state and rebuild; the check marks are set by
		' UpdateQModeDropDownList when clsCommon raises QueryModeTypeChange.
		Me.clsCommon.RefreshTreeNEW()
	End Sub

	' **************************************************************************************************************
	' SUB: mnuViewQModeSummLink_Click
	' **************************************************************************************************************
	Private Sub mnuViewQModeSummLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewQModeSummLink.Click
		' **************************************************************************************************************
		' NOTES:   set pQueryModeto IS_SUMMARY_LINK to display Query Mode w/ Show Hidden Tables menu backcolor as a toggle                                     
		' **************************************************************************************************************

		Me.clsCommon.pQueryMode = Me.clsCommon.pQType.IS_SUMMARY_LINK

		' Rebuilds the tree so that it shows only what the summary link mode allows.
		Me.clsCommon.RefreshTreeNEW()
	End Sub


	' **************************************************************************************************************
	' SUB: mnuViewQModeSummRpt_Click
	' **************************************************************************************************************
	Private Sub mnuViewQModeSummRpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewQModeSummRpt.Click

		' Summary report mode, applied to the tree by the refresh that follows.
		Me.clsCommon.pQueryMode = Me.clsCommon.pQType.IS_SUMMARY_REPORT

		Me.clsCommon.RefreshTreeNEW()
	End Sub

	' **************************************************************************************************************
	' SUB: mnuViewQModeDataLink_Click
	' **************************************************************************************************************
	Private Sub mnuViewQModeDataLink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewQModeDataLink.Click

		' Data link mode, applied to the tree by the refresh that follows.
		Me.clsCommon.pQueryMode = Me.clsCommon.pQType.IS_DATA_LINK

		Me.clsCommon.RefreshTreeNEW()
	End Sub

	' **************************************************************************************************************
	' SUB: mnuViewQModeDetRpt_Click
	' **************************************************************************************************************
	Private Sub mnuViewQModeDetRpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewQModeDetRpt.Click

		' Detail report mode, applied to the tree by the refresh that follows.
		Me.clsCommon.pQueryMode = Me.clsCommon.pQType.IS_DETAIL_REPORT

		Me.clsCommon.RefreshTreeNEW()
	End Sub

	' **************************************************************************************************************
	' SUB: mnuViewQModeTask_Click
	' **************************************************************************************************************
	Private Sub mnuViewQModeTask_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewQModeTask.Click

		' Task mode, applied to the tree by the refresh that follows.
		Me.clsCommon.pQueryMode = Me.clsCommon.pQType.IS_TASK

		Me.clsCommon.RefreshTreeNEW()
	End Sub

	' **************************************************************************************************************
	' SUB: mnuViewQModeIncHidTables_Click
	' **************************************************************************************************************
	Private Sub mnuViewQModeIncHidTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuViewQModeIncHidTables.Click
		' **************************************************************************************************************
		' NOTES:   set pQueryModeto IS_PROMPT to display Query Mode w/ Show Hidden Tables menu backcolor as a toggle                                     
		' **************************************************************************************************************

		Me.clsCommon.pQueryMode = Me.clsCommon.pQType.IS_PROMPT

		' Each click flips the hidden-table flag while staying in prompt mode, so two clicks
		' return to the plain prompt view.
		If Me.clsCommon.pShowHiddenTables Then
			Me.clsCommon.pShowHiddenTables = False
		Else
			Me.clsCommon.pShowHiddenTables = True
		End If

		' The rebuild applies the new flag together with the prompt mode.
		Me.clsCommon.RefreshTreeNEW()
	End Sub

	' **************************************************************************************************************
	' SUB: ClearAllQueryModeCheck
	' **************************************************************************************************************
	Private Sub ClearAllQueryModeCheck()
		' **************************************************************************************************************
		' NOTES:   we are using the backcolor of query mode menu container to show that we are in a filtered
		' mode not in the default (all)                                     
		' **************************************************************************************************************

		Me.mnuViewQModeTask.Checked = False
		' Every query mode item is unchecked first, so at most one of them is checked after
		' UpdateQModeDropDownList runs.
		Me.mnuViewQModeSummRpt.Checked = False
		Me.mnuViewQModeSummLink.Checked = False
		Me.mnuViewQModeIncHidTables.Checked = False
		Me.mnuViewQModeDetRpt.Checked = False
		Me.mnuViewQModeDataLink.Checked = False
		Me.mnuViewQModeAll.Checked = False

	End Sub

	' **************************************************************************************************************
	' SUB: UpdateQModeDropDownList
	' **************************************************************************************************************
	Public Sub UpdateQModeDropDownList() Handles clsCommonEvents.QueryModeTypeChange

		' Clearing first means a query mode matching none of the cases below leaves every item
		' unchecked.
		Me.ClearAllQueryModeCheck()

		' The cases read the enum members through the pQueryMode instance, comparing the current
		' mode with each named value.
		Select Case Me.clsCommon.pQueryMode
			Case Me.clsCommon.pQueryMode.IS_PROMPT
				' Prompt mode covers two menu items, told apart by the hidden-table flag: include
				' hidden tables when it is set, All when it is not.
				If Me.clsCommon.pShowHiddenTables Then
					Me.mnuViewQModeIncHidTables.Checked = True
				Else
					Me.mnuViewQModeAll.Checked = True
				End If

			Case Me.clsCommon.pQueryMode.IS_DATA_LINK
				Me.mnuViewQModeDataLink.Checked = True
				Me.clsCommon.pShowHiddenTables = False   ' reset value when changing mode

			Case Me.clsCommon.pQueryMode.IS_DETAIL_REPORT
				Me.mnuViewQModeDetRpt.Checked = True
				Me.clsCommon.pShowHiddenTables = False   ' reset value when changing mode

			Case Me.clsCommon.pQueryMode.IS_SUMMARY_LINK
				Me.mnuViewQModeSummLink.Checked = True
				Me.clsCommon.pShowHiddenTables = False   ' reset value when changing mode

			Case Me.clsCommon.pQueryMode.IS_SUMMARY_REPORT
				Me.mnuViewQModeSummRpt.Checked = True
				Me.clsCommon.pShowHiddenTables = False   ' reset value when changing mode

			Case Me.clsCommon.pQueryMode.IS_TASK
				Me.mnuViewQModeTask.Checked = True
				Me.clsCommon.pShowHiddenTables = False   ' reset value when changing mode

		End Select

	End Sub

	' **************************************************************************************************************
	' SUB: viewClassicQuery_Click
	' **************************************************************************************************************
	Private Sub viewClassicQuery_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles viewClassicQuery.Click

		' The classic query view is started by clsCommon; this item is visible only after a
		' Ctrl+Alt right click on a node.
		Me.clsCommon.StartClassicQueryView()

	End Sub

	' **************************************************************************************************************
	' SUB: HideCodePath_Click
	' **************************************************************************************************************
	'
	Private Sub HideCodePath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideCodePath.Click

		Try
			' Toggles the check and the shared flag together; the flag is assigned before
			' ChangeTreeCodePath runs, so that call sees the new value.
			If Me.HideCodePath.Checked = False Then
				Me.HideCodePath.Checked = True
				Me.clsCommon.pHideCodePath = True
				Me.clsCommon.ChangeTreeCodePath()
			Else
				Me.HideCodePath.Checked = False
				Me.clsCommon.pHideCodePath = False
				Me.clsCommon.ChangeTreeCodePath()
			End If

			' Notifies the rest of the program through clsCommon; any exception in this handler is
			' caught with no message shown.
			Me.clsCommon.HideCodePathChangeEvent()

		Catch ex As Exception


		End Try

	End Sub

	' **************************************************************************************************************
	' SUB: UpdateHideCodePath
	' **************************************************************************************************************
	'
	Public Sub UpdateHideCodePath() Handles clsCommonEvents.CodePathChange

		' Sets the menu check from the shared flag whenever clsCommon raises CodePathChange, so a
		' change made elsewhere shows here too.
		If Me.clsCommon.pHideCodePath = False Then
			Me.HideCodePath.Checked = False
		Else
			Me.HideCodePath.Checked = True
		End If

	End Sub

End Class
