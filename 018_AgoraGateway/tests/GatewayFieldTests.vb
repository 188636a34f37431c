Imports Agora.Engine

''' <summary>
''' The engine's field and lookup members through the client path (LocalSession behind the gate):
''' the gateway's query sections and the Alchemy wrappers that csAgora hands on, on the sample
''' product's orders, whose lookups and calculated field the engine reads from the catalogue.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayFieldTests

    Private S As LocalSession

    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    ''' <summary>
    ''' Joins every feedback item into one line for assertion messages. An absent list or item array
    ''' gives "".
    ''' </summary>
    Private Shared Function Feedback(ByVal List As csDtoQueryFeedBackList) As String
        If List Is Nothing OrElse List.Item Is Nothing Then Return ""
        Return String.Join(" / ", List.Item.Select(Function(i) i.Category.ToString & ": " & i.UserMessage & " " & i.DeveloperMessage))
    End Function

    Private Function Alchemy() As csAlchemyPublic
        Return S.Client.LocalClient.Alchemy
    End Function

    ''' <summary>
    ''' A single ORDER_NO output gives a query that validates. Tests add to it or use it as the
    ''' context for field calls.
    ''' </summary>
    Private Shared Function Orders(Optional ByVal Mode As csDtoQuery.LS_QUERY_MODE = csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT) As csDtoQueryItem
        Dim Query As New csDtoQueryItem(Mode, "Vision", "SA_ORDER")
        Query.OutputList.Add("SA_ORDER.ORDER_NO")
        Return Query
    End Function

    ''' <summary>
    ''' Field details are asked in the context of the orders query and fail the test on any
    ''' feedback.
    ''' </summary>
    Private Function Details(ByVal CodePath As String) As csDtoFieldItem
        Dim Field As csDtoFieldItem = Nothing
        Dim Result = S.Client.Fenteno.Query.FieldDetailsGet(Orders(), CodePath, Field)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Return Field
    End Function

    Private Function LookupRows(ByVal CodePath As String) As String()
        Return LookupRows(S, CodePath)
    End Function

    ''' <summary>The rows of a field's lookup (Find, Eof, RowValue, MoveNext), columns joined by "|".</summary>
    Friend Shared Function LookupRows(ByVal S As LocalSession, ByVal CodePath As String) As String()
        Dim Lookup = S.Client.LocalClient.Alchemy.LookupDetails
        Dim Rows As New List(Of String)
        ' False from Find is success. It positions the lookup cursor that Eof, the column reads
        ' and MoveNext then walk.
        Assert.That(Lookup.Find(CodePath), [Is].False, S.Client.LocalClient.Engine.System.SilentRunningErrorMessage)
        Do Until Lookup.Eof()
            ' Columns are numbered from 1, so Range(1, ColumnCount) covers every column, read
            ' through the lookup's Short-indexed default member.
            Rows.Add(String.Join("|", Enumerable.Range(1, Lookup.ColumnCount()).Select(Function(c) Lookup(CShort(c)))))
            Lookup.MoveNext()
        Loop
        Return Rows.ToArray()
    End Function

    <Test>
    Public Sub AForeignKeyIsATableLookupOfTheReferencedCodesAndNames()
        S = LocalSession.LoggedOn()
        Dim Field = Details("SA_ORDER.REGION")
        ' The referenced table's code and name columns make a dynamic list, not a fixed one.
        Assert.That(Field.Attributes.LookupCategory, [Is].EqualTo(csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_LIST))
        Assert.That({Alchemy().Field.HasLookup("SA_ORDER.REGION"), Alchemy().Field.HasLookupFixed("SA_ORDER.REGION")}, [Is].EqualTo({True, False}))
        Assert.That(Alchemy().Field.LookupDescription("SA_ORDER.REGION"), [Is].EqualTo("SA_REGION"))
        Assert.That(LookupRows("SA_ORDER.REGION"), [Is].EqualTo({"NORTH|Northern region", "SOUTH|Southern region"}))
        ' These members describe the lookup that the last Find opened, here the one LookupRows
        ' just read.
        Assert.That({Alchemy().LookupDetails.Title, Alchemy().LookupDetails.ColumnDescription(1S), Alchemy().LookupDetails.ColumnDescription(2S)}, [Is].EqualTo({"SA_REGION", "REGION_CODE", "REGION_NAME"}))
    End Sub

    <Test>
    Public Sub AKeysFurtherColumnFiltersItsLookupByTheQuerysValue()
        S = LocalSession.LoggedOn()
        Dim Query = Orders()
        ' Validate makes this query the context for the field calls that follow, so its REGION
        ' filter value reaches the customer lookup.
        Query.FilterList.Add("SA_ORDER.REGION", "NORTH", csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL)
        Dim Result = S.Client.Fenteno.Query.Validate(Query)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(Alchemy().Field.IsLookupDriver("SA_ORDER.REGION"), [Is].True)
        ' Only the customers of the NORTH region remain.
        Assert.That(LookupRows("SA_ORDER.CUST_CODE"), [Is].EqualTo({"C001|Alder Trading", "C003|Cedar Works"}))
        ' Without a value for the region, every customer.
        Result = S.Client.Fenteno.Query.Validate(Orders())
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        Assert.That(LookupRows("SA_ORDER.CUST_CODE"), [Is].EqualTo({"C001|Alder Trading", "C002|Birch Supplies", "C003|Cedar Works"}))
    End Sub

    <Test>
    Public Sub AnEnumColumnIsAFixedLookupThatAllowsAllOnlyWithSeveralValues()
        S = LocalSession.LoggedOn()
        Dim Field = Details("SA_ORDER.STATUS")
        ' AllowALL is False on the field's rules, and the list comes from the column's enumerated
        ' values.
        Assert.That({Field.Attributes.LookupCategory, CObj(Field.Rules.AllowALL)}, [Is].EqualTo({csDtoLookup.LS_LOOKUP_CATEGORY.IS_FIXED_LIST, CObj(False)}))
        Assert.That(Alchemy().Field.HasLookupFixed("SA_ORDER.STATUS"), [Is].True)
        Assert.That({Alchemy().Field.LookupAllowsALL("SA_ORDER.STATUS", False), Alchemy().Field.LookupAllowsALL("SA_ORDER.STATUS", True)}, [Is].EqualTo({True, False}))
        ' Each fixed-list row repeats the enum value in all three of its columns.
        Assert.That(LookupRows("SA_ORDER.STATUS"), [Is].EqualTo({"OPEN|OPEN|OPEN", "SHIPPED|SHIPPED|SHIPPED", "CLOSED|CLOSED|CLOSED"}))
    End Sub

    <Test>
    Public Sub AGeneratedColumnIsACalculatedFieldWithItsFormula()
        S = LocalSession.LoggedOn()
        Dim Field = Details("SA_ORDER.AMOUNT")
        ' The generated column appears as a UDO field that filters by range.
        Assert.That({Field.Category, Field.Rules.FilterMode}, [Is].EqualTo({CObj(csDtoFieldItem.LS_FIELD_CATEGORY.IS_UDO), CObj(csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_RANGE)}))
        ' The stored formula may quote column names with backquotes, so they are removed before
        ' comparing.
        Assert.That(Alchemy().Field.CalculatedGetFormula("SA_ORDER.AMOUNT").Replace("`", ""), [Is].EqualTo("QTY * PRICE"))
        Assert.That(Alchemy().Field.CalculatedGetFormat("SA_ORDER.AMOUNT"), [Is].EqualTo(csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY))
        Assert.That(Alchemy().Field.CubeCategory("SA_ORDER.AMOUNT"), [Is].EqualTo(csAlchemyConstants.LS_ALCHEMY_FIELD_CUBE_CATEGORY.IS_MEASURES))
        ' An ordinary column has no formula, and the call returns "".
        Assert.That(Alchemy().Field.CalculatedGetFormula("SA_ORDER.QTY"), [Is].Empty)
        Dim Query = Orders()
        Query.OutputList.Add("SA_ORDER.AMOUNT")
        Dim Rows As csDtoRecordSet = Nothing
        Dim Result = S.Client.Fenteno.Query.Execute(Query, Rows)
        Assert.That(Result.Item, [Is].Null, Feedback(Result))
        ' AMOUNT is the second output, after ORDER_NO, so its values are at Value(1), one per row
        ' in the returned order.
        Assert.That(Rows.Item.Select(Function(r) CDec(r.Value(1))), [Is].EqualTo({30D, 99.5D, 10.5D}))
    End Sub

    <Test>
    Public Sub ANewCalculatedFieldCarriesItsDefinitionInItsCodePath()
        S = LocalSession.LoggedOn()
        ' The description, formula, format and filter flag are written into the path itself, and
        ' the getters below read them back from that path alone.
        Dim Path = Alchemy().Field.CalculatedCreateCodePath("Margin", "AMOUNT * 0.1", csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, False)
        Assert.That({Alchemy().Field.CalculatedGetDescription(Path), Alchemy().Field.CalculatedGetFormula(Path)}, [Is].EqualTo({"Margin", "AMOUNT * 0.1"}))
        Assert.That(Alchemy().Field.CalculatedGetFormat(Path), [Is].EqualTo(csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE))
        Assert.That(Alchemy().Field.CalculatedAllowFilter(Path), [Is].False)
        ' Without the last argument, the created path allows filtering.
        Assert.That(Alchemy().Field.CalculatedAllowFilter(Alchemy().Field.CalculatedCreateCodePath("Margin", "AMOUNT * 0.1", csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE)), [Is].True)
    End Sub

    <Test>
    Public Sub AFieldsRulesFollowItsTableAndCode()
        S = LocalSession.LoggedOn()
        ' Validate sets the query context that the field members below answer against.
        Assert.That(S.Client.Fenteno.Query.Validate(Orders()).Item, [Is].Null)
        With Alchemy().Field
            Assert.That(.DescriptionExtended("SA_ORDER.CUST_CODE"), [Is].EqualTo("Customer who placed the order"))
            ' With no extended description, the field's code is returned.
            Assert.That(.DescriptionExtended("SA_ORDER.QTY"), [Is].EqualTo("QTY"))
            ' A field of the query's own table holds one value a row; one of another table may not.
            Assert.That({.IsFilterOnceOnly("SA_ORDER.QTY"), .IsFilterOnceOnly("SA_CUSTOMER.REGION")}, [Is].EqualTo({True, False}))
            Assert.That({.IsRequiredInOutputAll("SA_ORDER.QTY", 1), .IsRequiredInOutputAll("SA_ORDER.QTY", 0)}, [Is].EqualTo({True, False}))
            Assert.That({.IsPlaceHolder("SA_ORDER.UE_###"), .IsPlaceHolder("SA_ORDER.QTY")}, [Is].EqualTo({True, False}))
            Assert.That({.IsGroup("SA_ORDER.QTY"), .IsJoinLookup("SA_ORDER.REGION"), .Manditory("SA_ORDER.QTY", True)}, [Is].EqualTo({False, False, False}))
            ' Offsets built on "#" count as relative periods. A literal date does not, and neither
            ' does any value on a non-date field.
            Assert.That({.IsRelativePeriod("SA_ORDER.ORDER_DATE", "#(-3)"), .IsRelativePeriod("SA_ORDER.ORDER_DATE", "1month(-3),1.5years(#)"),
                         .IsRelativePeriod("SA_ORDER.ORDER_DATE", "2024-01-31"), .IsRelativePeriod("SA_ORDER.QTY", "#")}, [Is].EqualTo({True, True, False, False}))
            ' In partial tree mode only the tree's own fields pass the check (True is the failure).
            Dim Tree As New Windows.Forms.TreeView
            Tree.Nodes.Add("SA_ORDER.QTY", "Qty")
            ' The second argument Nothing turns the partial-tree check off, so PRICE passes.
            Assert.That({.CodeCheckPartialTreeMode("SA_ORDER.QTY", Tree), .CodeCheckPartialTreeMode("SA_ORDER.PRICE", Tree), .CodeCheckPartialTreeMode("SA_ORDER.PRICE", Nothing)}, [Is].EqualTo({False, True, False}))
        End With
    End Sub

    <Test>
    Public Sub FrontEndKeysNameTheQuerysOutputs()
        S = LocalSession.LoggedOn()
        Dim Query = Orders()
        Query.OutputList.Add("SA_ORDER.QTY")
        ' QTY now appears twice, plain and summed, after ORDER_NO.
        Query.OutputList.Add("SA_ORDER.QTY", csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM)
        Assert.That(S.Client.Fenteno.Query.Validate(Query).Item, [Is].Null)
        With Alchemy().Field
            ' A front-end key "path|extract|index" splits into its base path, extract mode and
            ' occurrence index. Both sides use CStr, so the enum compares by the same text.
            Assert.That({.CodePathGetBaseKey("SA_ORDER.QTY|IS_SUM|1"), CStr(.CodePathGetExtractType("SA_ORDER.QTY|IS_SUM|1")), CStr(.CodePathGetIndex("SA_ORDER.QTY|IS_SUM|1"))},
                        [Is].EqualTo({"SA_ORDER.QTY", CStr(csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_SUM), "1"}))
            ' Gives the output's 1-based position, or 0 when none matches. ORDER_NO is 1, plain
            ' QTY is 2, and summed QTY, keyed by the extract number, is 3. There is no second
            ' summed QTY, and PRICE is not an output, so both give 0.
            Assert.That({.CodePathGetNo("SA_ORDER.QTY"), .CodePathGetNo("SA_ORDER.QTY|" & CInt(csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_SUM)), .CodePathGetNo("SA_ORDER.QTY|IS_SUM|2"), .CodePathGetNo("SA_ORDER.PRICE")},
                        [Is].EqualTo({2S, 3S, 0S, 0S}))
        End With
    End Sub

    <Test>
    Public Sub UnknownFieldsAndDeniedOrMissingTablesAreRefused()
        S = LocalSession.LoggedOn()
        Dim Field As csDtoFieldItem = Nothing
        ' An unknown path comes back as an invalid-code-path feedback item, not as an exception.
        Assert.That(S.Client.Fenteno.Query.FieldDetailsGet(Orders(), "SA_ORDER.NO_SUCH", Field).Item(0).Category, [Is].EqualTo(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INVALID_CODE_PATH))
        Assert.That(Alchemy().LookupDetails.Find("SA_ORDER.NO_SUCH"), [Is].True)
        Assert.That({Alchemy().Field.HasLookup("SA_ORDER.NO_SUCH"), Alchemy().Field.IsFilterOnceOnly("SA_ORDER.NO_SUCH")}, [Is].EqualTo({False, False}))
        Assert.That(Alchemy().Field.DescriptionExtended("SA_ORDER.NO_SUCH"), [Is].Empty)

        ' The sample's tables open no query mode in their filter group: denied to a report, open to a prompt.
        Assert.That(S.Client.Fenteno.Query.Validate(Orders()).Item, [Is].Null)
        ' AccessDenied answers for the query that was validated last, so it changes with that
        ' query's mode.
        Assert.That(Alchemy().Table.AccessDenied("SA_ORDER"), [Is].True)
        Assert.That(S.Client.Fenteno.Query.Validate(Orders(csDtoQuery.LS_QUERY_MODE.IS_PROMPT)).Item, [Is].Null)
        Assert.That(Alchemy().Table.AccessDenied("SA_ORDER"), [Is].False)
        Assert.That(Alchemy().Table.AccessDenied("NO_SUCH_TABLE"), [Is].True)

        ' A lookup whose table is gone finds nothing and says which table is missing.
        LocalSession.SqlRun(LocalSession.SERVER & ";Database=" & S.DATABASE, "SET FOREIGN_KEY_CHECKS = 0;DROP TABLE SA_REGION")
        ' Find returns True (failure) and the cursor is at Eof at once, while the silent error
        ' text names the missing table.
        Assert.That(Alchemy().LookupDetails.Find("SA_ORDER.REGION"), [Is].True)
        Assert.That(Alchemy().LookupDetails.Eof(), [Is].True)
        Assert.That(S.Client.LocalClient.Engine.System.SilentRunningErrorMessage, Does.Contain("SA_REGION"))
    End Sub

End Class
