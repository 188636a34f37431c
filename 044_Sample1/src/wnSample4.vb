' Three button handlers each ask Fenteno for filter or field information about product code SS5
' and list the answer in lvResults. Each clears the list and makes its call. If the returned
' feedback list has items, each user and developer message is shown and the handler stops;
' otherwise it adds columns and one row per returned item. The first two handlers share the Query
' field and set only some of its members, so the filter and table code set by the
' mandatory-filters handler remain for later super-filter calls. Any exception is shown in a
' message box.
Namespace Sample1
Public Class wnSample4


    Private Sub cmShowSuperFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowSuperFields.Click
        Try
            Dim Index As Integer
            Dim lvItem As ListViewItem
            Dim F As Agora.WS.csDtoFieldList
            Dim FB As Agora.WS.csDtoQueryFeedBackList
            ' ListView.Clear removes columns as well as rows, so headers come back only once a
            ' call returns no feedback.
            lvResults.Clear()
            lvResults.View = View.Details


            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"
            FB = Fenteno.QuerySuperFiltersGet(SessionID, Query, F)
            ' Any feedback item is treated as failure, leaving the list with no columns.
            If Not FB.Item Is Nothing Then
                For Index = 0 To FB.Item.Length - 1
                    MsgBox(FB.Item(Index).UserMessage & vbLf & FB.Item(Index).DeveloperMessage)
                Next
                Exit Sub
            End If
            lvResults.Columns.Add("CodePath", 180, HorizontalAlignment.Left)
            lvResults.Columns.Add("Description", 180, HorizontalAlignment.Left)
            lvResults.Columns.Add("FilterMode", 180, HorizontalAlignment.Left)

            ' With no fields returned, the headers stay but no rows are added.
            If F.Item Is Nothing Then Exit Sub
            For Index = 0 To UBound(F.Item)
                lvItem = lvResults.Items.Add(F.Item(Index).CodePath())
                lvItem.SubItems.Add(F.Item(Index).Description())
                lvItem.SubItems.Add(F.Item(Index).Rules.FilterMode().ToString())
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmShowMandatoryFilters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowMandatoryFilters.Click

        Try
            Dim Index As Integer
            Dim lvItem As ListViewItem
            Dim F As Agora.WS.csDtoFieldList
            Dim FB As Agora.WS.csDtoQueryFeedBackList

            lvResults.Clear()
            lvResults.View = View.Details


            Query.QueryMode = Agora.WS.LS_QUERY_MODE.IS_SUMMARY_REPORT
            Query.ProductCode = "SS5"

            ' A new filter list replaces any earlier one and holds a single DbC filter whose first
            ' value is the business unit.
            Query.FilterList = New Agora.WS.csDtoQueryFilterList
            ReDim Query.FilterList.Item(0)
            Query.FilterList.Item(0) = New Agora.WS.csDtoQueryFilterItem
            Query.FilterList.Item(0).CodePath = "DbC"
            ReDim Query.FilterList.Item(0).Value(1)
            Query.FilterList.Item(0).Value(0) = BusinessUnit

            ' Table code LA is set only here and stays on Query for later calls.
            Query.TableCode = "LA"
            FB = Fenteno.QueryMandatoryFiltersGet(SessionID, Query, F)
            If Not FB.Item Is Nothing Then
                For Index = 0 To FB.Item.Length - 1
                    MsgBox(FB.Item(Index).UserMessage & vbLf & FB.Item(Index).DeveloperMessage)
                Next
                Exit Sub
            End If
            lvResults.Columns.Add("CodePath", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Description", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("FilterMode", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Default Value From", 100, HorizontalAlignment.Left)
            lvResults.Columns.Add("Default Value To", 100, HorizontalAlignment.Left)


            If F.Item Is Nothing Then Exit Sub
            For Index = 0 To UBound(F.Item)
                lvItem = lvResults.Items.Add(F.Item(Index).CodePath())
                lvItem.SubItems.Add(F.Item(Index).Description())
                lvItem.SubItems.Add(F.Item(Index).Rules.FilterMode().ToString())
                ' The first two default values fill the From and To columns.
                lvItem.SubItems.Add(F.Item(Index).DefaultValue(0))
                lvItem.SubItems.Add(F.Item(Index).DefaultValue(1))
            Next
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub cmShowSuperValues_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmShowSuperValues.Click
        Try
            Dim Index As Integer
            Dim lvItem As ListViewItem
            Dim F As Agora.WS.csDtoQuerySuperFieldValueList
            Dim FB As Agora.WS.csDtoQueryFeedBackList

            lvResults.Clear()
            lvResults.View = View.Details
            ' This call takes the product code directly rather than through Query.
            FB = Fenteno.QuerySuperFieldValuesGet(SessionID, "SS5", F)
            If Not FB.Item Is Nothing Then
                For Index = 0 To FB.Item.Length - 1
                    MsgBox(FB.Item(Index).UserMessage & vbLf & FB.Item(Index).DeveloperMessage)
                Next
                Exit Sub
            End If
            lvResults.Columns.Add("CodePath", 180, HorizontalAlignment.Left)
            lvResults.Columns.Add("Code", 180, HorizontalAlignment.Left)
            lvResults.Columns.Add("Description", 180, HorizontalAlignment.Left)

            If F.Item Is Nothing Then Exit Sub
            For Index = 0 To UBound(F.Item)
                lvItem = lvResults.Items.Add(F.Item(Index).CodePath())
                lvItem.SubItems.Add(F.Item(Index).Code())
                lvItem.SubItems.Add(F.Item(Index).Description())
            Next

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Created once with the form and never reset, so settings made by one handler carry over to
    ''' the next.
    ''' </summary>
    Private Query As New Agora.WS.csDtoQueryItem

End Class
End Namespace
