Option Explicit On 

Namespace Sample1
Public Class wnSample5

    Private Sub cmBusinessUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmBusinessUnits.Click
        Dim Query As New Agora.WS.csDtoQueryItem
        Dim Rpt As Agora.WS.csDtoQueryFeedBackList
        Dim Lookup As Agora.WS.csDtoLookup
        Dim i As Integer

        Lookup = Nothing
        Try
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"

            DisplayClear()
            ' Lookup starts as Nothing and is filled by the call, and DisplayLookup reads it.
            Rpt = mdSample.Fenteno.QueryFieldLookupGet(mdSample.SessionID, Query, "DbC", Lookup)
            ' A non-empty feedback list means the query was rejected; the lookup is shown only
            ' when there are no messages.
            If Not Rpt.Item Is Nothing Then
                For i = 0 To Rpt.Item.Length - 1
                    MsgBox(Rpt.Item(i).UserMessage & vbLf & Rpt.Item(i).DeveloperMessage)
                Next
            Else
                DisplayLookup(Lookup)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub cmLedgers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmLedgers.Click
        Dim Query As New Agora.WS.csDtoQueryItem
        Dim Rpt As Agora.WS.csDtoQueryFeedBackList
        Dim Lookup As Agora.WS.csDtoLookup
        Dim i As Integer

        Lookup = Nothing
        Try
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"

            Query.FilterList = New Agora.WS.csDtoQueryFilterList
            Dim List(0) As Agora.WS.csDtoQueryFilterItem
            Query.FilterList.Item = List
            Query.FilterList.Item(0) = New Agora.WS.csDtoQueryFilterItem
            Query.FilterList.Item(0).CodePath = "DbC"
            ' Str(1) has two elements, 0 and 1; only element 0 is filled.
            Dim Str(1) As String
            Query.FilterList.Item(0).Value = Str
            Query.FilterList.Item(0).Value(0) = mdSample.BusinessUnit

            Query.TableCode = "LA"

            DisplayClear()
            Rpt = mdSample.Fenteno.QueryFieldLookupGet(mdSample.SessionID, Query, "/LA/Ldg", Lookup)
            If Not Rpt.Item Is Nothing Then
                For i = 0 To Rpt.Item.Length - 1
                    MsgBox(Rpt.Item(i).UserMessage & vbLf & Rpt.Item(i).DeveloperMessage)
                Next
            Else
                DisplayLookup(Lookup)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub cmAccountCodeLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmAccountCodeLookup.Click
        Dim Query As New Agora.WS.csDtoQueryItem
        Dim Rpt As Agora.WS.csDtoQueryFeedBackList
        Dim Lookup As Agora.WS.csDtoLookup
        Dim i As Integer

        Lookup = Nothing
        Try
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"

            Query.FilterList = New Agora.WS.csDtoQueryFilterList
            ' Two filters, business unit and ledger; the ledger lookup uses just one.
            Dim List(1) As Agora.WS.csDtoQueryFilterItem
            Query.FilterList.Item = List
            Query.FilterList.Item(0) = New Agora.WS.csDtoQueryFilterItem
            Query.FilterList.Item(0).CodePath = "DbC"
            Dim Str(1) As String
            Query.FilterList.Item(0).Value = Str
            Query.FilterList.Item(0).Value(0) = mdSample.BusinessUnit

            Query.FilterList.Item(1) = New Agora.WS.csDtoQueryFilterItem
            ' A new array is required so this filter does not share the first filter's array;
            ' reusing it would overwrite the business unit with "A".
            ReDim Str(1)
            Query.FilterList.Item(1).Value = Str
            Query.FilterList.Item(1).CodePath = "/LA/Ldg"
            Query.FilterList.Item(1).Value(0) = "A"

            Query.TableCode = "LA"

            DisplayClear()
            Rpt = mdSample.Fenteno.QueryFieldLookupGet(mdSample.SessionID, Query, "/LA/AccCde", Lookup)
            If Not Rpt.Item Is Nothing Then
                For i = 0 To Rpt.Item.Length - 1
                    MsgBox(Rpt.Item(i).UserMessage & vbLf & Rpt.Item(i).DeveloperMessage)
                Next
            Else
                DisplayLookup(Lookup)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub cmAccountTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmAccountTypes.Click
        Dim Query As New Agora.WS.csDtoQueryItem
        Dim Rpt As Agora.WS.csDtoQueryFeedBackList
        Dim Lookup As Agora.WS.csDtoLookup
        Dim i As Integer

        Lookup = Nothing
        Try
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"

            Query.FilterList = New Agora.WS.csDtoQueryFilterList
            Dim List(1) As Agora.WS.csDtoQueryFilterItem
            Query.FilterList.Item = List
            Query.FilterList.Item(0) = New Agora.WS.csDtoQueryFilterItem
            Query.FilterList.Item(0).CodePath = "DbC"
            Dim Str(1) As String
            Query.FilterList.Item(0).Value = Str
            Query.FilterList.Item(0).Value(0) = mdSample.BusinessUnit

            Query.FilterList.Item(1) = New Agora.WS.csDtoQueryFilterItem
            ReDim Str(1)
            Query.FilterList.Item(1).Value = Str
            Query.FilterList.Item(1).CodePath = "/LA/Ldg"
            Query.FilterList.Item(1).Value(0) = "A"

            Query.TableCode = "LA"

            DisplayClear()
            Rpt = mdSample.Fenteno.QueryFieldLookupGet(mdSample.SessionID, Query, "/LA/CA/AccTyp", Lookup)
            If Not Rpt.Item Is Nothing Then
                For i = 0 To Rpt.Item.Length - 1
                    MsgBox(Rpt.Item(i).UserMessage & vbLf & Rpt.Item(i).DeveloperMessage)
                Next
            Else
                DisplayLookup(Lookup)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub DisplayClear()
        ' Clear also removes the columns, so each lookup adds its own.
        lvResults.Clear()
        lvResults.View = View.Details
        trLookup.Nodes.Clear()
    End Sub

    Private Sub DisplayLookup(ByRef Lookup As Agora.WS.csDtoLookup)
        Dim FixedList As Agora.WS.csDtoLookupFixedList
        Dim DynamicList As Agora.WS.csDtoLookupDynamicList
        Dim HierarchyList As Agora.WS.csDtoLookupHierarchyList
        Dim Item As ListViewItem
        Dim ItemT As TreeNode
        Dim Item2 As csHierarchyDetails
        Dim i, i2 As Integer

        Try
            ' The tree lies over the list, so only one is visible at a time. Only a dynamic
            ' hierarchy shows the tree.
            trLookup.Visible = False
            lvResults.Visible = True

            Select Case Lookup.Category
                Case Agora.WS.LS_LOOKUP_CATEGORY.IS_FIXED_HIERARCHY
                    HierarchyList = CType(Lookup.Details, Agora.WS.csDtoLookupHierarchyList)

                Case Agora.WS.LS_LOOKUP_CATEGORY.IS_FIXED_LIST
                    FixedList = CType(Lookup.Details, Agora.WS.csDtoLookupFixedList)
                    For i = 0 To UBound(FixedList.Columns.Item, 1)
                        With FixedList.Columns.Item(i)
                            ' The service width is divided by 14 to get pixels, so 1400 gives 100.
                            ' CInt rounds halves to even.
                            lvResults.Columns.Add(.Description, CInt(.Width / 14), HorizontalAlignment.Left)
                        End With
                    Next

                    For i = 0 To UBound(FixedList.Item, 1)
                        With FixedList.Item(i)
                            ' The first value is the row text and the rest become subitems. The
                            ' filter code is kept in Tag.
                            Item = lvResults.Items.Add(.Value(0))
                            Item.Tag = .FilterCode
                            For i2 = 1 To UBound(.Value, 1)
                                Item.SubItems.Add(.Value(i2))
                            Next
                        End With
                    Next

                Case Agora.WS.LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY
                    trLookup.Visible = True
                    lvResults.Visible = False
                    HierarchyList = CType(Lookup.Details, Agora.WS.csDtoLookupHierarchyList)
                    For i = 0 To HierarchyList.Item.Length - 1
                        With HierarchyList.Item(i)
                            ' Each entry needs at least two values for the node text.
                            ItemT = trLookup.Nodes.Add(.Value(0) & "  " & .Value(1))
                            Item2 = New csHierarchyDetails
                            Item2.FilterCode = .FilterCode
                            Item2.NodeCode = .ChildCode
                            ItemT.Tag = Item2
                            If .FilterCode <> "<ALL>" Then
                                ' The "..." child only makes the node show an expand button; it is
                                ' replaced when the node is first expanded. "<ALL>" entries get no
                                ' placeholder, so they cannot be expanded.
                                ItemT.Nodes.Add("...")
                            End If
                        End With
                    Next

                Case Agora.WS.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST
                    DynamicList = CType(Lookup.Details, Agora.WS.csDtoLookupDynamicList)
                    For i = 0 To UBound(DynamicList.Columns.Item, 1)
                        With DynamicList.Columns.Item(i)
                            lvResults.Columns.Add(.Description, CInt(.Width / 14), HorizontalAlignment.Left)
                        End With
                    Next

                    For i = 0 To UBound(DynamicList.Item, 1)
                        With DynamicList.Item(i)
                            Item = lvResults.Items.Add(.Value(0))
                            Item.Tag = .FilterCode
                            For i2 = 1 To UBound(.Value, 1)
                                Item.SubItems.Add(.Value(i2))
                            Next
                        End With
                    Next
            End Select

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Private Sub cmDictionary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDictionary.Click
        Dim i As Integer
        Dim i2 As Integer

        Try
            Dim Item As New Agora.WS.csDtoDictionaryItem
            Dim List As Agora.WS.csDtoDictionaryList
            Dim Link As String

            ' Gives 18 description slots, indexes 0 to 17, matching columns F0 to F17. Unset slots
            ' stay Nothing.
            Item.Description = New String(17) {}

            Item.Code = "TEST"
            Item.Comment = "Test only"
            Item.Description(0) = "Yes"
            Item.Description(1) = "Hai"
            Item.Description(4) = "Oui"
            Item.Locked = False

            ' The entry is added, the list is read while it exists, and then it is deleted. If an
            ' exception occurs in between, the delete is skipped and "TEST" stays in the
            ' dictionary.
            mdSample.Fenteno.DictionaryUpdate(mdSample.SessionID, Item)

            Link = mdSample.Fenteno.DinctionaryFindDescription(mdSample.SessionID, "TEST")

            List = mdSample.Fenteno.DictionaryListGet(mdSample.SessionID, "")
            lvResults.Clear()
            lvResults.Columns.Add("Code", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Comment", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Locked", 50, HorizontalAlignment.Left)
            For i = 0 To 17
                lvResults.Columns.Add("F" & CStr(i), 100, HorizontalAlignment.Left)
            Next

            Dim sht As ListViewItem
            For i = 0 To UBound(List.Item, 1)
                sht = lvResults.Items.Add(List.Item(i).Code)
                sht.SubItems.Add(List.Item(i).Comment)
                sht.SubItems.Add(List.Item(i).Locked.ToString)
                For i2 = 0 To UBound(List.Item(i).Description, 1)
                    sht.SubItems.Add(List.Item(i).Description(i2))
                Next
            Next

            mdSample.Fenteno.DictionaryDelete(mdSample.SessionID, "TEST")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub
    ''' <summary>
    ''' Tag data for each tree node: the filter code, the child code used to fetch the node's
    ''' children, and whether they were already loaded.
    ''' </summary>
    Private Class csHierarchyDetails
        Public FilterCode As String
        Public NodeCode As String
        Public Expanded As Boolean
    End Class

    Private Sub cmHierarchyLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmHierarchyLookup.Click
        Dim Query As New Agora.WS.csDtoQueryItem
        Dim Rpt As Agora.WS.csDtoQueryFeedBackList
        Dim Lookup As Agora.WS.csDtoLookup
        Dim i As Integer

        Lookup = Nothing
        Try
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_DETAIL_REPORT
            Query.ProductCode = "MAXIMO"

            Query.TableCode = "LS"

            DisplayClear()
            Rpt = mdSample.Fenteno.QueryFieldLookupGet(mdSample.SessionID, Query, "/LS/h1", Lookup)
            If Not Rpt.Item Is Nothing Then
                For i = 0 To Rpt.Item.Length - 1
                    MsgBox(Rpt.Item(i).UserMessage & vbLf & Rpt.Item(i).DeveloperMessage)
                Next
            Else
                DisplayLookup(Lookup)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub trLookup_AfterExpand(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trLookup.AfterExpand
        Dim Rpt As Agora.WS.csDtoQueryFeedBackList
        Dim Lookup As Agora.WS.csDtoLookup
        Dim HierarchyList As Agora.WS.csDtoLookupHierarchyList
        Dim Query As Agora.WS.csDtoQueryItem
        Dim Detail As New csHierarchyDetails
        Dim i, i2 As Integer
        Dim Node As TreeNode
        Dim Item As csHierarchyDetails

        Try
            ' Every node created with a placeholder has a csHierarchyDetails tag, and placeholder
            ' nodes have no children, so only tagged nodes reach this event.
            Detail = e.Node.Tag
            If Detail.Expanded Then
                Exit Sub
            End If

            ' The flag is set before the service call, so each branch is loaded only once, and a
            ' load that fails or returns feedback is not tried again.
            Detail.Expanded = True
            e.Node.Tag = Detail

            Lookup = New Agora.WS.csDtoLookup
            Query = New Agora.WS.csDtoQueryItem
            ' These settings must match cmHierarchyLookup_Click so the children come from the same
            ' hierarchy as the root nodes.
            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_DETAIL_REPORT
            Query.ProductCode = "MAXIMO"
            Query.TableCode = "LS"

            ' The second value carries the node code of the expanded node, and the service returns
            ' that node's children; the first value is left empty.
            Lookup.Value = New String(1) {}
            Lookup.Value(0) = ""
            Lookup.Value(1) = Detail.NodeCode

            Rpt = mdSample.Fenteno.QueryFieldLookupGet(mdSample.SessionID, Query, "/LS/h1", Lookup)
            If Not Rpt.Item Is Nothing Then
                For i = 0 To Rpt.Item.Length - 1
                    MsgBox(Rpt.Item(i).UserMessage & vbLf & Rpt.Item(i).DeveloperMessage)
                Next
                Exit Sub
            End If

            HierarchyList = CType(Lookup.Details, Agora.WS.csDtoLookupHierarchyList)

            ' Removes the "..." placeholder before the real children are added.
            e.Node.Nodes.Clear()
            For i = 0 To HierarchyList.Item.Length - 1
                With HierarchyList.Item(i)
                    If .FilterCode = "<ALL>" Then
                        Continue For
                    End If
                    Node = e.Node.Nodes.Add(.Value(0) & "  " & .Value(1))
                    Item = New csHierarchyDetails
                    Item.FilterCode = .FilterCode
                    Item.NodeCode = .ChildCode
                    Node.Tag = Item
                    If .FilterCode <> "<ALL>" Then
                        Node.Nodes.Add("...")
                    End If
                End With
            Next
            ' Expands the node again after its children have been replaced.
            e.Node.Expand()

        Catch ex As Exception
        End Try
    End Sub

    Private Sub wnSample5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts hidden because it lies over the list.
        trLookup.Visible = False
    End Sub

End Class
End Namespace
