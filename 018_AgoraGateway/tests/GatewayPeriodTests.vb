Imports Agora.Engine

''' <summary>
''' The query core's periods, dates, number formats, query buffers and session state, as a client
''' reaches them through csAgora's Alchemy sections (GUI and System) and its Fenteno queries, in a
''' session started behind the engine's licence gate on the sample database (LocalSession). The
''' sample product's calendar: current period 2024/006, twelve periods a year.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA)>
Public Class GatewayPeriodTests

    ''' <summary>
    ''' The session of the running test, stopped by the TearDown below.
    ''' </summary>
    Private S As LocalSession

    <TearDown>
    Public Sub SessionStop()
        If S IsNot Nothing Then S.Stop()
        S = Nothing
    End Sub

    Private ReadOnly Property Alchemy As csAlchemyPublic
        Get
            ' Read from S on each use, so the property follows the session a test has started.
            Return S.Client.LocalClient.Alchemy
        End Get
    End Property

    ''' <summary>Logged on, with a query on the sample ledger making the product current.</summary>
    Private Sub LedgerQuerySet(Optional ByVal Sql As String = "SET QUERYMODE DETAIL_REPORT SELECT [ENTRY_NO] FROM [Vision.SA_LEDGER]")
        ' A session is started only when the test has none, so a test can call this twice and keep
        ' one session and its state.
        If S Is Nothing Then S = LocalSession.LoggedOn()
        Dim Errors As String = ""
        ' Any text other than IS_OK fails the test with the engine's errors for the query.
        Assert.That(Alchemy.System.QueryBufferSet(Sql, Errors), [Is].EqualTo(csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_OK), Errors)
    End Sub

    ''' <summary>The period range of a calculation type, as the GUI's period event gives it.</summary>
    Private Function PeriodCal(ByVal CalType As String, ByVal Plus1 As Integer, ByVal Plus2 As Integer, ByVal PlusOffset As Integer) As String
        Dim Invalid As Boolean, From As String = "", [To] As String = "", Current As String = ""
        ' The event returns True when it fails; the Invalid flag is filled but not read.
        Dim Failed = CBool(S.Dismissing(Function() Alchemy.GUI.EventPeriodCal(CalType, Plus1, Plus2, PlusOffset, "", Invalid, From, [To], Current)))
        ' Gives "current from-to", e.g. "2024/006 2024/005-2024/006", or "failed".
        Return CStr(IIf(Failed, "failed", Current & " " & From & "-" & [To]))
    End Function

    ''' <summary>The ledger entries of a period range, through a Fenteno query.</summary>
    Private Function LedgerEntries(ByVal From As String, ByVal [To] As String) As String
        Dim PeriodFrom, PeriodTo As Integer
        ' PeriodConvert returns False on success and gives the period as an integer, e.g. 12/2024
        ' as 2024012, year times 1000 plus period; typed codes such as C and C-1 are accepted too.
        Assert.That(Alchemy.System.PeriodConvert(From, PeriodFrom), [Is].False)
        Assert.That(Alchemy.System.PeriodConvert([To], PeriodTo), [Is].False)
        Dim Query As New csDtoQueryItem(csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, "Vision", "SA_LEDGER")
        Query.OutputList.Add("ENTRY_NO", csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 1, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING)
        ' A BETWEEN filter on the PERIOD integer column from the first converted period to the
        ' second.
        Query.FilterList.Add("PERIOD", CStr(PeriodFrom), CStr(PeriodTo), csDtoQuery.LS_QUERY_FILTER_ACTION.IS_BETWEEN, 1)
        Dim Rows As csDtoRecordSet = Nothing
        Dim Result = S.Client.Fenteno.Query.Execute(Query, Rows)
        Assert.That(Result.Item, [Is].Null)
        ' The entry numbers in ascending order, joined by commas.
        Return String.Join(",", Rows.Item.Select(Function(r) CStr(r.Value(0))))
    End Function

    <Test>
    Public Sub AQueryFiltersOnTheCurrentPeriodAndOnAPeriodRelativeToIt()
        LedgerQuerySet()
        ' C with no offsets gives the current period as both ends of the range.
        Assert.That(PeriodCal("C", 0, 0, 0), [Is].EqualTo("2024/006 2024/006-2024/006"))
        ' Only entry 4 is posted in the current period 2024/006.
        Assert.That(LedgerEntries("2024/006", "2024/006"), [Is].EqualTo("4"))
        ' The range from one period back to the current one, and a period typed relative to it.
        Assert.That(PeriodCal("R", -1, 0, 0), [Is].EqualTo("2024/006 2024/005-2024/006"))
        ' C converts to 2024/006, so the range covers 2024/005 and 2024/006 and takes entries 2
        ' and 3 as well.
        Assert.That(LedgerEntries("2024/005", "C"), [Is].EqualTo("2,3,4"))
        ' C-1 is 2024/005 on its own, which holds entries 2 and 3.
        Assert.That(LedgerEntries("C-1", "C-1"), [Is].EqualTo("2,3"))
    End Sub

    <Test>
    Public Sub PeriodCalculationsCrossTheYearAndRefuseUnknownCodesAndPeriodsPastTheMaximum()
        LedgerQuerySet()
        ' The last seven periods reach back into the year before, whose last period is 12.
        Assert.That(PeriodCal("L", 7, 0, 0), [Is].EqualTo("2024/006 2023/012-2024/006"))
        ' Entry 1 lies in 2023/012, so the range from there to 2024/006 takes entries 1 to 5.
        Assert.That(LedgerEntries("2023/012", "2024/006"), [Is].EqualTo("1,2,3,4,5"))
        ' A plus code takes its one offset: the year to date of six periods back.
        Assert.That(PeriodCal("YTD", 3, 3, -6), [Is].EqualTo("2024/006 2023/001-2023/012"))
        ' Q and P are not codes the period event accepts, so each reports failure.
        Assert.That(PeriodCal("Q", 0, 0, 0), [Is].EqualTo("failed"))
        Assert.That(PeriodCal("P", 0, 0, 0), [Is].EqualTo("failed"))
        Dim Period As Integer = -1
        ' Period 13 is past the twelve periods of a year, so the convert fails with True and sets
        ' the period to 0.
        Assert.That(Alchemy.System.PeriodConvert("2024/013", Period), [Is].True)
        Assert.That(Period, [Is].EqualTo(0))
        ' The month-first form is read too: 12/2024 becomes 2024012.
        Assert.That(Alchemy.System.PeriodConvert("12/2024", Period), [Is].False)
        Assert.That(Period, [Is].EqualTo(2024012))
        ' Period 000 is refused in the same way.
        Assert.That(Alchemy.System.PeriodConvert("2024/000", Period), [Is].True)
        ' The period window takes typed periods back in the user's form, and refuses the others.
        Dim From As String = "2024-5", [To] As String = "C+1"
        ' False means both values were accepted; 2024-5 is written back as 2024/005 and C+1, one
        ' after the current 2024/006, as 2024/007.
        Assert.That(Alchemy.System.WindowPeriod(From, [To], False), [Is].False)
        Assert.That({From, [To]}, [Is].EqualTo({"2024/005", "2024/007"}))
        [To] = "2024/099"
        ' Period 099 is past the maximum, so the window refuses the range with True.
        Assert.That(Alchemy.System.WindowPeriod(From, [To], False), [Is].True)
    End Sub

    <Test>
    Public Sub ADateIsResolvedFromItsCode()
        S = LocalSession.LoggedOn()
        ' Every expected date below is built from this one value of today.
        Dim Today = Date.Today
        ' T-1 is yesterday.
        Assert.That(Alchemy.System.DateResolve("T-1"), [Is].EqualTo(Today.AddDays(-1)))
        ' The leading >= is passed over: M+1 resolves to the first day of next month.
        Assert.That(Alchemy.System.DateResolve(">=M+1"), [Is].EqualTo(New Date(Today.Year, Today.Month, 1).AddMonths(1)))
        ' ME resolves to the last day of the current month: the first of next month less one day.
        Assert.That(Alchemy.System.DateResolve("ME"), [Is].EqualTo(New Date(Today.Year, Today.Month, 1).AddMonths(1).AddDays(-1)))
        ' Only the weekday of MON is checked, not which Monday it resolves to.
        Assert.That(Alchemy.System.DateResolve("MON").DayOfWeek, [Is].EqualTo(DayOfWeek.Monday))
        Assert.That(Alchemy.System.DateResolve("2024-02-29"), [Is].EqualTo(New Date(2024, 2, 29)))
        ' An unknown code resolves to Date.MinValue rather than raising an error.
        Assert.That(Alchemy.System.DateResolve("XYZ+1"), [Is].EqualTo(Date.MinValue))
        ' The date window takes the codes as dates; a value that is none is refused and kept.
        Dim From As String = " T ", [To] As String = "T+7"
        ' The blanks round T are passed over, and both codes are written back as yyyy-MM-dd dates.
        Assert.That(Alchemy.System.WindowDate(From, [To], False, False), [Is].False)
        Assert.That({From, [To]}, [Is].EqualTo({Today.ToString("yyyy-MM-dd"), Today.AddDays(7).ToString("yyyy-MM-dd")}))
        [To] = "soon"
        Assert.That(Alchemy.System.WindowDate(From, [To], False, False), [Is].True)
        Assert.That([To], [Is].EqualTo("soon"))
    End Sub

    <Test>
    Public Sub ANumberFormatIsGivenInTheLocalSeparators()
        S = LocalSession.LoggedOn()
        ' The thread's culture is kept and put back in Finally, so later tests run under the
        ' culture they started with.
        Dim Culture = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
            ' Under en-US the normal format with two places is a group pattern with optional
            ' decimals.
            Assert.That(Alchemy.System.NumberFormatGetLocal(csAlchemyConstants.LS_ALCHEMY_NUM_FORMAT.IS_NORMAL, 2), [Is].EqualTo("#,##0.##"))
            Assert.That(Alchemy.System.NumberFormatGetLocal(csAlchemyConstants.LS_ALCHEMY_NUM_FORMAT.IS_CURRENCY_WITH_NO_SYMBOL, 2), [Is].EqualTo("#,##0.00;(#,##0.00)"))
            ' The currency format puts the local symbol in quotes before the number.
            Assert.That(Alchemy.System.NumberFormatGetLocal(csAlchemyConstants.LS_ALCHEMY_NUM_FORMAT.IS_CURRENCY, 0), [Is].EqualTo("""$""#,##0"))
            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("de-DE")
            ' Under de-DE the group and decimal separators swap, so three forced places read
            ' #.##0,000.
            Assert.That(Alchemy.System.NumberFormatGetLocal(csAlchemyConstants.LS_ALCHEMY_NUM_FORMAT.IS_FORCE_DECPLACES, 3), [Is].EqualTo("#.##0,000"))
            Assert.That(Alchemy.System.DecimalSeparater, [Is].EqualTo(","))
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub

    <Test>
    Public Sub AQuerySavedToTheBufferListIsExportedAndImportedBack()
        ' A summary query for the NORTH region, whose balance total the saved copy must reproduce.
        LedgerQuerySet("SET QUERYMODE SUMMARY_REPORT SELECT [REGION], SUM([BALANCE]) AS ""Total"" FROM [Vision.SA_CUSTOMER] WHERE [REGION] = 'NORTH' ORDER BY [REGION]")
        Dim Buffer As String = ""
        ' False from QueryBufferGet means the current query was written to Buffer.
        Assert.That(Alchemy.System.QueryBufferGet(Buffer, True), [Is].False)
        Dim List As String = ""
        ' Adds an entry with row 2, column 3 and tag North to List; the details read below show it
        ' holds the same text as Buffer.
        Assert.That(Alchemy.System.QueryBufferListAdd(List, 2, 3, "North"), [Is].False)
        Alchemy.System.QueryBufferExport(List)

        Dim Back As String = "", Multiple As Boolean, Created As Date
        ' Import gives back the exported list with Multiple set and a creation time within a
        ' minute of now.
        Assert.That(Alchemy.System.QueryBufferImport(Back, Multiple, Created), [Is].False)
        Assert.That({CObj(Back), Multiple}, [Is].EqualTo({CObj(List), True}))
        Assert.That(Created, [Is].EqualTo(Now).Within(TimeSpan.FromMinutes(1)))
        ' Loading the imported list gives one entry, read back by number starting at 1.
        Assert.That(Alchemy.System.QueryBufferListStart(Back), [Is].False)
        Assert.That(Alchemy.System.QueryBufferListCount(), [Is].EqualTo(1))
        Dim Row, Col As Integer, Tag As String = "", Saved As String = ""
        Alchemy.System.QueryBufferListDetails(1, Row, Col, Tag, Saved)
        Assert.That({CObj(Row), Col, Tag, Saved}, [Is].EqualTo({CObj(2), 3, "North", Buffer}))

        ' The saved query runs again as it was.
        LedgerQuerySet(Saved)
        Assert.That(Alchemy.System.Execute(), [Is].False)
        ' Output values are numbered from 1; column 2 carries the caption from the AS alias.
        Assert.That({Alchemy.Output.Value(1), CDec(Alchemy.Output.Value(2)), Alchemy.Output.Caption(2)}, [Is].EqualTo({CObj("NORTH"), 1250.5D, "Total"}))
        Alchemy.Output.MoveNext()
        ' The NORTH filter leaves one summary row, so the output is at Eof after one MoveNext.
        Assert.That(Alchemy.Output.Eof(), [Is].True)

        Alchemy.System.QueryBufferClear()
        ' After QueryBufferClear the import fails with True.
        Assert.That(Alchemy.System.QueryBufferImport(Back, Multiple, Created), [Is].True)
        ' Text that is no buffer list is refused and leaves the list count at 0.
        Assert.That(Alchemy.System.QueryBufferListStart("no list"), [Is].True)
        Assert.That(Alchemy.System.QueryBufferListCount(), [Is].EqualTo(0))
    End Sub

    <Test>
    Public Sub TheTransactionLimitCapsTheRowsOfAQuery()
        LedgerQuerySet("SET QUERYMODE DETAIL_REPORT SELECT [CUST_CODE] FROM [Vision.SA_CUSTOMER] ORDER BY [CUST_CODE]")
        ' The plain limit and the partial lookup limit are kept apart: the getter given
        ' IS_PARTIAL_LOOKUP reads the 50 set through the GUI.
        Alchemy.System.TransLimit = 2
        Alchemy.GUI.EventSqlLookupPartialListSetLimit(50)
        Assert.That({Alchemy.System.TransLimit, Alchemy.System.TransLimit(csEngineConstants.LS_CONNECTION_TRANS_LIMIT.IS_PARTIAL_LOOKUP)}, [Is].EqualTo({2, 50}))
        Assert.That(Alchemy.System.Execute(), [Is].False)
        Dim Codes As New List(Of String)
        While Not Alchemy.Output.Eof()
            Codes.Add(CStr(Alchemy.Output.Value(1)))
            Alchemy.Output.MoveNext()
        End While
        ' The limit of 2 leaves only the first two codes in the ORDER BY order.
        Assert.That(Codes, [Is].EqualTo({"C001", "C002"}))
    End Sub

End Class
