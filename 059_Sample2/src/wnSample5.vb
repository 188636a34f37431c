Namespace Sample2
Partial Public Class wnSample5
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmBusinessUnits_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmBusinessUnits.Click
        Dim Result As Agora.Engine.csDtoQueryFeedBackList
        Dim Query As Agora.Engine.csDtoQueryItem
        Dim Lookup As New Agora.Engine.csDtoLookup
        Dim Counter As Integer

        Query = New Agora.Engine.csDtoQueryItem
        Try
            Query.QueryMode = Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"
            DisplayClear()
            Result = oAgora.Fenteno.Query.FieldLookupGet(Query, "DbC", Lookup)
            ' A non-empty feedback list means the lookup did not fill Lookup; every message is
            ' shown and the list stays cleared.
            If Not Result.Item Is Nothing Then
                For Counter = 0 To Result.Item.Length - 1
                    MsgBox(Result.Item(Counter).UserMessage & vbLf & Result.Item(Counter).DeveloperMessage)
                Next
                Exit Sub
            End If
            DisplayLookup(Lookup)
        Catch ex As Exception
            ' The error source reads like "Sample2.wnSample5.cmBusinessUnits_Click".
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmLedgers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmLedgers.Click
        Dim Result As Agora.Engine.csDtoQueryFeedBackList
        Dim Lookup As New Agora.Engine.csDtoLookup
        Dim Query As Agora.Engine.csDtoQueryItem
        Dim Counter As Integer

        Try
            Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5", "LA")
            ' Ledgers are filtered by business unit only. The later lookups also fix the ledger to
            ' "A".
            Query.FilterList.Add("DbC", BusinessUnit, "")
            DisplayClear()
            Result = oAgora.Fenteno.Query.FieldLookupGet(Query, "/LA/Ldg", Lookup)
            If Not Result.Item Is Nothing Then
                For Counter = 0 To Result.Item.Length - 1
                    MsgBox(Result.Item(Counter).UserMessage & vbLf & Result.Item(Counter).DeveloperMessage)
                Next
                Exit Sub
            End If
            DisplayLookup(Lookup)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmAccountCodeLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmAccountCodeLookup.Click
        Dim Result As Agora.Engine.csDtoQueryFeedBackList
        Dim Lookup As Agora.Engine.csDtoLookup
        Dim Query As Agora.Engine.csDtoQueryItem
        Dim Counter As Integer

        Try
            Lookup = New Agora.Engine.csDtoLookup
            Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5", "LA")
            Query.FilterList.Add("DbC", BusinessUnit, "")
            Query.FilterList.Add("/LA/Ldg", "A", "")
            Result = oAgora.Fenteno.Query.FieldLookupGet(Query, "/LA/AccCde", Lookup)
            ' Here the list is cleared after the query, not before, so it is still emptied when
            ' feedback is returned.
            DisplayClear()
            If Not Result.Item Is Nothing Then
                For Counter = 0 To Result.Item.Length - 1
                    MsgBox(Result.Item(Counter).UserMessage & vbLf & Result.Item(Counter).DeveloperMessage)
                Next
                Exit Sub
            End If
            DisplayLookup(Lookup)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmAccountTypes_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmAccountTypes.Click
        Dim Result As Agora.Engine.csDtoQueryFeedBackList
        Dim Lookup As New Agora.Engine.csDtoLookup
        Dim Query As Agora.Engine.csDtoQueryItem
        Dim Counter As Integer

        Try
            Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5", "LA")
            Query.FilterList.Add("DbC", BusinessUnit, "")
            Query.FilterList.Add("/LA/Ldg", "A", "")
            DisplayClear()
            Result = oAgora.Fenteno.Query.FieldLookupGet(Query, "/LA/CA/AccTyp", Lookup)
            If Not Result.Item Is Nothing Then
                For Counter = 0 To Result.Item.Length - 1
                    MsgBox(Result.Item(Counter).UserMessage & vbLf & Result.Item(Counter).DeveloperMessage)
                Next
                Exit Sub
            End If
            DisplayLookup(Lookup)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clear drops columns as well as items, so each DisplayLookup case must add its own columns.
    ''' The tree is hidden because it covers the same area as the list.
    ''' </summary>
    Private Sub DisplayClear()
        lvResults.Clear()
        lvResults.View = View.Details
        trSelection.Visible = False
        lvResults.Visible = True
    End Sub

    ''' <summary>
    ''' Writes a TEST entry, reads the dictionary back into the list, then deletes TEST. If any step
    ''' throws, Delete is skipped and TEST stays stored.
    ''' </summary>
    Private Sub cmDictionary_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmDictionary.Click
        Dim Item As Agora.Engine.csDtoDictionaryItem
        Dim Description As String
        Dim List As Agora.Engine.csDtoDictionaryList
        Dim Counter1 As Integer
        Dim Counter2 As Short
        Dim ListViewItem As ListViewItem

        Try
            Item = New Agora.Engine.csDtoDictionaryItem()
            Item.Code = "TEST"
            Item.Comment = "Test only"
            ' Only Description slots 0, 1 and 4 are set; slots 2 and 3 are left at whatever the
            ' new item holds.
            Item.Description(0) = "Yes"
            Item.Description(1) = "Hai"
            Item.Description(4) = "Oui"
            Item.Locked = False
            oAgora.Dictionary.Update(Item)
            Description = oAgora.Dictionary.FindDescription("TEST")
            List = oAgora.Dictionary.ListGet("")
            lvResults.Clear()
            lvResults.Columns.Add("Code", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Comment", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Locked", 50, HorizontalAlignment.Left)
            ' Sixteen columns, F0 to F15, are set aside for Description values. Rows with more
            ' values add sub-items past the last header.
            For Counter2 = 0 To 15
                lvResults.Columns.Add("F" & CStr(Counter2), 100, HorizontalAlignment.Left)
            Next
            ' UBound makes both loops inclusive; an empty Item array runs zero times.
            For Counter1 = 0 To UBound(List.Item)
                ListViewItem = lvResults.Items.Add(List.Item(Counter1).Code)
                ListViewItem.SubItems.Add(List.Item(Counter1).Comment)
                ListViewItem.SubItems.Add(CStr(List.Item(Counter1).Locked))
                For Counter2 = 0 To UBound(List.Item(Counter1).Description)
                    ListViewItem.SubItems.Add(List.Item(Counter1).Description(Counter2))
                Next
            Next
            oAgora.Dictionary.Delete("TEST")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub cmAccountPeriod_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmAccountPeriod.Click
        Dim Result As Agora.Engine.csDtoQueryFeedBackList
        Dim Lookup As New Agora.Engine.csDtoLookup
        Dim Query As Agora.Engine.csDtoQueryItem
        Dim Counter As Integer

        Try
            Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5", "LA")
            Query.FilterList.Add("DbC", BusinessUnit, "")
            Query.FilterList.Add("/LA/Ldg", "A", "")
            DisplayClear()
            Result = oAgora.Fenteno.Query.FieldLookupGet(Query, "/LA/Prd", Lookup)
            If Not Result.Item Is Nothing Then
                For Counter = 0 To Result.Item.Length - 1
                    MsgBox(Result.Item(Counter).UserMessage & vbLf & Result.Item(Counter).DeveloperMessage)
                Next
                Exit Sub
            End If
            DisplayLookup(Lookup)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmTransactionDate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmTransactionDate.Click
        Dim Result As Agora.Engine.csDtoQueryFeedBackList
        Dim Lookup As New Agora.Engine.csDtoLookup
        Dim Query As Agora.Engine.csDtoQueryItem
        Dim Counter As Integer

        Try
            Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "SS5", "LA")
            Query.FilterList.Add("DbC", BusinessUnit, "")
            Query.FilterList.Add("/LA/Ldg", "A", "")
            DisplayClear()
            Result = oAgora.Fenteno.Query.FieldLookupGet(Query, "/LA/EntDte", Lookup)
            If Not Result.Item Is Nothing Then
                For Counter = 0 To Result.Item.Length - 1
                    MsgBox(Result.Item(Counter).UserMessage & vbLf & Result.Item(Counter).DeveloperMessage)
                Next
                Exit Sub
            End If
            DisplayLookup(Lookup)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub cmHierarchyLookup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmHierarchyLookup.Click
        Dim Lookup As New Agora.Engine.csDtoLookup
        Dim Result As Agora.Engine.csDtoQueryFeedBackList
        Dim Query As Agora.Engine.csDtoQueryItem
        Dim Counter As Integer

        Try
            Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "MAXIMO", "LS")
            DisplayClear()
            Result = oAgora.Fenteno.Query.FieldLookupGet(Query, "/LS/h1", Lookup)
            If Not Result.Item Is Nothing Then
                For Counter = 0 To Result.Item.Length - 1
                    MsgBox(Result.Item(Counter).UserMessage & vbLf & Result.Item(Counter).DeveloperMessage)
                Next
                Exit Sub
            End If
            ' The tree is shown and emptied here because the HierarchyPrimary case only adds root
            ' nodes and never clears old ones.
            trSelection.Visible = True
            trSelection.Nodes.Clear()
            lvResults.Visible = False
            DisplayLookup(Lookup)
        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    Private Sub trSelection_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trSelection.AfterExpand
        Dim Result1 As Agora.Engine.csDtoQueryFeedBackList
        Dim Result2 As Agora.Engine.csDtoLookupHierarchyList
        Dim Lookup As Agora.Engine.csDtoLookup
        Dim Query As Agora.Engine.csDtoQueryItem
        Dim Counter As Integer
        Dim Parent As String
        Dim Position As Integer
        Dim Counter1 As Integer
        Dim Child As TreeNode
        Dim Item As Agora.Engine.csDtoLookupHierarchyListItem

        Try
            ' Tag holds FilterCode, a tab, then ChildCode until the node is first expanded; after
            ' that the tab is gone, so later expands stop here and keep the children already
            ' loaded.
            Position = InStr(CStr(e.Node.Tag), vbTab)
            If Position = 0 Then Exit Sub
            ' ChildCode is the text after the tab and is sent back as Value(1) below to fetch the
            ' next level down.
            Parent = Mid$(CStr(e.Node.Tag), Position + 1)
            ' The tab is stripped before the fetch, so a node whose fetch reports feedback stays
            ' unloaded and does not retry on later expands.
            e.Node.Tag = Mid$(CStr(e.Node.Tag), 1, Position - 1)
            Lookup = New Agora.Engine.csDtoLookup
            Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "MAXIMO", "LS")
            ' Only Value(1) is set; the same "/LS/h1" key with the same query mode as the root
            ' lookup returns this parent's children.
            Lookup.Value(1) = Parent
            Result1 = oAgora.Fenteno.Query.FieldLookupGet(Query, "/LS/h1", Lookup)
            If Not Result1.Item Is Nothing Then
                For Counter = 0 To Result1.Item.Length - 1
                    MsgBox(Result1.Item(Counter).UserMessage & vbLf & Result1.Item(Counter).DeveloperMessage)
                Next
                Exit Sub
            End If
            Result2 = Lookup.Details
            ' This removes the "..." placeholder that made the node expandable, along with any
            ' other children.
            e.Node.Nodes.Clear()
            For Counter1 = 0 To Result2.Item.Length - 1
                Item = Result2.Item(Counter1)
                ' "<ALL>" entries are left out of child levels, though the root level shows them.
                If Item.FilterCode = "<ALL>" Then Continue For
                Child = e.Node.Nodes.Add(Item.Value(0) & "  " & Item.Value(1))
                ' Same tag layout as the root nodes, so each child loads its own children the same
                ' way when expanded.
                Child.Tag = Item.FilterCode & vbTab & Item.ChildCode
                If Item.FilterCode <> "<ALL>" Then Child.Nodes.Add("...")
            Next
            ' Expand is called again after the children are replaced so the node shows them open.
            e.Node.Expand()
        Catch ex As Exception
            If Position > 0 AndAlso InStr(CStr(e.Node.Tag), vbTab) = 0 Then
                e.Node.Tag = CStr(e.Node.Tag) & vbTab & Parent
                If e.Node.Nodes.Count = 0 Then e.Node.Nodes.Add("...")
            End If
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the list or the tree from Details, whose type depends on Category. A category not
    ''' listed here leaves the cleared list empty.
    ''' </summary>
    Private Sub DisplayLookup(ByRef Lookup As Agora.Engine.csDtoLookup)
        Dim Counter As Integer
        Dim Counter2 As Integer
        Dim Hierarchy As Agora.Engine.csDtoLookupHierarchyList
        Dim ListViewItem As ListViewItem
        Dim Hierarchy2 As Agora.Engine.csDtoLookupHierarchyList
        Dim TreeNode As TreeNode
        Dim Fixed As Agora.Engine.csDtoLookupFixedList
        Dim ListViewItem1 As ListViewItem
        Dim Dynamic As Agora.Engine.csDtoLookupDynamicList
        Dim ListViewItem2 As ListViewItem

        Try

            Select Case Lookup.Category

#Region " Hierarchy "

                Case Agora.Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_HIERARCHY
                    Hierarchy = Lookup.Details
                    ' Five fixed columns, titled "0" to "4", hold FilterCode, Value(0), Value(1),
                    ' ParentCode and ChildCode in that order.
                    For Counter = 0 To 4
                        lvResults.Columns.Add(Counter.ToString, 100, HorizontalAlignment.Left)
                    Next
                    For Counter = 0 To UBound(Hierarchy.Item)
                        With Hierarchy.Item(Counter)
                            ListViewItem = lvResults.Items.Add(.FilterCode)
                            ListViewItem.Tag = .FilterCode
                            ListViewItem.SubItems.Add(.Value(0))
                            ListViewItem.SubItems.Add(.Value(1))
                            ListViewItem.SubItems.Add(.ParentCode)
                            ListViewItem.SubItems.Add(.ChildCode)
                        End With
                    Next

#End Region

#Region " Hierarchy H1 "

                Case Agora.Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY
                    trSelection.Visible = True
                    lvResults.Visible = False
                    Hierarchy2 = Lookup.Details
                    For Counter = 0 To Hierarchy2.Item.Length - 1
                        With Hierarchy2.Item(Counter)
                            TreeNode = trSelection.Nodes.Add(.Value(0) & "  " & .Value(1))
                            ' The tab-joined tag is what trSelection_AfterExpand splits to find
                            ' the parent for the next level.
                            TreeNode.Tag = .FilterCode & vbTab & .ChildCode
                            ' The "..." child only gives the node an expand glyph. "<ALL>" entries
                            ' get none, so they cannot be expanded.
                            If .FilterCode <> "<ALL>" Then TreeNode.Nodes.Add("...")
                        End With
                    Next

#End Region

#Region " Fixed List "

                Case Agora.Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_LIST
                    Fixed = Lookup.Details
                    For Counter = 0 To UBound(Fixed.Columns.Item)
                        With Fixed.Columns.Item(Counter)
                            ' Width is divided by 14 to get pixels; for example, 1400 gives 100.
                            ' CInt rounds halves to even, so 1407 (100.5) also gives 100.
                            lvResults.Columns.Add(.Description, CInt(.Width / 14), HorizontalAlignment.Left)
                        End With
                    Next
                    For Counter = 0 To UBound(Fixed.Item)
                        With Fixed.Item(Counter)
                            ' Value(0) becomes the row text, so the sub-item loop starts at 1.
                            ' FilterCode is kept in Tag, not shown.
                            ListViewItem1 = lvResults.Items.Add(.Value(0))
                            ListViewItem1.Tag = .FilterCode
                            For Counter2 = 1 To UBound(.Value)
                                ListViewItem1.SubItems.Add(.Value(Counter2))
                            Next
                        End With
                    Next

#End Region

#Region " Dynamic List "

                Case Agora.Engine.csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST
                    Dynamic = Lookup.Details
                    For Counter = 0 To UBound(Dynamic.Columns.Item)
                        With Dynamic.Columns.Item(Counter)
                            lvResults.Columns.Add(.Description, CInt(.Width / 14), HorizontalAlignment.Left)
                        End With
                    Next
                    For Counter = 0 To UBound(Dynamic.Item)
                        With Dynamic.Item(Counter)
                            ListViewItem2 = lvResults.Items.Add(.Value(0))
                            ListViewItem2.Tag = .FilterCode
                            For Counter2 = 1 To UBound(.Value)
                                ListViewItem2.SubItems.Add(.Value(Counter2))
                            Next
                        End With
                    Next

#End Region

            End Select

        Catch ex As Exception
            oAgora.Debug.ShowError(Me.GetType.FullName & "." & System.Reflection.MethodBase.GetCurrentMethod.Name, ex.Message)
        End Try

    End Sub

    Private Sub cmCommonUI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmCommonUI.Click
        Dim fPrimaryKey As String
        Dim UI As Agora.CommonUI.GeneralLookup
        Dim Lookup As New Agora.Engine.csDtoLookup
        Dim Query As New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "SS5", "LA")
        Dim fResult As Boolean

        Query.FilterList.Add("DbC", BusinessUnit, "")
        Query.FilterList.Add("/LA/Ldg", "A", "")
        fPrimaryKey = "/LA/AccCde"
        Lookup.Value(0) = "2"
        Lookup.Value(1) = "4"

        ' This replaces the query and filters built above and blanks both values, so the dialog
        ' opens on "/LS/h1" with empty Value(0) and Value(1).
        Query = New Agora.Engine.csDtoQueryItem(Agora.Engine.csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT, "MAXIMO", "LS")
        fPrimaryKey = "/LS/h1"
        Lookup.Value(0) = ""
        Lookup.Value(1) = ""

        UI = New Agora.CommonUI.GeneralLookup(oAgora)
        fResult = UI.Show(Query, fPrimaryKey, Lookup)
    End Sub
End Class
End Namespace
