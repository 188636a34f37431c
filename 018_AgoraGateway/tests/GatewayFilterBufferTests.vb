Imports Agora.Engine

''' <summary>
''' One-value filters in the engine's value forms, and the query buffer got and set back,
''' through csAgora in local mode behind the licence gate (LocalSession).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayFilterBufferTests

    ''' <summary>
    ''' The session of the running test, stopped by the TearDown below.
    ''' </summary>
    Private S As LocalSession

    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    ''' <summary>
    ''' Runs a query through the Fenteno query calls and fails the test on any feedback item,
    ''' quoting it; rows come back as pipe-joined strings from GatewayFilterOutputTests.Rows.
    ''' </summary>
    Private Function Run(ByVal Query As csDtoQueryItem) As String()
        Dim Rs As csDtoRecordSet = Nothing
        Dim Result = S.Client.Fenteno.Query.Execute(Query, Rs)
        Assert.That(Result.Item, [Is].Null, GatewayFilterOutputTests.Feedback(Result))
        Return GatewayFilterOutputTests.Rows(Rs)
    End Function

    <Test>
    Public Sub AOneValueFilterInAValueFormTakesThatFormNotARange()
        S = LocalSession.LoggedOn()
        ' Each tuple pairs a field and a single filter value with the customer codes it must
        ' select; no second value or action is given, so the engine reads the form from the value
        ' itself.
        For Each Form In {({"BALANCE", ">300"}, {"C001", "C002"}), ({"CUST_NAME", "Birch*"}, {"C002"}), ({"CUST_NAME", "^cedar works"}, {"C003"})}
            Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
            Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_CODE")
            Query.FilterList.Add("Vision.SA_CUSTOMER." & Form.Item1(0), Form.Item1(1))
            ' EquivalentTo ignores row order, and the filter value is the failure message, so a
            ' failing form names itself.
            Assert.That(Run(Query), [Is].EquivalentTo(Form.Item2), Form.Item1(1))
        Next
    End Sub

    <Test>
    Public Sub AQueryGotAsBufferAndSetBackIsTheSameQuery()
        S = LocalSession.LoggedOn()
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_ORDER")
        ' ORDER_NO is sorted descending, which fixes the row order that the round trip below must
        ' reproduce.
        Query.OutputList.Add("Vision.SA_ORDER.ORDER_NO", csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 1, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_DESCENDING)
        Query.OutputList.Add("Vision.SA_ORDER.CUST_CODE")
        ' The four filters use four forms: an operator inside the value, two values, the <IS NULL>
        ' token and an explicit action; the buffer has to carry each of them.
        Query.FilterList.Add("Vision.SA_ORDER.STATUS", "<<OPEN,CLOSED")
        Query.FilterList.Add("Vision.SA_ORDER.QTY", "2", "3")
        Query.FilterList.Add("Vision.SA_ORDER.ORDER_DATE", "<IS NULL>")
        Query.FilterList.Add("Vision.SA_ORDER.PRICE", "99", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_LESS_THAN)
        Dim Expected = Run(Query)
        ' The rows are the order number and customer code, highest order number first.
        Assert.That(Expected, [Is].EqualTo({"3|C003", "1|C001"}))
        Dim Buffer As String = Nothing
        Dim Result = S.Client.Fenteno.Query.BufferGet(Query, Buffer)
        Assert.That(Result.Item, [Is].Null, GatewayFilterOutputTests.Feedback(Result))
        Dim Back As csDtoQueryItem = Nothing
        Result = S.Client.Fenteno.Query.BufferSet(Buffer, Back)
        ' The buffer text is added to the message, so a refused buffer shows what was written.
        Assert.That(Result.Item, [Is].Null, GatewayFilterOutputTests.Feedback(Result) & " / " & Buffer)
        ' The rebuilt query must select the same rows in the same order.
        Assert.That(Run(Back), [Is].EqualTo(Expected), Buffer)
        Dim Again As String = Nothing
        S.Client.Fenteno.Query.BufferGet(Back, Again)
        ' Getting the buffer again from the rebuilt query must give identical text, so nothing
        ' BufferGet writes is lost by BufferSet.
        Assert.That(Again, [Is].EqualTo(Buffer))
    End Sub

End Class
