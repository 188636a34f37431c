Imports Agora.Engine
Imports Agora.CommonUI

Namespace Sample2
Public Class wnSample2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    ''' <summary>
    ''' Fills the tree with every table for the current business unit, flat or nested depending on
    ''' the lookup category.
    ''' </summary>
    Private Sub cmShowTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowTables.Click
        Dim i As Integer
        Dim n As Short
        Dim sName As String
        Dim oLookupListData As csDtoQueryFeedBackList
        Dim oLookupListFixed As csDtoLookupFixedList
        Dim oLookupListHierarchy As csDtoLookupHierarchyList
        ' Holds the latest node added at each depth, so depths 0 to 20 fit; a deeper item throws
        ' and ends up in the Catch below.
        Dim oNode(20) As TreeNode
        Dim oQueryItem As csDtoQueryItem
        Dim oLookup As New csDtoLookup

        ' Cleared before the query, so a failed lookup or an exception leaves an empty tree rather
        ' than the previous list.
        Me.trTables.Nodes.Clear()
        Try
            'SS4 returns a list of all tables in the system.
            oQueryItem = New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS4")
            oQueryItem.FilterList.Add("DbC", mdSample.BusinessUnit)

            ' The returned list only carries feedback; the table list itself is written into
            ' oLookup.
            oLookupListData = mdSample.oAgora.Fenteno.Table.LookupGet(oQueryItem, oLookup, False)
            'If there is an array of feedback items something didn't go should tell the user what the person
            'can do in order to solve the probmem. UserMessage tells the user what can be done, DeveloperMesssage
            'tells the programmer what is the root of the problem.
            If oLookupListData.Item IsNot Nothing Then
                For i = 0 To oLookupListData.Item.Length - 1
                    MsgBox(oLookupListData.Item(i).UserMessage & vbLf & oLookupListData.Item(i).DeveloperMessage)
                Next
            Else
                'Depending on the table, list of tables would show as either a lookup fixed list or a lookup hierarchy list
                Select Case oLookup.Category
                    Case csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_LIST
                        ' Details is read through the list type that matches Category; any other
                        ' category adds nothing.
                        oLookupListFixed = oLookup.Details
                        For i = 0 To UBound(oLookupListFixed.Item)
                            sName = oLookupListFixed.Item(i).Value(0) & " / " & oLookupListFixed.Item(i).Value(1)
                            oNode(0) = Me.trTables.Nodes.Add(sName)
                            oNode(0).Tag = oLookupListFixed.Item(i).FilterCode
                        Next

                    Case csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_HIERARCHY, csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY
                        oLookupListHierarchy = oLookup.Details
                        For i = 0 To UBound(oLookupListHierarchy.Item)
                            n = oLookupListHierarchy.Item(i).Depth
                            If oLookupListHierarchy.Item(i).Category = csDtoLookupHierarchyListItem.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY_SEPARATOR Then
                                ' Separator items show only their second value, with no " / "
                                ' join.
                                sName = oLookupListHierarchy.Item(i).Value(1)
                            Else
                                sName = oLookupListHierarchy.Item(i).Value(0) & " / " & oLookupListHierarchy.Item(i).Value(1)
                            End If
                            'Depending of the depth of the items tree branches are added. Where n is the 
                            'depth being read in for the list, oNode(n) = Me.trTables.Nodes.Add(sName) adds a 
                            'root node and oNode(n)=oNode(n-1).Nodes.Add(sName) adds a child at the next level
                            If oLookupListHierarchy.Item(i).Depth = 0 Then
                                oNode(n) = Me.trTables.Nodes.Add(sName)
                            Else
                                ' The parent is the most recent node one level up, so each item
                                ' must follow its parent and be at most one level deeper than the
                                ' item before it.
                                oNode(n) = oNode(n - 1).Nodes.Add(sName)
                            End If
                            'filter code contains information needed to get full table details. Keep it in the item's tag
                            oNode(n).Tag = oLookupListHierarchy.Item(i).FilterCode
                        Next i
                End Select
            End If
            'catches any unhandled exception
        Catch ex As Exception
            ' Only the message is shown, prefixed with the form's type name and handler, e.g.
            ' "Sample2.wnSample2.cmShowTables_Click".
            oAgora.Debug.ShowError(Me.GetType.FullName & ".cmShowTables_Click", ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the tree with one node per field and permission of a single table.
    ''' </summary>
    Private Sub cmTableDetailsGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmTableDetailsGet.Click
        Dim oTableitem As csDtoTableItem = Nothing
        Dim oQueryItem As csDtoQueryItem
        Dim aoFeedbackList As csDtoQueryFeedBackList
        Dim i As Short

        Try
            'SS5 returns the full details on one table in the system.
            oQueryItem = New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5", "LA")
            oQueryItem.FilterList.Add("DbC", mdSample.BusinessUnit, "")

            ' oTableitem stays Nothing until DetailsGet fills it, and it is only read when no
            ' feedback came back.
            aoFeedbackList = mdSample.oAgora.Fenteno.Table.DetailsGet(oQueryItem, oTableitem)
            'If there is an array of feedback items something didn't go should tell the user what the person
            'can do in order to solve the probmem. UserMessage tells the user what can be done, DeveloperMesssage
            'tells the programmer what is the root of the problem.
            If aoFeedbackList.Item IsNot Nothing Then
                For i = 0 To CShort(aoFeedbackList.Item.Length - 1)
                    MsgBox(aoFeedbackList.Item(i).UserMessage & vbLf & aoFeedbackList.Item(i).DeveloperMessage)
                Next
            Else
                ' Cleared only on success, so when feedback is shown the tree keeps what it showed
                ' before.
                Me.trTables.Nodes.Clear()
                Me.trTables.Nodes.Add("CodeInternal = " & oTableitem.CodeInternal)
                Me.trTables.Nodes.Add("CodeEndUser = " & oTableitem.CodeEndUser)
                Me.trTables.Nodes.Add("Description = " & oTableitem.Description)
                Me.trTables.Nodes.Add("DecriptionExtended = " & oTableitem.DecriptionExtended)
                Me.trTables.Nodes.Add("FilterGroup = " & oTableitem.FilterGroup)
                Me.trTables.Nodes.Add("SqlTableName = " & oTableitem.SqlTableName)
                Me.trTables.Nodes.Add("Permissions.SummaryLink = " & oTableitem.Permissions.SummaryLink)
                Me.trTables.Nodes.Add("Permissions.SummaryReport = " & oTableitem.Permissions.SummaryReport)
                Me.trTables.Nodes.Add("Permissions.DetailReport = " & oTableitem.Permissions.DetailReport)
                Me.trTables.Nodes.Add("Permissions.DataLink = " & oTableitem.Permissions.DataLink)
                Me.trTables.Nodes.Add("Permissions.Tasks = " & oTableitem.Permissions.Tasks)
                Me.trTables.Nodes.Add("Permissions.AllowDelete = " & oTableitem.Permissions.AllowDelete)
                Me.trTables.Nodes.Add("Permissions.AllowInsert = " & oTableitem.Permissions.AllowInsert)
                Me.trTables.Nodes.Add("Permissions.AllowUpdate = " & oTableitem.Permissions.AllowUpdate)
                Me.trTables.Nodes.Add("Permissions.Hidden = " & oTableitem.Permissions.Hidden)
            End If
            'catches any unhandled exception
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & ".cmTableDetailsGet_Click", ex.Message)
        End Try
    End Sub
End Class
End Namespace
