Imports Agora.Engine
Imports Agora.Engine.csDtoQuery

''' <summary>
''' SQL text to query and back through csAgora.DTO.Query as the gateway (018) and the web service
''' (036) call it: ConvertQueryToSQL writes the engine's SQL, ConvertSQLToQueryNoValidation reads
''' it back through AlriVikqlParser on the GOLD engine and the shipped grammar FENTENO-SQL.cgt.
''' Neither call goes through the started engine, so no licence state is needed.
''' </summary>
<TestFixture()>
Public Class SqlQueryConversionTests

    ' Some engine enums hold other spellings of a member as aliases (same value): name a value by
    ' its first declared member, as Enum.ToString may give any of them.
    Friend Shared Function EnumName(ByVal Value As [Enum]) As String
        ' Returns the name of the first public static field whose boxed value equals Value. Enum
        ' members are the type's only public static fields, and Equals on a boxed enum compares
        ' both type and number, so an alias with the same number also matches.
        For Each Field In Value.GetType().GetFields(Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static)
            If Field.GetValue(Nothing).Equals(Value) Then Return Field.Name
        Next
        ' Reached only when no member carries the value, such as a number cast into the enum that
        ' no member declares; ToString then gives that number as text.
        Return Value.ToString()
    End Function

    ''' <summary>
    ''' With the defaults, the item has no aggregate and SortIndex 0, which reads back as unsorted
    ''' and IS_ASCENDING.
    ''' </summary>
    Private Shared Function Output(ByVal CodePath As String, Optional ByVal Extract As LS_QUERY_OUTPUT_EXTRACT_TYPE = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, Optional ByVal SortIndex As Short = 0) As csDtoQueryOutputItem
        Return New csDtoQueryOutputItem With {.CodePath = CodePath, .ExtractType = Extract, .SortIndex = SortIndex}
    End Function

    ''' <summary>
    ''' Value is always a two-element array. Single-value actions keep "" in the second slot, so the
    ''' assertions below compare Value(1) with "".
    ''' </summary>
    Private Shared Function Filter(ByVal CodePath As String, ByVal Action As LS_QUERY_FILTER_ACTION, ByVal Value1 As String, Optional ByVal Value2 As String = "") As csDtoQueryFilterItem
        Return New csDtoQueryFilterItem(CodePath) With {.Action = Action, .Value = {Value1, Value2}}
    End Function

    ''' <summary>
    ''' Parses one statement and fails the test on any feedback, with the SQL in the message. The
    ''' query comes back through the second argument of the call.
    ''' </summary>
    Private Shared Function Read(ByVal Sql As String) As csDtoQueryItem
        Dim Query As csDtoQueryItem = Nothing
        ' A fresh csAgora per call, so no parse shares state with an earlier one.
        Dim Feedback = New csAgora().DTO.Query.ConvertSQLToQueryNoValidation(Sql, Query)
        Assert.That(Feedback.Item, [Is].Null, "feedback on " & Sql)
        Return Query
    End Function

    <Test()>
    Public Sub QueryConvertsToSqlAndBack()
        Dim Agora As New csAgora()
        Dim Query As New csDtoQueryItem(LS_QUERY_MODE.IS_DETAIL_REPORT, "SALES", "ORDERS")
        Query.FilterList.TopMode = LS_QUERY_TOP.IS_PERCENT
        Query.FilterList.Top = 10
        ' The sort indexes are 2, -1 and 0. On the way back, -1 becomes SortIndex 1 with
        ' IS_DESCENDING: the sign carries the direction and the magnitude carries the order.
        Query.OutputList.Item = {Output("SALES.ORDERS.CUSTOMER", SortIndex:=2),
                                 Output("SALES.ORDERS.AMOUNT", LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_SUM, -1),
                                 Output("SALES.ORDERS.DISCOUNT", LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX)}
        ' The alias and ReverseSign are asserted after the round trip. Format is set but not
        ' compared below.
        Query.OutputList.Item(1).Alaise = "Total"
        Query.OutputList.Item(1).Format = "#,##0.00"
        Query.OutputList.Item(2).ReverseSign = True
        Query.FilterList.Item = {Filter("SALES.ORDERS.REGION", LS_QUERY_FILTER_ACTION.IS_EQUAL, "North"),
                                 Filter("SALES.ORDERS.DATE", LS_QUERY_FILTER_ACTION.IS_BETWEEN, "20260101", "20261231"),
                                 Filter("SALES.ORDERS.CUSTOMER", LS_QUERY_FILTER_ACTION.IS_LIKE, "A%"),
                                 Filter("SALES.ORDERS.AMOUNT", LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL, "0")}
        ' The brackets open before the date filter and close after the customer filter. The
        ' comparison below covers only path, action and values, so the grouping changes the SQL
        ' text but is not checked.
        Query.FilterList.Item(1).BracketOpening = 1
        Query.FilterList.Item(2).BracketClosing = 1

        Dim Sql As String = Nothing
        ' A Nothing feedback list is success, and Sql then holds the generated text.
        Assert.That(Agora.DTO.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)
        Dim Back As csDtoQueryItem = Nothing
        Dim Feedback = Agora.DTO.Query.ConvertSQLToQueryNoValidation(Sql, Back)

        Assert.That(Feedback.Item, [Is].Null, Sql)
        ' CObj makes the literal an Object array, so the mixed enum, string and integer elements
        ' compare one by one.
        Assert.That({Back.QueryMode, Back.ProductCode, Back.TableCode, Back.FilterList.TopMode, Back.FilterList.Top},
                    [Is].EqualTo({CObj(LS_QUERY_MODE.IS_DETAIL_REPORT), "SALES", "ORDERS", LS_QUERY_TOP.IS_PERCENT, 10}))
        ' Each output becomes one pipe-joined string, so an empty alias shows as two adjacent
        ' pipes. EnumName keeps enum aliases from changing the text.
        Assert.That(Back.OutputList.Item.Select(Function(O) String.Join("|", O.CodePath, EnumName(O.ExtractType), O.ReverseSign, O.Alaise, O.SortIndex, EnumName(O.SortMode))),
                    [Is].EqualTo({"SALES.ORDERS.CUSTOMER|IS_NONE|False||2|IS_ASCENDING",
                                  "SALES.ORDERS.AMOUNT|IS_DISTINCT_SUM|False|Total|1|IS_DESCENDING",
                                  "SALES.ORDERS.DISCOUNT|IS_MAX|True||0|IS_ASCENDING"}))
        ' Value(1) is "" for every action except IS_BETWEEN, so only the date line ends in a
        ' value.
        Assert.That(Back.FilterList.Item.Select(Function(F) String.Join("|", F.CodePath, EnumName(F.Action), F.Value(0), F.Value(1))),
                    [Is].EqualTo({"SALES.ORDERS.REGION|IS_EQUAL|North|",
                                  "SALES.ORDERS.DATE|IS_BETWEEN|20260101|20261231",
                                  "SALES.ORDERS.CUSTOMER|IS_LIKE|A%|",
                                  "SALES.ORDERS.AMOUNT|IS_NOT_EQUAL|0|"}))
    End Sub

    <Test()>
    Public Sub AFilterValueWithAQuoteConvertsToSqlAndBack()
        Dim Agora As New csAgora()
        Dim Query As New csDtoQueryItem(LS_QUERY_MODE.IS_DETAIL_REPORT, "SALES", "ORDERS")
        Query.OutputList.Item = {Output("SALES.ORDERS.CUSTOMER")}
        Query.FilterList.Item = {Filter("SALES.ORDERS.CUSTOMER", LS_QUERY_FILTER_ACTION.IS_EQUAL, "O'Brien")}
        Dim Sql As String = Nothing
        Assert.That(Agora.DTO.Query.ConvertQueryToSQL(Query, Sql).Item, [Is].Null)
        ' The test passes only if the writer quotes the apostrophe inside the SQL literal and the
        ' reader turns it back into the same single character.
        Assert.That(Read(Sql).FilterList.Item(0).Value(0), [Is].EqualTo("O'Brien"))
    End Sub

    ''' <summary>
    ''' The three cases are a missing table name, a trailing semicolon and an unclosed comment. Each
    ''' message ends in a line feed.
    ''' </summary>
    <TestCase("SELECT [S.O.A] FROM WHERE [S.O.A] = '1'", "Internal error Expecting one of the following tokens: Id, " & vbLf)>
    <TestCase("SELECT [S.O.A] FROM [S.O] WHERE [S.O.A] = '1';", "Internal error Cannot Recognize Token ';'" & vbLf)>
    <TestCase("SELECT [S.O.A] /*FORMAT=0 FROM [S.O]", "Internal error Unexpected End of file" & vbLf)>
    Public Sub MalformedSqlReturnsTheParserFeedback(ByVal Sql As String, ByVal Message As String)
        Dim Query As New csDtoQueryItem()
        Dim Feedback = New csAgora().DTO.Query.ConvertSQLToQueryNoValidation(Sql, Query)
        ' Exactly one item, of the internal-error category. Both sides build the category text
        ' with the same & expression, so the match does not depend on how the enum converts to
        ' text.
        Assert.That(Feedback.Item.Select(Function(F) F.Category & ":" & F.UserMessage),
                    [Is].EqualTo({csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL & ":" & Message}))
        ' The caller's query is left as it was.
        Assert.That(Query.ProductCode, [Is].EqualTo(""))
    End Sub

    <Test()>
    Public Sub PredicatesAreEncodedAsTheEngineKeepsThem()
        ' The last bracket segment is the table and the rest is the product, so [A.B.T] gives
        ' product A.B and table T. SELECT * gives the single output path "*".
        Dim Query = Read("SELECT * FROM [A.B.T] WHERE [a] IN (1, 'x', 2.5) OR [b] IS NULL AND [c] NOT IS NULL AND [d] NOT LIKE 'z%' AND [e] <= 3")
        Assert.That({Query.ProductCode, Query.TableCode, Query.OutputList.Item(0).CodePath}, [Is].EqualTo({"A.B", "T", "*"}))
        ' IN and IS NULL have no action of their own. They come back as IS_NONE, with the value
        ' encoded: "<<" plus the unquoted items joined by commas, or the literal predicate in
        ' angle brackets.
        Assert.That(Query.FilterList.Item.Select(Function(F) String.Join("|", F.CodePath, EnumName(F.Action), F.Value(0))),
                    [Is].EqualTo({"a|IS_NONE|<<1,x,2.5", "b|IS_NONE|<IS NULL>", "c|IS_NONE|<IS NOT NULL>", "d|IS_NOT_LIKE|z%", "e|IS_LESS_THAN_OR_EQUAL_TO|3"}))
    End Sub

    <Test()>
    Public Sub OrderByNamesBracketedColumnsInOrderAndTopCountsRows()
        ' Keywords are accepted in lower case. TOP without PERCENT gives IS_ROWS. ORDER BY [z]
        ' desc takes sort 1, the ordinal 1 points at the first output x and takes sort 2, and the
        ' unbracketed y is left unsorted at 0.
        Dim Query = Read("set querymode summary_report select top 5 [x], count(distinct [y]), [z] from [P.T] order by [z] desc, 1, y")
        Assert.That({CObj(Query.QueryMode), Query.FilterList.TopMode, Query.FilterList.Top},
                    [Is].EqualTo({CObj(LS_QUERY_MODE.IS_SUMMARY_REPORT), LS_QUERY_TOP.IS_ROWS, 5}))
        Assert.That(Query.OutputList.Item.Select(Function(O) String.Join("|", O.CodePath, EnumName(O.ExtractType), O.SortIndex, EnumName(O.SortMode))),
                    [Is].EqualTo({"x|IS_NONE|2|IS_ASCENDING", "y|IS_DISTINCT_COUNT|0|IS_ASCENDING", "z|IS_NONE|1|IS_DESCENDING"}))
    End Sub

    <Test()>
    Public Sub BatchStopsAtTheFirstBadStatement()
        Dim Queries As csDtoQueryItem() = Nothing
        ' The second statement lacks a column list. The third is valid, yet it is never read.
        Dim Feedback = New csAgora().DTO.Query.ConvertSQLToQueryNoValidationBatch({"SELECT [a] FROM [P.T]", "SELECT FROM [P.T]", "SELECT [b] FROM [P.U]"}, Queries)
        ' The single feedback item belongs to the bad statement.
        Assert.That(Feedback.Item.Length, [Is].EqualTo(1))
        Assert.That(Queries(0).TableCode, [Is].EqualTo("T"))
        ' Every slot after the first stays Nothing, including the valid third one.
        Assert.That(Queries.Skip(1), [Is].All.Null)
    End Sub

    <Test()>
    Public Sub AStoredBufferWithASegmentOutputIsRead()
        ' BufferGet writes a segment's function as its number (10000 to 19999).
        Dim Query As csDtoQueryItem = Nothing
        ' The Function element holds the number 10000, which is read back as the IS_SEGMENT
        ' extract type.
        Dim Feedback = New csAgora().DTO.Query.BufferSet("<FentenoQuery><Mode>DETAIL REPORT</Mode><Product>SALES</Product><Table>ORDERS</Table><FilterList></FilterList><OutputList>" &
                                                         "<Item><CodePath>SALES.ORDERS.ACCOUNT</CodePath><Index>1</Index><Function>10000</Function></Item>" &
                                                         "</OutputList></FentenoQuery>", Query)
        ' If evaluates only the branch it picks, so the message expression never touches Item(0)
        ' when Item is Nothing.
        Assert.That(Feedback.Item, [Is].Null, If(Feedback.Item Is Nothing, "", Feedback.Item(0).UserMessage))
        Assert.That(Query.OutputList.Item.Select(Function(O) O.CodePath & "|" & EnumName(O.ExtractType)), [Is].EqualTo({"SALES.ORDERS.ACCOUNT|IS_SEGMENT"}))
    End Sub

    ''' <summary>
    ''' A lookup parameter that no bracketed field precedes (here the row count of TOP) ends the
    ''' grouping with its result; it does not hold it in a loop.
    ''' </summary>
    <Test()>
    Public Sub LookupGroupingEndsOnAParameterOutsideAFilter()
        Dim List As New csDtoQuerySqlList()
        ' The "|::|" markers enclose a "@PARAM|" lookup parameter that sits in the TOP clause, not
        ' next to a bracketed field.
        List.Add("SELECT TOP |::|@PARAM|ROWS|::| [P.T.A] FROM [P.T]")
        Dim Grouping As csDtoQueryLookupSQLGroupingList = Nothing
        ' The call runs on its own thread so that a call that never returns cannot hang the test.
        ' IsBackground keeps a stuck thread from holding the process open.
        Dim Work As New Threading.Thread(Sub() Grouping = New csAgora().DTO.Query.LookupSQLGrouping(List, "@PARAM|", "|::|"))
        Work.IsBackground = True
        Work.Start()
        ' Join returns False when the 60-second wait runs out.
        Assert.That(Work.Join(60000), [Is].True, "the grouping did not end")
        Assert.That(Grouping.Item.Length, [Is].EqualTo(1))
    End Sub

End Class
