' Drives a Windows Forms form that fills the trSelection tree view with field items fetched
' through Fenteno and shows the selected field's attributes in lvDetails. Either button builds a
' new Query for the current BusinessUnit and stores it in the Query field, and the expand and
' select handlers later send that same Query back. For that reason, those handlers only work after
' a button click. cmShowTree loads the root items and DisplayTreeDetails turns them into nodes,
' with each node's Tag holding its CodePath. Join nodes get a ".." placeholder child, which
' BeforeExpand replaces with the branch fetched for that CodePath. Each service call returns a
' feedback list, and any items in it are shown as message boxes instead of data.
Imports Sample1.Agora.WS

Namespace Sample1
Public Class wnSample3
    ''' <summary>
    ''' The query shared by every handler; it is replaced on each button click and reused unchanged
    ''' when nodes are expanded or selected.
    ''' </summary>
    Private Query As csDtoQueryItem

    Private Sub cmShowTree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowTree.Click
        Dim TreeList As csDtoTreeList = Nothing
        Dim FeedBack As csDtoQueryFeedBackList
        Dim i As Integer

        ' Any exception, including a null TreeList or feedback object, is reported as type name,
        ' method name and message instead of escaping the event handler.
        Try
            '---------------------------------------------------------------------------------------------
            'Reset Control(s)
            '---------------------------------------------------------------------------------------------
            trSelection.Nodes.Clear()

            '---------------------------------------------------------------------------------------------
            'Set Query Object
            '---------------------------------------------------------------------------------------------
            Query = New csDtoQueryItem
            Query.QueryMode = LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"
            Query.FilterList = New csDtoQueryFilterList()
            ' Filter(0) declares a one-slot array because VB bounds give the upper index, so the
            ' filter list holds exactly one filter.
            Dim Filter(0) As csDtoQueryFilterItem : Query.FilterList.Item = Filter
            Query.FilterList.Item(0) = New csDtoQueryFilterItem
            Query.FilterList.Item(0).CodePath = "DbC"
            ReDim Query.FilterList.Item(0).Value(1)
            Query.FilterList.Item(0).Value(0) = BusinessUnit
            Query.TableCode = "LA"

            '---------------------------------------------------------------------------------------------
            'Get the root nodes for the know table
            '---------------------------------------------------------------------------------------------
            FeedBack = Fenteno.TreeListGet(SessionID, Query, TreeList)
            ' Read as (Item Is Nothing) = False: a non-empty feedback list means the call reported
            ' problems, so the tree is built only when no feedback items came back.
            If FeedBack.Item Is Nothing = False Then
                For i = 0 To FeedBack.Item.Length - 1
                    MsgBox(FeedBack.Item(i).UserMessage & vbLf & FeedBack.Item(i).DeveloperMessage)
                Next
            Else
                ' Passing Nothing as the branch makes DisplayTreeDetails add the returned items at
                ' the top level of trSelection.
                DisplayTreeDetails(TreeList, Nothing)
            End If


        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Loads a join node's children lazily, the first time it is expanded.
    ''' </summary>
    Private Sub trSelection_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trSelection.BeforeExpand
        Dim TreeList As csDtoTreeList = Nothing
        Dim FeedBack As csDtoQueryFeedBackList
        Dim Node As System.Windows.Forms.TreeNode = Nothing
        Dim i As Integer


        Node = Nothing

        Try
            Node = e.Node
            '---------------------------------------------------------------------------------------------
            'Check that we need to load more data into the tree
            '---------------------------------------------------------------------------------------------
            If Node.GetNodeCount(True) <> 1 Then Exit Sub
            ' Only the ".." placeholder added by DisplayTreeDetails or cmShowTreeRecursive_Click
            ' marks a branch that still needs loading.
            If Node.Nodes(0).Text <> ".." Then Exit Sub
            ' The node's Tag is the CodePath stored when the node was created, and it selects
            ' which branch the service returns within the current Query.
            FeedBack = Fenteno.TreeBranchListGet(SessionID, Query, Node.Tag.ToString, TreeList)
            ' When feedback comes back, the placeholder is kept, so a later expand retries the
            ' fetch.
            If FeedBack.Item Is Nothing = False Then
                '---------------------------------------------------------------------------------------------
                'Display the returned feedback(s) and get furhter details from within the feedback object
                '---------------------------------------------------------------------------------------------
                For i = 0 To FeedBack.Item.Length - 1
                    MsgBox(FeedBack.Item(i).UserMessage & vbLf & FeedBack.Item(i).DeveloperMessage)
                Next
            Else
                ' Removing the placeholder first means the count check at the top fails on later
                ' expands, so the branch is fetched only once.
                Node.Nodes(0).Remove()
                DisplayTreeDetails(TreeList, Node)
            End If

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Adds each tree item as a node under BranchNode, or at the root when BranchNode is Nothing.
    ''' Group start and end items nest the nodes between them under a group node. TreeNodeList works
    ''' as a parent stack, and TreeNodeList(GroupLevel) is always the current parent. Example: START
    ''' A, x, START B, y, END, z, END gives A holding x, B and z, with y under B.
    ''' </summary>
    Private Sub DisplayTreeDetails(ByRef TreeList As csDtoTreeList, ByRef BranchNode As System.Windows.Forms.TreeNode)
        Dim Node As System.Windows.Forms.TreeNode
        Dim Item As csDtoTreeItem
        ' The 20 is only an initial capacity; the list grows if groups nest deeper.
        Dim TreeNodeList As New List(Of System.Windows.Forms.TreeNode)(20)
        Dim GroupLevel As Integer

        GroupLevel = 0

        Try
            ' Slot 0 of the stack is the branch itself, so items outside any group go directly
            ' under it. It is pushed before the empty check, which keeps slot 0 set in every case.
            TreeNodeList.Add(BranchNode)
            If TreeList.Item Is Nothing Then Exit Sub
            For i As Integer = 0 To UBound(TreeList.Item)
                Item = TreeList.Item(i)
                Select Case Item.Category
                    Case LS_TREE_NODE_CATEGORY.IS_JOIN
                        ' A Nothing parent only occurs at level 0 for a root load, and then the
                        ' node goes to the tree view's top level.
                        If TreeNodeList(GroupLevel) Is Nothing Then
                            Node = trSelection.Nodes.Add(Item.Table.UserCode & " " & Item.Description)
                        Else
                            Node = TreeNodeList(GroupLevel).Nodes.Add(Item.Table.UserCode & " " & Item.Description)
                        End If
                        Node.Tag = Item.CodePath
                        ' The placeholder child makes the node expandable and is what BeforeExpand
                        ' looks for to fetch the join's fields.
                        Node = Node.Nodes.Add("..")

                    Case LS_TREE_NODE_CATEGORY.IS_JOIN_LOOKUP
                        If TreeNodeList(GroupLevel) Is Nothing Then
                            Node = trSelection.Nodes.Add(Item.Description)
                        Else
                            Node = TreeNodeList(GroupLevel).Nodes.Add(Item.Description)
                        End If
                        Node.ForeColor = Color.Brown
                        Node.Tag = Item.CodePath
                        Node = Node.Nodes.Add("..")

                    Case LS_TREE_NODE_CATEGORY.IS_GROUP_START
                        ' Entering a group: any stale deeper entries left from an earlier, closed
                        ' group are trimmed, so the new group node lands exactly at index
                        ' GroupLevel.
                        GroupLevel += 1
                        If TreeNodeList.Count > GroupLevel Then
                            TreeNodeList.RemoveRange(GroupLevel, TreeNodeList.Count - GroupLevel)
                        End If
                        ' The new group is attached under the parent one level up, or at the top
                        ' of the tree view when that parent is Nothing.
                        If TreeNodeList(GroupLevel - 1) Is Nothing Then
                            TreeNodeList.Add(trSelection.Nodes.Add(Item.Description))
                        Else
                            TreeNodeList.Add(TreeNodeList(GroupLevel - 1).Nodes.Add(Item.Description))
                        End If

                        ' Group nodes also carry a CodePath tag, so selecting them queries field
                        ' details just like a field node.
                        TreeNodeList(GroupLevel).Tag = Item.CodePath

                    Case LS_TREE_NODE_CATEGORY.IS_GROUP_END
                        ' Leaving a group only lowers the level; the popped entry stays in the
                        ' list until the next group start trims it.
                        GroupLevel -= 1
                        ' Extra END items are clamped at level 0 so indexing the stack never goes
                        ' negative, and the imbalance is reported.
                        If GroupLevel < 0 Then
                            GroupLevel = 0
                            MsgBox("Field Grouping stack is unbalanced")
                        End If

                    Case Else
                        If TreeNodeList(GroupLevel) Is Nothing Then
                            Node = trSelection.Nodes.Add(Item.Description)
                        Else
                            Node = TreeNodeList(GroupLevel).Nodes.Add(Item.Description)
                        End If

                        Node.Tag = Item.CodePath
                        ' Select Case True takes the first true case, so a field that is both a
                        ' measure and special is red, not blue. Hierarchy items turn green only
                        ' when neither flag is set.
                        Select Case True
                            Case Item.IsMeasure
                                Node.ForeColor = Color.Red
                            Case Item.IsSpecial
                                Node.ForeColor = Color.Blue
                            Case Item.Category = LS_TREE_NODE_CATEGORY.IS_HIERARCHY
                                Node.ForeColor = Color.Green
                        End Select
                End Select
                Item = Nothing
            Next

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Shows every attribute of the selected node's field as Name/Value rows.
    ''' </summary>
    Private Sub trSelection_AfterSelect(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trSelection.AfterSelect
        Dim i As Integer
        Dim FieldDetails As csDtoFieldItem = Nothing
        Dim Feedback As csDtoQueryFeedBackList
        Dim NItem As System.Windows.Forms.ListViewItem = Nothing


        Try

            '---------------------------------------------------------------------------------------------
            'Reset and prepare listview
            '---------------------------------------------------------------------------------------------
            lvDetails.Clear()
            ' Clear removes columns as well as items, so the Details view is set and the two
            ' columns are re-added on every selection.
            lvDetails.View = Windows.Forms.View.Details

            '---------------------------------------------------------------------------------------------
            'Get the apmms field object from AGORA
            'Check that the item was retieved and add all field attribure(s) to listview control
            '---------------------------------------------------------------------------------------------
            Feedback = Fenteno.QueryFieldDetailsGet(SessionID, Query, e.Node.Tag.ToString, FieldDetails)
            If Feedback.Item Is Nothing = False Then
                For i = 0 To Feedback.Item.Length - 1
                    MsgBox(Feedback.Item(i).UserMessage & vbLf & Feedback.Item(i).DeveloperMessage)
                Next
            Else
                '---------------------------------------------------------------------------------
                'Add column definition to ListView control
                '---------------------------------------------------------------------------------
                lvDetails.Columns.Add("Name", 300, HorizontalAlignment.Left)
                lvDetails.Columns.Add("Value", 300, HorizontalAlignment.Left)

                '---------------------------------------------------------------------------------
                'Populate ListView contol with all field attribute(s)
                '---------------------------------------------------------------------------------
                NItem = lvDetails.Items.Add("Product.Code")
                ' Each attribute becomes one row: the item text is the property path and its
                ' single sub-item fills the Value column.
                NItem.SubItems.Add(FieldDetails.Product.Code)

                NItem = lvDetails.Items.Add("Product.Description")
                NItem.SubItems.Add(FieldDetails.Product.Description)

                NItem = lvDetails.Items.Add("Table.Code")
                NItem.SubItems.Add(FieldDetails.Table.Code)

                NItem = lvDetails.Items.Add("Table.UserCode")
                NItem.SubItems.Add(FieldDetails.Table.UserCode)

                NItem = lvDetails.Items.Add("Table.Description")
                NItem.SubItems.Add(FieldDetails.Table.Description)

                NItem = lvDetails.Items.Add("CodePath")
                NItem.SubItems.Add(FieldDetails.CodePath)

                NItem = lvDetails.Items.Add("Description")
                ' Values that are not plain strings are shown through ToString, so enums and
                ' booleans appear as their names.
                NItem.SubItems.Add(FieldDetails.Description.ToString)

                NItem = lvDetails.Items.Add("DescriptionWithPath")
                NItem.SubItems.Add(FieldDetails.DescriptionWithPath.ToString)

                NItem = lvDetails.Items.Add("Comments")
                NItem.SubItems.Add(FieldDetails.Comments.ToString)

                NItem = lvDetails.Items.Add("Category")
                NItem.SubItems.Add(FieldDetails.Category.ToString)

                NItem = lvDetails.Items.Add("DataType")
                NItem.SubItems.Add(FieldDetails.DataType.ToString)

                NItem = lvDetails.Items.Add("Attributes.Depth")
                NItem.SubItems.Add(FieldDetails.Attributes.Depth.ToString)

                NItem = lvDetails.Items.Add("Attributes.IsMeasure")
                NItem.SubItems.Add(FieldDetails.Attributes.IsMeasure.ToString)

                NItem = lvDetails.Items.Add("Attributes.IsSpecial")
                NItem.SubItems.Add(FieldDetails.Attributes.IsSpecial.ToString)

                NItem = lvDetails.Items.Add("Attributes.MaxLength")
                NItem.SubItems.Add(FieldDetails.Attributes.MaxLength.ToString)

                NItem = lvDetails.Items.Add("Attributes.DecimalPlaces")
                NItem.SubItems.Add(FieldDetails.Attributes.DecimalPlaces.ToString)

                NItem = lvDetails.Items.Add("Attributes.LookupCategory")
                NItem.SubItems.Add(FieldDetails.Attributes.LookupCategory.ToString)

                NItem = lvDetails.Items.Add("Rules.IsHeader")
                NItem.SubItems.Add(FieldDetails.Rules.IsHeader.ToString)

                NItem = lvDetails.Items.Add("Rules.IsJoin")
                NItem.SubItems.Add(FieldDetails.Rules.IsJoin.ToString)

                NItem = lvDetails.Items.Add("Rules.IsJoinLookup")
                NItem.SubItems.Add(FieldDetails.Rules.IsJoinLookup.ToString)

                NItem = lvDetails.Items.Add("Rules.IsManadtoryFilter")
                NItem.SubItems.Add(FieldDetails.Rules.IsManadtoryFilter.ToString)

                NItem = lvDetails.Items.Add("Rules.FilterMode")
                NItem.SubItems.Add(FieldDetails.Rules.FilterMode.ToString)

                NItem = lvDetails.Items.Add("Rules.AllowALL")
                NItem.SubItems.Add(FieldDetails.Rules.AllowALL.ToString)

                NItem = lvDetails.Items.Add("Rules.AllowOutput")
                NItem.SubItems.Add(FieldDetails.Rules.AllowOutput.ToString)

                NItem = lvDetails.Items.Add("Rules.AllowMultipleFilters")
                NItem.SubItems.Add(FieldDetails.Rules.AllowMultipleFilters.ToString)

                NItem = lvDetails.Items.Add("Rules.AllowLikeSearches")
                NItem.SubItems.Add(FieldDetails.Rules.AllowLikeSearches.ToString)

                NItem = lvDetails.Items.Add("Rules.AllowComparisonOperators")
                NItem.SubItems.Add(FieldDetails.Rules.AllowComparisonOperators.ToString)

                NItem = lvDetails.Items.Add("Rules.AllowSegments")
                NItem.SubItems.Add(FieldDetails.Rules.AllowSegments.ToString)

                NItem = lvDetails.Items.Add("Rules.AllowHierarchies")
                NItem.SubItems.Add(FieldDetails.Rules.AllowHierarchies.ToString)

                NItem = lvDetails.Items.Add("Rules.Consolidation")
                NItem.SubItems.Add(FieldDetails.Rules.Consolidation.ToString)

                NItem = lvDetails.Items.Add("Rules.DependsOnTableModifierCodePath")
                NItem.SubItems.Add(FieldDetails.Rules.DependsOnTableModifierCodePath.ToString)
            End If

        Catch ex As Exception
            MsgBox(Me.GetType.FullName & "." & System.Reflection.MethodInfo.GetCurrentMethod.Name & vbLf & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Fetches the whole tree in one call instead of loading it branch by branch, but lists every
    ''' returned item flat at the top level of trSelection.
    ''' </summary>
    Private Sub cmShowTreeRecursive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowTreeRecursive.Click
        Dim TreeList As csDtoTreeRecursiveList = Nothing
        Dim FeedBack As csDtoQueryFeedBackList
        Dim Node As System.Windows.Forms.TreeNode
        Dim i As Integer

        Try
            '---------------------------------------------------------------------------------------------
            'Reset Control(s)
            '---------------------------------------------------------------------------------------------
            trSelection.Nodes.Clear()

            '---------------------------------------------------------------------------------------------
            'Set Query Object
            '---------------------------------------------------------------------------------------------
            Query = New csDtoQueryItem
            Query.QueryMode = LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"
            Query.FilterList = New csDtoQueryFilterList()
            Dim Filter(0) As csDtoQueryFilterItem : Query.FilterList.Item = Filter
            Query.FilterList.Item(0) = New csDtoQueryFilterItem
            Query.FilterList.Item(0).CodePath = "DbC"
            ReDim Query.FilterList.Item(0).Value(1)
            Query.FilterList.Item(0).Value(0) = BusinessUnit
            Query.TableCode = "LA"

            '---------------------------------------------------------------------------------------------
            'Get the whole tree for the know table
            '---------------------------------------------------------------------------------------------
            FeedBack = Fenteno.TreeRecursiveGet(SessionID, Query, TreeList, 0)
            If FeedBack.Item Is Nothing = False Then
                For i = 0 To FeedBack.Item.Length - 1
                    MsgBox(FeedBack.Item(i).UserMessage & vbLf & FeedBack.Item(i).DeveloperMessage)
                Next
                ' Unlike cmShowTree_Click, this returns early on feedback, so TreeList is only
                ' read after a call without feedback items.
                Exit Sub
            End If
            ' Reports the NodeCount returned by the service before any nodes are added.
            MsgBox("Node Count =" & TreeList.NodeCount)
            '---------------------------------------------------------------------------------------------
            'Iterate through the tree collection and populate the node branches bases on the fields 
            'category
            '---------------------------------------------------------------------------------------------
            For i = 0 To UBound(TreeList.Item)
                '------------------------------------------------------------------------------------------
                ' Set local row variable to current tree item, and determine the correct node type 
                ' based on the category property
                '------------------------------------------------------------------------------------------
                With TreeList.Item(i)
                    Select Case .Category
                        Case LS_TREE_NODE_CATEGORY.IS_JOIN
                            ' Join nodes here use only the description, without the table user
                            ' code that DisplayTreeDetails prefixes. They still get a placeholder,
                            ' so expanding them loads their branch lazily.
                            Node = trSelection.Nodes.Add(.Description)
                            Node.Tag = .CodePath
                            Node = Node.Nodes.Add("..")

                        Case Else
                            Node = trSelection.Nodes.Add(.Description)
                            Node.Tag = .CodePath

                            '---------------------------------------------------------------------------------
                            'If the node type is not a JOIN object determin and set the the node forecolor
                            '---------------------------------------------------------------------------------
                            Select Case True
                                ' Same precedence as in DisplayTreeDetails, measure before
                                ' special, but hierarchy items get no colour here.
                                Case .IsMeasure
                                    Node.ForeColor = Color.Red
                                Case .IsSpecial
                                    Node.ForeColor = Color.Blue
                            End Select
                    End Select
                End With
            Next
        Catch ex As Exception
            ' This handler reports only the exception message, without the type and method name
            ' that the other handlers add.
            MsgBox(ex.Message)
        End Try
    End Sub

End Class
End Namespace
