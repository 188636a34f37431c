Imports Agora.Engine

''' <summary>
''' The query core's filters and outputs, and the query calls that clients make, through
''' csAgora in local mode behind the licence gate (LocalSession).
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayFilterOutputTests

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
    ''' Flattens a feedback list into one line of "Category: user message developer message" items
    ''' joined by " / "; a null list or a null Item gives "", so the call can serve as an assertion
    ''' message on success too.
    ''' </summary>
    Friend Shared Function Feedback(ByVal List As csDtoQueryFeedBackList) As String
        If List Is Nothing OrElse List.Item Is Nothing Then Return ""
        Return String.Join(" / ", List.Item.Select(Function(i) i.Category.ToString & ": " & i.UserMessage & " " & i.DeveloperMessage))
    End Function

    ''' <summary>
    ''' Joins each record's values with "|", e.g. "C001|Alder Trading", using the invariant culture
    ''' so decimals read the same on any machine; a record set with no Item gives an empty array.
    ''' </summary>
    Friend Shared Function Rows(ByVal Rs As csDtoRecordSet) As String()
        If Rs.Item Is Nothing Then Return {}
        Return Rs.Item.Select(Function(r) String.Join("|", r.Value.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))).ToArray()
    End Function

    <Test>
    Public Sub ASqlWithoutModeFiltersByAListOfValuesAndALikeSearch()
        S = LocalSession.LoggedOn()
        Dim Rs As csDtoRecordSet = Nothing
        ' The IN list keeps C001 and C003 and the LIKE keeps names containing e; the ORDER BY
        ' fixes the row order compared below.
        Dim Result = S.Client.Fenteno.Query.ExecuteSQL("SELECT [CUST_CODE], [CUST_NAME] FROM [Vision.SA_CUSTOMER] WHERE [CUST_CODE] IN ('C001', 'C003') AND [CUST_NAME] LIKE '%e%' ORDER BY [CUST_CODE]", Rs)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Rows(Rs), [Is].EqualTo({"C001|Alder Trading", "C003|Cedar Works"}))
    End Sub

    <Test>
    Public Sub TheEnginesFilterFormsAndAnAggregatedOutputGiveTheirRowsAsABuffer()
        S = LocalSession.LoggedOn()
        Dim A = S.Client.LocalClient.Alchemy
        ' Find returns False on success for both the product and the table, which later Filter and
        ' Output calls rely on.
        Assert.That({A.Product.Find("Vision"), A.Table.Find("SA_CUSTOMER")}, [Is].EqualTo({False, False}))
        Assert.That(A.Filter.IsSqlLikeSearch("*e*"), [Is].True)
        A.Filter.Add("SA_CUSTOMER.CUST_NAME", "*e*", "", 0)
        ' With the *e* filter, this value leaves two customers, both in NORTH, which is the single
        ' row of the buffer checked below.
        A.Filter.Add("SA_CUSTOMER.CUST_CODE", "<><<C002", "", 0)
        Assert.That(A.Filter.Count, [Is].EqualTo(2))
        ' REGION is the grouping output and carries the only non-zero third argument; BALANCE is
        ' summed and CUST_CODE counted within the group.
        A.Output.Add("SA_CUSTOMER.REGION", csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_NONE, 1, csAlchemyConstants.LS_ALCHEMY_SORT.IS_ASCENDING, 0)
        A.Output.Add("SA_CUSTOMER.BALANCE", csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_SUM, 0, csAlchemyConstants.LS_ALCHEMY_SORT.IS_ASCENDING, 0)
        A.Output.Add("SA_CUSTOMER.CUST_CODE", csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_COUNT, 0, csAlchemyConstants.LS_ALCHEMY_SORT.IS_ASCENDING, 0)
        Assert.That(A.System.Execute(), [Is].False)
        Dim Buffer As String = "", Count As Integer
        ' The buffer is tab-separated with CRLF after each line; with these flags a header line of
        ' captions comes first, and Count gives the data rows, one here, not counting the header.
        A.Output.ValuesToBuffer(Buffer, Count, True, False)
        Assert.That(Buffer, [Is].EqualTo("REGION" & vbTab & "BALANCE" & vbTab & "CUST_CODE" & vbCrLf & "NORTH" & vbTab & "1250.50" & vbTab & "2" & vbCrLf))
        Assert.That(Count, [Is].EqualTo(1))
        Assert.That(A.Output.ExtractModeDescGet(csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_SUM), [Is].EqualTo("Sum"))
    End Sub

    <Test>
    Public Sub SuperFieldValuesOfAProductWithoutSuperTableAreEmptyAndOfAnUnknownOneRefused()
        S = LocalSession.LoggedOn()
        Dim Values As csDtoQuerySuperFieldValueList = Nothing
        ' A product without a super table answers with no feedback and a null value list, not an
        ' error.
        Dim Result = S.Client.Fenteno.Query.SuperFieldValuesGet("Vision", Values)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Values.Item, [Is].Null)
        Result = S.Client.Fenteno.Query.SuperFieldValuesGet("NOSUCH", Values)
        ' An unknown product code is refused with a product-code error as the first feedback item.
        Assert.That(Result.Item(0).Category, [Is].EqualTo(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE))
    End Sub

    <Test>
    Public Sub TheProductUsersAreTheProfilesMappedToTheProduct()
        ' Profiles with product mappings are kept by the administrator.
        S = LocalSession.Start("SS5")
        ' The super user is needed for the administrator logon with system and secret0 in
        ' ADMIN_ONLY mode.
        S.SuperUserCreate()
        Dim Message As String = "", Developer As String = ""
        Assert.That(S.Dismissing(Function() S.Client.Users.Logon("system", "secret0", csDtoUser.LS_USER_VALIDATE_MODE.ADMIN_ONLY, 0, Message, Developer)), [Is].EqualTo(csDtoUser.LS_USER_VALIDATE.OK), Message)
        Dim Profile = S.Client.UserProfile.Find(csEngineConstants.LE_USER_PROFILE_CODE_ADMIN)
        ' The SS5 entry is found by code in upper case, so the mapping is set whatever case the
        ' profile holds.
        Dim Product = Profile.Settings.Products.Item.First(Function(p) p.Code.ToUpper = "SS5")
        Product.Mapping.UserCode = "anna.db"
        Product.Mapping.UserName = "Anna in the database"
        ' The administrator profile, with its SS5 mapping changed, is created again under a new
        ' code and description.
        Profile.Code = "ANALYST"
        Profile.Description = "Analysts"
        Assert.That(S.Dismissing(Function() S.Client.UserProfile.Create(Profile, Message)), [Is].True, Message)
        Dim Rs As csDtoRecordSet = Nothing
        ' The SYSUSERS table of the Vision product lists each profile mapped to the product given
        ' in the /SYSUSERS/Product filter.
        Dim Result = S.Client.Fenteno.Query.ExecuteSQL("SELECT * FROM [VISION.SYSUSERS] WHERE [/SYSUSERS/Product]='SS5'", Rs)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        ' One row: the mapped user code and name, the profile code and description, then the
        ' product code as the profile stores it.
        Assert.That(Rows(Rs), [Is].EqualTo({"anna.db|Anna in the database|ANALYST|Analysts" & "|" & Product.Code}))
        Result = S.Client.Fenteno.Query.ExecuteSQL("SELECT * FROM [VISION.SYSUSERS] WHERE [/SYSUSERS/Product]='Vision'", Rs)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        ' No profile is mapped to Vision, so its query returns no rows and no error.
        Assert.That(Rows(Rs), [Is].Empty)
    End Sub

    <Test>
    Public Sub AFilterValueTooLongOrWithAnUnknownOperatorIsRefused()
        S = LocalSession.LoggedOn()
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_CUSTOMER")
        Query.OutputList.Add("Vision.SA_CUSTOMER.CUST_CODE")
        ' The fifteen-character value is refused with a message about its length.
        Query.FilterList.Add("Vision.SA_CUSTOMER.REGION", "NORTHNORTHNORTH", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Rs As csDtoRecordSet = Nothing
        Dim Result = S.Client.Fenteno.Query.Execute(Query, Rs)
        Assert.That(Result.Item(0).Category, [Is].EqualTo(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_VALUE), Feedback(Result))
        Assert.That(Result.Item(0).UserMessage, Does.Contain("longer"))
        ' The value now carries its own operator and the action is cleared, so the engine must
        ' parse "=>" from the value, and it does not know that operator.
        Query.FilterList.Item(0).Value(0) = "=>NORTH"
        Query.FilterList.Item(0).Action = csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NONE
        Result = S.Client.Fenteno.Query.Execute(Query, Rs)
        Assert.That(Result.Item(0).Category, [Is].EqualTo(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_VALUE), Feedback(Result))
        Assert.That(Result.Item(0).UserMessage, Does.Contain("Unknown comparison operator"))
    End Sub

End Class
