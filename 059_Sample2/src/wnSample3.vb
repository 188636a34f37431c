Imports Agora.Engine

Namespace Sample2
Partial Public Class wnSample3

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Shared by the branch loads and field lookups below, so they use the same product, element
    ''' and filter as the tree that is shown. It is only set by the Show button.
    ''' </summary>
    Dim Query As csDtoQueryItem


    Private Sub cmShowTree_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmShowTree.Click
        Dim TreeList As csDtoTreeList
        Dim MsgList As csDtoQueryFeedBackList
        Dim FeedbackCount As Int16

        Try
            TreeList = Nothing
            trSelection.Nodes.Clear()


            '==============================================================================================

            '   Create a query and set it to have a Query Mode of SELECTION Which returns the lot !
            '       The Product is SS5
            '       the element is LA

            Query = New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5", "LA")

            '   Set a Filter to only Include the BusinessUnit Structure which is the only one which has any hierarchies

            Query.FilterList.Add("DbC", BusinessUnit)

            '   Use Agora Functionality to list the Structure.  As in Sample 2 but with a SELECTION Mode Set on the query
            ' will use the Tree selector which seems tol have much more Code, This is probably just as effective !

            MsgList = oAgora.Fenteno.Tree.ListGet(Query, TreeList)

            '==============================================================================================

            If Not MsgList.Item Is Nothing Then
                ' Any feedback means the call failed, so the tree list is not used and each
                ' message is shown instead.
                For FeedbackCount = 0 To MsgList.Item.Length - 1
                    MsgBox(MsgList.Item(FeedbackCount).UserMessage & vbLf & MsgList.Item(FeedbackCount).DeveloperMessage)
                Next
            Else
                ' The TreeView itself is passed as the branch, so the top-level items become root
                ' nodes.
                DisplayTreeDetails(TreeList, trSelection)
            End If

        Catch exProcessing As Exception

            ' The error source is built as the full type name plus the method name, so each
            ' handler reports where it failed.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, exProcessing.Message)

        End Try

    End Sub

    ''' <summary>
    ''' A node still waiting to load has exactly one child, whose text is "..". Once it has loaded,
    ''' that test fails, so the branch is fetched only once.
    ''' </summary>
    Private Sub trSelection_BeforeExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trSelection.BeforeExpand
        Dim Node As TreeNode
        Dim TreeList As csDtoTreeList
        Dim MsgList As csDtoQueryFeedBackList
        Dim FeedbackCount As Int16
        Try
            ' Output argument that ListBranchGet fills in for this branch only.
            TreeList = Nothing



            '   Check for Lazy Loading

            '   Get the current Tree Node

            Node = e.Node


            '   Has it only got one Sub-node

            If Node.GetNodeCount(True) = 1 Then

                '   Look to see if it the Special String, showing that it contains a LazyLoad

                If Node.Nodes(0).Text = ".." Then


                    '==============================================================================================

                    '   To 'Lazy Load' you create a new list to get just the minimum extra information

                    MsgList = oAgora.Fenteno.Tree.ListBranchGet(Query, Node.Tag, TreeList)

                    '==============================================================================================

                    If Not MsgList.Item Is Nothing Then
                        ' As in the button handler, feedback replaces the branch data, and nothing
                        ' is added.
                        For FeedbackCount = 0 To MsgList.Item.Length - 1
                            MsgBox(MsgList.Item(FeedbackCount).UserMessage & vbLf & MsgList.Item(FeedbackCount).DeveloperMessage)
                        Next
                    Else

                        'Remove the Dummy Node
                        Node.Nodes(0).Remove()

                        ' The dummy is already gone, so the loaded items are its only children. If
                        ' the call returns feedback instead, the dummy stays and the next expand
                        ' tries again.
                        DisplayTreeDetails(TreeList, Node)

                    End If
                End If
            End If

        Catch exProcessing As Exception

            ' Errors here are reported and the expand goes ahead, leaving whatever children the
            ' node had at that point.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, exProcessing.Message)

        End Try
    End Sub

    ''' <summary>
    ''' Turns the flat item list into child nodes of BranchNode. BranchNode is late bound, so it can
    ''' be the TreeView or a TreeNode, because both expose Nodes. Groupings arrive as bracketing
    ''' FIELD_GROUPING and FIELD_GROUPING_END items rather than as nested lists.
    ''' </summary>
    Private Sub DisplayTreeDetails(ByRef TreeList As csDtoTreeList, ByRef BranchNode As Object)
        ' Slot 0 holds the branch being filled, and slots 1 to 9 hold open field groupings. A
        ' tenth nested grouping raises an index error, which the handler below reports, and the
        ' rest of the list is not added.
        Dim NodeRef(9) As Object
        Dim LastNode As Int16
        Dim NodeCategory As Agora.Engine.csDtoTree.LS_TREE_NODE_CATEGORY
        Dim Node As TreeNode
        Dim ListCount As Integer
        Dim ListItem As csDtoTreeItem

        Try

            LastNode = 0

            ' An empty result adds nothing. During a lazy load the dummy has already been removed,
            ' so the node is left with no children.
            If TreeList.Item Is Nothing Then
                Exit Sub
            End If

            NodeRef(0) = BranchNode

            ' The item order matters: grouping starts and ends must bracket their fields for the
            ' nesting to come out right.
            For ListCount = 0 To UBound(TreeList.Item)
                ListItem = TreeList.Item(ListCount)

                ' Decides whether the item opens or closes a grouping, is a table to load later,
                ' or is a leaf.
                NodeCategory = ListItem.Category

                ' ===============================================================================

                '   TREE OF ALL STRUCTURE INFORMATION

                Select Case NodeCategory

                    Case Is = csDtoTree.LS_TREE_NODE_CATEGORY.LS_TREE_NODE_CATEGORY_TABLE

                        ' The Tag carries the CodePath that the branch load and the field detail
                        ' lookup are keyed on. The ".." child gives the plus sign and marks the
                        ' node for loading on its first expand.
                        Node = NodeRef(LastNode).Nodes.Add(ListItem.Table.UserCode & " " & ListItem.Description)
                        Node.Tag = ListItem.CodePath
                        'Add a Dummy node to show that it has a child so that the plus sign is displayed

                        Node = Node.Nodes.Add("..")

                    Case Is = csDtoTree.LS_TREE_NODE_CATEGORY.IS_JOIN

                        ' Same lazy-load marker as a data table, but the text has no table code,
                        ' and brown marks it as virtual.
                        Node = NodeRef(LastNode).Nodes.Add(ListItem.Description)
                        Node.ForeColor = Drawing.Color.Brown
                        Node.Tag = ListItem.CodePath

                        'Add a Dummy node to show that it has a child so that the plus sign is displayed

                        Node = Node.Nodes.Add("..")

                    Case Is = csDtoTree.LS_TREE_NODE_CATEGORY.IS_GROUP_START

                        ' Items that follow go under this grouping until its matching end item.
                        LastNode = LastNode + 1

                        NodeRef(LastNode) = NodeRef(LastNode - 1).Nodes.Add(ListItem.Description)
                        NodeRef(LastNode).Tag = ListItem.CodePath

                    Case Is = csDtoTree.LS_TREE_NODE_CATEGORY.IS_GROUP_END

                        ' A grouping end closes the innermost open grouping. An extra end resets
                        ' to the branch level, reports the error and carries on with the remaining
                        ' items.
                        LastNode = LastNode - 1

                        ' Will happen on an Unbalanced Product Structure.

                        If LastNode < 0 Then

                            '   In error condition, minor, What Product is it ??

                            LastNode = 0

                            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, "Field Grouping stack is unbalanced")

                        End If

                    Case Else

                        ' Every other category becomes a leaf under the innermost open grouping,
                        ' or under the branch when none is open.
                        Node = NodeRef(LastNode).Nodes.Add(ListItem.Description)

                        ' ===============================================================================

                        ' CodePath Only in selection Lists

                        Node.Tag = ListItem.CodePath

                        ' ===============================================================================
                        ' HERE WE SHOW BRANCH AND FIELD DETAILS

                        Select Case True

                            ' Show Measures in Red

                            Case Is = ListItem.IsMeasure
                                ' Select Case True takes only the first test that matches. A
                                ' measure that is also special, or is a link reference, shows red,
                                ' and a special link reference shows blue.
                                Node.ForeColor = Drawing.Color.Red

                                ' SHOW SPECIAL in Blue

                            Case Is = ListItem.IsSpecial
                                Node.ForeColor = Drawing.Color.Blue

                                ' Show Duplicated fields in green

                            Case Is = ListItem.Category = csDtoTree.LS_TREE_NODE_CATEGORY.IS_HIERARCHY
                                ' IS_HIERARCHY has no case of its own above, so it reaches this
                                ' branch. Here it only gets a colour.
                                Node.ForeColor = Drawing.Color.Green

                        End Select

                End Select

                ' ===============================================================================
            Next
        Catch exProcessing As Exception

            ' Errors end this pass, but nodes already added stay in the tree.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, exProcessing.Message)

        End Try
    End Sub


    Private Sub trSelection_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trSelection.AfterSelect
        Dim ExplodedFieldDescription As csDtoFieldItem
        Dim MsgList As csDtoQueryFeedBackList
        Dim FeedbackCount As Integer
        Dim TreeViewItem As System.Windows.Forms.ListViewItem
        ' Exploding a Fielditem Create an item of a particualr format.  This is usefull in
        ' Many cirumstances if you pass an object of this type on to another object
        ' As the object dosent nee to find out what this is talking about as it knows from this class structur

        Try
            ' Output argument that the call fills in. It is cleared first so that a value from an
            ' earlier selection is never shown.
            ExplodedFieldDescription = Nothing

            ' Clear removes the columns as well as the items, so the columns are added again on
            ' every selection.
            lvResults.Clear()
            lvResults.View = View.Details

            '==============================================================================================

            '   Rather than get the whole field details just the ones for the selected treviewnode

            MsgList = oAgora.Fenteno.Query.FieldDetailsGet(Query, e.Node.Tag, ExplodedFieldDescription)

            '==============================================================================================

            If Not MsgList.Item Is Nothing Then
                ' On feedback the list stays empty, with no columns, because Clear has already
                ' run.
                For FeedbackCount = 0 To MsgList.Item.Length - 1
                    MsgBox(MsgList.Item(FeedbackCount).UserMessage & vbLf & MsgList.Item(FeedbackCount).DeveloperMessage)
                Next
            Else

                ' Two fixed columns: each attribute becomes one row, with its name first and its
                ' value as a sub-item.
                lvResults.Columns.Add("Name", 300, HorizontalAlignment.Left)
                lvResults.Columns.Add("Value", 300, HorizontalAlignment.Left)
                'The product details
                TreeViewItem = lvResults.Items.Add("Product.Code")
                ' These rows expect Product, Table, Attributes and Rules to be filled when there
                ' is no feedback. If one is Nothing, the exception stops the listing at that row,
                ' and the rows already added stay.
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Product.Code)
                TreeViewItem = lvResults.Items.Add("Product.Description")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Product.Description)
                'Which table is this attribure attached to ?
                TreeViewItem = lvResults.Items.Add("Table.Code")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Table.Code)
                TreeViewItem = lvResults.Items.Add("Table.UserCode")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Table.UserCode)
                TreeViewItem = lvResults.Items.Add("Table.Description")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Table.Description)
                ' Geerally used in Debugging, the fullyt qualified unique name
                TreeViewItem = lvResults.Items.Add("CodePath")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.CodePath)
                ' A combination of the field description and the description of the parent table or SubTable
                TreeViewItem = lvResults.Items.Add("Description")
                ' ToString on Description, DescriptionWithPath and Comments raises the same way if
                ' the value is Nothing.
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Description.ToString)
                ' As above but with a fully Qualified table path
                TreeViewItem = lvResults.Items.Add("DescriptionWithPath")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.DescriptionWithPath.ToString)
                ' Additional coments inputted when the users language was created.  Only required when
                ' The description dosent give enough information
                TreeViewItem = lvResults.Items.Add("Comments")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Comments.ToString)
                ' Category determines what is in the structure.  In this case the DATA_ITEM
                TreeViewItem = lvResults.Items.Add("Category")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Category.ToString)
                TreeViewItem = lvResults.Items.Add("DataType")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.DataType.ToString)
                ' The depth to which this item is nested.  It is created as a result of information
                ' Particularly from the sub table
                TreeViewItem = lvResults.Items.Add("Attributes.Depth")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Attributes.Depth.ToString)
                ' Is it a measure which can be Aggregated.  If this is set true then it can be
                ' Used on the output or when allowing a user to choose wich fields to output
                ' Architecturally if the product is built sensibly, the client should just tell the engine
                ' to use the field description Value, and the Engine will file out and output the descriprtion
                ' of this field ( descriptions can be changed in client language groups)
                TreeViewItem = lvResults.Items.Add("Attributes.IsMeasure")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Attributes.IsMeasure.ToString)
                ' If IsSpecial is set to true then the fiueld is going to need soem special attention.
                ' Generally a client would treat this field differently but possible adisplaying the
                ' description underlinied
                TreeViewItem = lvResults.Items.Add("Attributes.IsSpecial")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Attributes.IsSpecial.ToString)
                ' Field size, Outputing a field may require this value to be any size or truncate to an
                ' Excel limit.  If it is imported then OUtlying data should be truncated to this length
                TreeViewItem = lvResults.Items.Add("Attributes.MaxLength")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Attributes.MaxLength.ToString)
                ' A decimal Field
                TreeViewItem = lvResults.Items.Add("Attributes.DecimalPlaces")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Attributes.DecimalPlaces.ToString)
                ' The category of data shwon in this field ( reference user defined, created by external processes )
                ' The clientyu can decide awat to do with a field based on this
                TreeViewItem = lvResults.Items.Add("Attributes.LookupCategory")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Attributes.LookupCategory.ToString)
                ' Is the Header field of the table so can be used on its own to join the table to other
                ' Tables
                TreeViewItem = lvResults.Items.Add("Rules.IsHeader")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.IsHeader.ToString)
                ' HEre it is a link to some other table
                TreeViewItem = lvResults.Items.Add("Rules.IsJoin")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.IsJoin.ToString)
                '   In this instane the join is to a lookup item, a field that would represent the description
                '   of the key field.  ( In a currency chart of accounts a currency code is the Lookup, the Join is
                '   the currency code with a value of USD, the lookup field would be the longer discription such as US Dollar
                TreeViewItem = lvResults.Items.Add("Rules.IsJoinLookup")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.IsJoinLookup.ToString)
                '   In many tables, a mnadtory filtersetting has been set to force a client to select this value
                '   before continuing,
                TreeViewItem = lvResults.Items.Add("Rules.IsManadtoryFilter")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.IsManadtoryFilter.ToString)
                '   Can a user fiter as below an Equals For a value, an equals for a Lookup or Join
                '   or a Range.  At the moment only the RANGE option has been set
                TreeViewItem = lvResults.Items.Add("Rules.FilterMode")
                ' The value is shown as it comes back, as the enum name through ToString.
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.FilterMode.ToString)

                '   In the web client it is now possible to add all fields in a table to a query for sorting
                '   A problem was found in that a field can be a duplicate, and exist twice in the same table.  In this case
                '   A decision was made to set the Allow All filter to false as it exists elsewhere
                '   If allowALL Outout is not set as true, then you cannot select all outputs.
                TreeViewItem = lvResults.Items.Add("Rules.AllowALL")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.AllowALL.ToString)

                TreeViewItem = lvResults.Items.Add("Rules.AllowOutput")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.AllowOutput.ToString)
                ' Can we Add, Greater Smaller filters for a range for example

                TreeViewItem = lvResults.Items.Add("Rules.AllowMultipleFilters")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.AllowMultipleFilters.ToString)

                ' Can we add a Like Filter, ie equal to anything that starts At, and anything that starts with G

                TreeViewItem = lvResults.Items.Add("Rules.AllowLikeSearches")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.AllowLikeSearches.ToString)

                ' Can we add a Comparsion such as greaterthan

                TreeViewItem = lvResults.Items.Add("Rules.AllowComparisonOperators")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.AllowComparisonOperators.ToString)

                ' Segemnts, ie where any higher level segments must be selected

                TreeViewItem = lvResults.Items.Add("Rules.AllowSegments")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.AllowSegments.ToString)

                ' Heirarchies, this look ups do not have any hierarchies but we can see the Heirarchy
                ' Tree Merely by amending the Filter to the BUSINESS group rather than community trust.

                TreeViewItem = lvResults.Items.Add("Rules.AllowHierarchies")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.AllowHierarchies.ToString)

                ' Allow a field to be conslolidated if necessary.  For this fieldm only summing is available

                TreeViewItem = lvResults.Items.Add("Rules.Consolidation")
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.Consolidation.ToString)

                ' Are the available filters for this field dependent upon whether another table has
                ' been selected for the query ( CodePath

                TreeViewItem = lvResults.Items.Add("Rules.DependsOnTableModifierCodePath")
                ' Shows the CodePath of the table whose selection changes this field's filters.
                TreeViewItem.SubItems.Add(ExplodedFieldDescription.Rules.DependsOnTableModifierCodePath.ToString)

            End If

        Catch exProcessing As Exception
            ' A failure part way through leaves the rows already added in the list.
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, exProcessing.Message)
        End Try

    End Sub

End Class
End Namespace
