Imports Agora.Engine

''' <summary>
''' The gateway's job groups through csAgora in local mode, against the engine started behind its
''' licence gate on the sample database (LocalSession).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewaySessionTests

    Private S As LocalSession

    ''' <summary>
    ''' Stopping the session here ends the engine even when a test fails partway.
    ''' </summary>
    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    ''' <summary>
    ''' The feedback items are joined into one text for the assertion message. An empty list is also
    ''' what success looks like, since the tests expect Result.Item to be Nothing.
    ''' </summary>
    Private Shared Function Feedback(ByVal List As csDtoQueryFeedBackList) As String
        If List Is Nothing OrElse List.Item Is Nothing Then Return ""
        Return String.Join(" / ", List.Item.Select(Function(i) i.Category.ToString & ": " & i.UserMessage & " " & i.DeveloperMessage))
    End Function

    <Test>
    Public Sub ASessionLogsOnValidatesLogsOffAndShutsDown()
        ' Start opens a session without any logon, so both flags must already be true before ANNA
        ' logs on.
        S = LocalSession.Start()
        Dim a = S.Client
        Assert.That({a.System.SessionActive, a.System.SessionIsValid()}, [Is].EqualTo({True, True}))
        Dim Message As String = "", Developer As String = ""
        ' Dismissing runs the call while the engine's message boxes are closed. A wrong password
        ' must give any result other than OK.
        Assert.That(S.Dismissing(Function() a.Users.Validate("ANNA", "wrong", csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, False, Message)), [Is].Not.EqualTo(csDtoUser.LS_USER_VALIDATE.OK))
        Assert.That(S.Dismissing(Function() a.Users.Logon("ANNA", "secret1", csDtoUser.LS_USER_VALIDATE_MODE.NORMAL, 0, Message, Developer)), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message & " / " & Developer)
        Assert.That(a.Users.LogonDone, [Is].True)
        ' Logoff comes before shutdown. After shutdown SessionActive must turn False.
        Assert.That(S.Dismissing(Function() a.Users.Logoff("ANNA", Message, Developer)), [Is].True, Message & " / " & Developer)
        Assert.That(S.Dismissing(Function() a.System.SessionShutdown(Message)), [Is].True, Message)
        Assert.That(a.System.SessionActive, [Is].False)
    End Sub

    <Test>
    Public Sub AFentenoQueryReturnsTheSampleRows()
        S = LocalSession.LoggedOn()
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        ' An ascending sort on CUST_CODE fixes the row order, so the rows can be compared with an
        ' ordered array.
        Query.OutputList.Add("CUST_CODE", csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 1, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING)
        Query.OutputList.Add("CUST_NAME")
        Dim Rows As csDtoRecordSet = Nothing
        Dim Result = S.Client.Fenteno.Query.Execute(Query, Rows)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        ' Each row gives its first two values joined, e.g. "C001|Alder Trading".
        Assert.That(Rows.Item.Select(Function(r) CStr(r.Value(0)) & "|" & CStr(r.Value(1))).ToArray(),
                    [Is].EqualTo({"C001|Alder Trading", "C002|Birch Supplies", "C003|Cedar Works"}))
    End Sub

    <Test>
    Public Sub AQueryConvertsToSqlAndBack()
        S = LocalSession.LoggedOn()
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_CODE")
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "NORTH", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Sql As String = Nothing
        ' The query is turned into SQL and parsed back. Product, table, first output path and
        ' first filter value must survive the round trip.
        Dim Result = S.Client.Fenteno.Query.ConvertQueryToSQL(Query, Sql)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Dim Back As csDtoQueryItem = Nothing
        Result = S.Client.Fenteno.Query.ConvertSQLToQuery(Sql, Back)
        Assert.That(Result.Item, [Is].Null, Feedback(Result) & " / " & Sql)
        Assert.That({Back.ProductCode, Back.TableCode, Back.OutputList.Item(0).CodePath, Back.FilterList.Item(0).Value(0)},
                    [Is].EqualTo({"Vision", "SA_CUSTOMER", "Vision.SA_CUSTOMER.CUST_CODE", "NORTH"}))
    End Sub

    <Test>
    Public Sub AQueryAndItsSqlAreValidatedAndTheLookupsListFieldValuesAndOpenTables()
        S = LocalSession.LoggedOn()
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_CODE")
        Assert.That(S.Client.Fenteno.Query.Validate(Query).Item, [Is].Null)
        Dim Sql As String = Nothing
        S.Client.Fenteno.Query.ConvertQueryToSQL(Query, Sql)
        ' The SQL made from a valid query must itself pass ValidateSQL, with the SQL appended to
        ' any failure text.
        Dim Result = S.Client.Fenteno.Query.ValidateSQL(Sql)
        Assert.That(Result.Item, [Is].Null, Feedback(Result) & " / " & Sql)
        Dim Lookup As csDtoLookup = Nothing
        ' REGION's lookup is a dynamic list of its values, here NORTH and SOUTH.
        Result = S.Client.Fenteno.Query.FieldLookupGet(Query, "Vision.SA_CUSTOMER.REGION", Lookup)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Lookup.CodePath, [Is].EqualTo("Vision.SA_CUSTOMER.REGION"))
        Assert.That(Lookup.Category, [Is].EqualTo(csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST))
        Assert.That(DirectCast(Lookup.Details, csDtoLookupDynamicList).Item.Select(Function(i) i.Value(0)), [Is].EqualTo({"NORTH", "SOUTH"}))
        ' The catalogue's tables carry no filter group, so no query mode opens them: hidden.
        Dim Tables As csDtoLookup = Nothing
        ' The table lookup still succeeds and has the table data type, but its list is empty.
        Result = S.Client.Fenteno.Query.TableLookupGet(Query, Tables)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Tables.DataType, [Is].EqualTo(csDtoLookup.LS_LOOKUP_DATATYPE.IS_TABLE))
        Assert.That(DirectCast(Tables.Details, csDtoLookupDynamicList).Item, [Is].Empty)
    End Sub

    <Test>
    Public Sub AnUnknownFieldFailsValidationAndHasNoLookup()
        S = LocalSession.LoggedOn()
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.NO_SUCH_FIELD")
        ' An unknown field gives feedback items, not Nothing.
        Assert.That(S.Client.Fenteno.Query.Validate(Query).Item, [Is].Not.Empty)
        Dim Sql As String = Nothing
        ' SQL is still produced for the bad query, and ValidateSQL must flag it too.
        S.Client.Fenteno.Query.ConvertQueryToSQL(Query, Sql)
        Assert.That(S.Client.Fenteno.Query.ValidateSQL(Sql).Item, [Is].Not.Empty, Sql)
        ' The output path is corrected so that only the lookup's own path is unknown. That path
        ' gives ERROR_CODEPATH and leaves Lookup as Nothing.
        Query.OutputList.Item(0).CodePath = "Vision.SA_CUSTOMER.CUST_CODE"
        Dim Lookup As csDtoLookup = Nothing
        Dim Result = S.Client.Fenteno.Query.FieldLookupGet(Query, "Vision.SA_CUSTOMER.NO_SUCH_FIELD", Lookup)
        Assert.That(Result.Item(0).Category, [Is].EqualTo(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_CODEPATH), Feedback(Result))
        Assert.That(Lookup, [Is].Null)
    End Sub

    <Test>
    Public Sub AServerStoreValueIsSetReadAndDeleted()
        S = LocalSession.LoggedOn()
        Dim Server = S.Client.Store.Server
        ' ValueGet returns the given default "none" while no value is stored. A value left over
        ' from an earlier run would fail this first check.
        Assert.That(Server.ValueGet("AGTEST", "Colour", "none"), [Is].EqualTo("none"))
        Assert.That(Server.ValueSet("AGTEST", "Colour", "green"), [Is].True)
        Assert.That(Server.ValueGet("AGTEST", "Colour", "none"), [Is].EqualTo("green"))
        ' After Delete the default comes back, which shows the value is really gone.
        Assert.That(Server.Delete("AGTEST", "Colour"), [Is].True)
        Assert.That(Server.ValueGet("AGTEST", "Colour", "none"), [Is].EqualTo("none"))
    End Sub

    <Test>
    Public Sub TreeHierarchyNodesAreAddedAndFound()
        S = LocalSession.LoggedOn()
        Dim Tree = S.Client.TreeHierarchy
        ' Category 3 is used both for adding and for finding, so nodes are stored and searched
        ' within one category.
        Dim Root As New csDtoTreeHierarchyList With {.Item = {New csDtoTreeHierarchyItem With {.Category = 3, .Code = "ROOT", .Title = "Reports"}}}
        Assert.That(Tree.Add(Root), [Is].True)
        ' The child's ParentID is read from the root after Add, so Add must have written the new
        ' NodeID back into the item.
        Dim Children As New csDtoTreeHierarchyList With {.Item = {New csDtoTreeHierarchyItem With {.Category = 3, .ParentID = Root.Item(0).NodeID, .Code = "A", .Title = "Sales"}}}
        Assert.That(Tree.Add(Children), [Is].True)
        Assert.That(Tree.FindChildren(3, Root.Item(0).NodeID).Item.Select(Function(n) n.Title), [Is].EqualTo({"Sales"}))
        ' ModifiedBy records the logged-on user, ANNA.
        Assert.That(Tree.Find(3, Children.Item(0).NodeID).ModifiedBy, [Is].EqualTo("ANNA"))
    End Sub

End Class
