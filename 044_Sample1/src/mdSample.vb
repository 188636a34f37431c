Imports Sample1.Agora.WS

Namespace Sample1
    ''' <summary>
    ''' Process-wide shared state: every caller shares the same session values and the same service
    ''' proxy.
    ''' </summary>
    Public Module mdSample
        Public SessionID As String = ""
        Public Fenteno As Alrivik = New Alrivik()
        Public BusinessUnit As String = ""

        ''' <summary>
        ''' Replaces the proxy's whole cookie container on each call, so any cookies collected by
        ''' earlier calls are dropped.
        ''' </summary>
        Public Sub CreateCookieContainer()
            Dim alrivikCookies As System.Net.CookieContainer = New System.Net.CookieContainer()
            Dim Cookie As System.Net.Cookie = New System.Net.Cookie()
            Cookie.Domain = New System.Uri("http://localhost/Agora.WS/Alrivik.asmx").Host
            Cookie.Name = "Agora.WS"
            ' The cookie expires five hours after this call, and Discard marks it as a
            ' session-only cookie.
            Cookie.Expires = System.DateTime.Now.AddHours(5)
            Cookie.Discard = True
            alrivikCookies.Add(Cookie)

            Fenteno.CookieContainer = alrivikCookies
        End Sub

        ''' <summary>
        ''' Appends one filter range to the query. Nothing checks CodePath for duplicates, so
        ''' calling twice with the same path adds two entries.
        ''' </summary>
        Public Sub FilterAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal FromValue As String, ByVal ToValue As String)
            Dim ArrayRef As Integer = 0

            ' Creates the list on first use, so a fresh query needs no setup.
            If (Query.FilterList Is Nothing) Then Query.FilterList = New csDtoQueryFilterList()
            If (Query.FilterList.Item Is Nothing) Then ArrayRef = 0 Else ArrayRef = Query.FilterList.Item.Length

            ' The array grows by exactly one per call, copying all earlier items each time. For
            ' example, with 2 filters the new array has 3 slots and the new filter goes in slot 2.
            Dim grownItems As csDtoQueryFilterItem() = New csDtoQueryFilterItem(ArrayRef) {}
            If Query.FilterList.Item IsNot Nothing Then Array.Copy(Query.FilterList.Item, grownItems, Math.Min(Query.FilterList.Item.Length, grownItems.Length))
            Query.FilterList.Item = grownItems

            Query.FilterList.Item(ArrayRef) = New csDtoQueryFilterItem()
            Query.FilterList.Item(ArrayRef).CodePath = CodePath
            ' The range is always two entries: slot 0 holds the from value and slot 1 holds the to
            ' value.
            Query.FilterList.Item(ArrayRef).Value = New String(1) {}
            Query.FilterList.Item(ArrayRef).Value(0) = FromValue
            Query.FilterList.Item(ArrayRef).Value(1) = ToValue
        End Sub

        ''' <summary>
        ''' Each overload fills one default and forwards: no extract type, empty format, Index 1,
        ''' SortIndex 0, ascending, no sign reversal, and segment offset and length 0.
        ''' </summary>
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String)
            OutputAdd(Query, CodePath, LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE)
        End Sub
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE)
            OutputAdd(Query, CodePath, ExtractType, "")
        End Sub
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE, ByVal DisplayFormat As String)
            OutputAdd(Query, CodePath, ExtractType, DisplayFormat, 1S)
        End Sub
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE, ByVal DisplayFormat As String, ByVal Index As Short)
            OutputAdd(Query, CodePath, ExtractType, DisplayFormat, Index, 0S)
        End Sub
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE, ByVal DisplayFormat As String, ByVal Index As Short, ByVal SortIndex As Short)
            OutputAdd(Query, CodePath, ExtractType, DisplayFormat, Index, SortIndex, LS_QUERY_OUTPUT_SORT.IS_ASCENDING)
        End Sub
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE, ByVal DisplayFormat As String, ByVal Index As Short, ByVal SortIndex As Short, ByVal SortMode As LS_QUERY_OUTPUT_SORT)
            OutputAdd(Query, CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, False)
        End Sub
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE, ByVal DisplayFormat As String, ByVal Index As Short, ByVal SortIndex As Short, ByVal SortMode As LS_QUERY_OUTPUT_SORT, ByVal ReverseSign As Boolean)
            OutputAdd(Query, CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, ReverseSign, 0S)
        End Sub
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE, ByVal DisplayFormat As String, ByVal Index As Short, ByVal SortIndex As Short, ByVal SortMode As LS_QUERY_OUTPUT_SORT, ByVal ReverseSign As Boolean, ByVal SegmentOffset As Short)
            OutputAdd(Query, CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, ReverseSign, SegmentOffset, 0S)
        End Sub

        ''' <summary>
        ''' Grows the output array by one, the same way FilterAdd grows the filter array.
        ''' </summary>
        Public Sub OutputAdd(ByRef Query As csDtoQueryItem, ByVal CodePath As String, ByVal ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE, ByVal DisplayFormat As String, ByVal Index As Short, ByVal SortIndex As Short, ByVal SortMode As LS_QUERY_OUTPUT_SORT, ByVal ReverseSign As Boolean, ByVal SegmentOffset As Short, ByVal SegmentLength As Short)
            Dim ArrayRef As Integer = 0

            If (Query.OutputList Is Nothing) Then Query.OutputList = New csDtoQueryOuputList()
            If (Query.OutputList.Item Is Nothing) Then ArrayRef = 0 Else ArrayRef = Query.OutputList.Item.Length

            Dim grownItems As csDtoQueryOutputItem() = New csDtoQueryOutputItem(ArrayRef) {}
            If Query.OutputList.Item IsNot Nothing Then Array.Copy(Query.OutputList.Item, grownItems, Math.Min(Query.OutputList.Item.Length, grownItems.Length))
            Query.OutputList.Item = grownItems

            Query.OutputList.Item(ArrayRef) = New csDtoQueryOutputItem()
            Query.OutputList.Item(ArrayRef).CodePath = CodePath
            Query.OutputList.Item(ArrayRef).Index = Index
            Query.OutputList.Item(ArrayRef).ExtractType = ExtractType
            Query.OutputList.Item(ArrayRef).SortIndex = SortIndex
            Query.OutputList.Item(ArrayRef).SortMode = SortMode

            Query.OutputList.Item(ArrayRef).Format = DisplayFormat
            ' UseFormats is only ever set to True here and is never cleared, so a single formatted
            ' column marks the whole list. A null format also passes this test.
            If Not String.Equals(DisplayFormat, "") Then Query.OutputList.UseFormats = True
            Query.OutputList.Item(ArrayRef).ReverseSign = ReverseSign
            Query.OutputList.Item(ArrayRef).SegmentOffset = SegmentOffset
            Query.OutputList.Item(ArrayRef).SegmentLength = SegmentLength
        End Sub
    End Module
End Namespace
