Namespace Sample1
''' <summary>
''' The form's handlers build a query, call the shared proxy in mdSample with the shared session ID,
''' and show the answer in trTables.
''' </summary>
Public Class wnSample2

    ''' <summary>
    ''' Fills the tree with every table for the current business unit, flat or nested depending on
    ''' the lookup category.
    ''' </summary>
    Private Sub cmShowTables_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowTables.Click
        Dim Query As New Agora.WS.csDtoQueryItem
        Dim Rpt As Agora.WS.csDtoQueryFeedBackList
        Dim Lookup As Agora.WS.csDtoLookup = Nothing
        Dim FixedList As Agora.WS.csDtoLookupFixedList
        Dim HierarchyList As Agora.WS.csDtoLookupHierarchyList
        ' Holds the latest node added at each depth.
        Dim Node(20) As TreeNode
        Dim Name As String
        Dim i, n As Integer

        ' The tree is cleared before the Try, so it stays empty if the call fails.
        Me.trTables.Nodes.Clear()
        Try
            'SS4 returns a list of all tables in the system.
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS4"
            ' Filters DbC on the current business unit and leaves the upper bound empty.
            mdSample.FilterAdd(Query, "DbC", mdSample.BusinessUnit, "")

            ' Lookup starts as Nothing. If the call leaves it unset, reading Category below throws
            ' and the Catch shows the error.
            Rpt = mdSample.Fenteno.TableLookupGet(mdSample.SessionID, Query, Lookup)
            ' Any feedback item counts as failure. Every message is shown, and no nodes are added.
            If Not Rpt.Item Is Nothing Then
                For i = 0 To Rpt.Item.Length - 1
                    MsgBox(Rpt.Item(i).UserMessage & vbLf & Rpt.Item(i).DeveloperMessage)
                Next
            Else
                ' A category other than the three listed adds nothing, so the tree stays empty.
                Select Case Lookup.Category
                    Case Agora.WS.LS_LOOKUP_CATEGORY.IS_FIXED_LIST
                        FixedList = CType(Lookup.Details, Agora.WS.csDtoLookupFixedList)
                        ' If Item is Nothing, UBound throws and the Catch reports it.
                        For i = 0 To UBound(FixedList.Item)
                            ' Each fixed entry becomes a root node labelled "Value(0) / Value(1)".
                            Node(0) = Me.trTables.Nodes.Add(FixedList.Item(i).Value(0) & " / " & FixedList.Item(i).Value(1))
                            Node(0).Tag = FixedList.Item(i).FilterCode
                        Next

                    Case Agora.WS.LS_LOOKUP_CATEGORY.IS_FIXED_HIERARCHY, Agora.WS.LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY
                        HierarchyList = CType(Lookup.Details, Agora.WS.csDtoLookupHierarchyList)
                        For i = 0 To UBound(HierarchyList.Item)
                            With HierarchyList.Item(i)
                                ' Depth indexes Node, which has 21 slots, so it must lie between 0
                                ' and 20.
                                n = .Depth
                                ' A header-only item shows only Value(1).
                                If .Category = Agora.WS.LS_LOOKUP_HIERARCHY_ITEM_CATEGORY.IS_HEADER_ONLY Then
                                    Name = .Value(1)
                                Else
                                    Name = .Value(0) & " / " & .Value(1)
                                End If
                                ' A child hangs under the latest node one level up.
                                If n = 0 Then
                                    Node(n) = Me.trTables.Nodes.Add(Name)
                                Else
                                    ' The parent slot must already be filled. For example, depths
                                    ' 0, 1, 2, 1 for items A, B, C, D give A→B→C, with D under A.
                                    ' A first item with depth 1 would hit an empty slot and throw.
                                    Node(n) = Node(n - 1).Nodes.Add(Name)
                                End If
                                ' The filter code rides on the node's Tag, so it can be read back
                                ' from a selected node.
                                Node(n).Tag = .FilterCode
                            End With
                        Next
                End Select
            End If
        Catch ex As Exception
            ' Any failure, including a null response, shows one warning box.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the tree with one node per field and permission of the LA table.
    ''' </summary>
    Private Sub cmTableDetailsGet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmTableDetailsGet.Click
        Dim Query As New Agora.WS.csDtoQueryItem
        Dim Rpt As Agora.WS.csDtoQueryFeedBackList
        ' Table starts as Nothing and is read below only after the call returns with no feedback
        ' items.
        Dim Table As Agora.WS.csDtoTableItem = Nothing
        Dim i As Integer

        Try
            'SS5 returns the full details on one table in the system.
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"
            Query.TableCode = "LA"
            mdSample.FilterAdd(Query, "DbC", mdSample.BusinessUnit, "")

            Rpt = mdSample.Fenteno.TableDetailsGet(mdSample.SessionID, Query, Table)
            If Not Rpt.Item Is Nothing Then
                For i = 0 To Rpt.Item.Length - 1
                    MsgBox(Rpt.Item(i).UserMessage & vbLf & Rpt.Item(i).DeveloperMessage)
                Next
            Else
                ' The tree is cleared only on success, so feedback or an exception leaves the
                ' previous contents in place.
                Me.trTables.Nodes.Clear()
                Me.trTables.Nodes.Add("CodeInternal = " & Table.CodeInternal)
                Me.trTables.Nodes.Add("CodeEndUser = " & Table.CodeEndUser)
                Me.trTables.Nodes.Add("Description = " & Table.Description)
                Me.trTables.Nodes.Add("DecriptionExtended = " & Table.DecriptionExtended)
                Me.trTables.Nodes.Add("FilterGroup = " & Table.FilterGroup)
                Me.trTables.Nodes.Add("SqlTableName = " & Table.SqlTableName)
                ' If Permissions is Nothing, this line throws after the six nodes above are
                ' already added, and the Catch reports it.
                Me.trTables.Nodes.Add("Permissions.SummaryLink = " & Table.Permissions.SummaryLink)
                Me.trTables.Nodes.Add("Permissions.SummaryReport = " & Table.Permissions.SummaryReport)
                Me.trTables.Nodes.Add("Permissions.DetailReport = " & Table.Permissions.DetailReport)
                Me.trTables.Nodes.Add("Permissions.DataLink = " & Table.Permissions.DataLink)
                Me.trTables.Nodes.Add("Permissions.Tasks = " & Table.Permissions.Tasks)
                Me.trTables.Nodes.Add("Permissions.AllowDelete = " & Table.Permissions.AllowDelete)
                Me.trTables.Nodes.Add("Permissions.AllowInsert = " & Table.Permissions.AllowInsert)
                Me.trTables.Nodes.Add("Permissions.AllowUpdate = " & Table.Permissions.AllowUpdate)
                Me.trTables.Nodes.Add("Permissions.Hidden = " & Table.Permissions.Hidden)
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub
End Class
End Namespace
