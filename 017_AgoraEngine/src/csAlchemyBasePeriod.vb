' The query core's periods, dates, number formats, query buffers and session state: the period
' calendar that csAlchemyGUI.EventPeriodCal steps through, the value windows of csAlchemySystem
' (answered as their caller expects: no window of the engine's own is there for them), the
' current query as the engine's SQL and the lists of saved queries.
Partial Public Class csAlchemyBase

#Region "Periods"

    ' A period is YYYYPPP: the year and the period in it. Each product's calendar (its current
    ' period, the periods in a year and whether period 0, the opening balance, is one) is read once
    ' from the catalogue table lasAG_CatPeriods on the product's connection.
    Private _PeriodProductCode As String

    ' The calculation types of the period calendar. The plus codes take one offset (the period
    ' moved from the current one); the others take two.
    Private Shared ReadOnly _PeriodCalCodes() As String = {"C", "YTD", "Y", "R", "L", "F"}
    Private Shared ReadOnly _PeriodCalPlusCodes() As String = {"C", "YTD", "Y"}

    ''' <summary>
    ''' Reads the current product's calendar into curAlchemy.Periods on first use. With no product,
    ''' or none held in the catalogue, the calendar is twelve periods a year, the current one the
    ''' month of the session's date.
    ''' </summary>
    Private Sub AlchemyPeriodLoad()
        Dim Code As String = AlchemyProductCode()
        Dim ConIndex As Short = CShort(AlchemyConnectionIndex())
        Dim Today As Date

        If _PeriodProductCode IsNot Nothing AndAlso _PeriodProductCode = Code Then Return
        _PeriodProductCode = Code
        Today = AlchemyDateSessionNowGet(True)
        curAlchemy.Periods.CurrentPeriod = Today.Year * 1000 + Today.Month
        curAlchemy.Periods.MaxPeriods = 12
        curAlchemy.Periods.Range.AllowZeroPeriods = False
        If ConIndex = 0 Then Return
        Try
            Using Cmd As IDbCommand = EngineBase.curcon.Item(ConIndex).db.IdbConnection.CreateCommand()
                Cmd.CommandText = "SELECT CurrentPeriod, MaxPeriods, AllowZeroPeriods FROM lasAG_CatPeriods WHERE UPPER(ProductCode) = ?"
                Dim Parm As IDbDataParameter = Cmd.CreateParameter()
                Parm.Value = UCase(Code)
                Cmd.Parameters.Add(Parm)
                Using Reader As IDataReader = Cmd.ExecuteReader()
                    If Reader.Read() Then
                        curAlchemy.Periods.CurrentPeriod = CInt(Reader(0))
                        curAlchemy.Periods.MaxPeriods = CInt(Reader(1))
                        curAlchemy.Periods.Range.AllowZeroPeriods = CInt(Reader(2)) <> 0
                    End If
                End Using
            End Using
        Catch ex As Exception
            EngineBase.LogMessage("AlchemyPeriodLoad", "Product=" & Code & " Error=" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The current period of the current product (YYYYPPP); a session override of the report
    ''' logon, when one uses a period, comes first.
    ''' </summary>
    Public Function AlchemyPeriodCurrentPeriod() As Integer
        With curAlchemy.OverrideSystem.Reports
            For i As Integer = 1 To .Count
                If .Item(i).UsePeriod Then Return .Item(i).PeriodValue
            Next
        End With
        AlchemyPeriodLoad()
        Return curAlchemy.Periods.CurrentPeriod
    End Function

    ''' <summary>
    ''' The number of periods in a year of the current product.
    ''' </summary>
    Public Function AlchemyPeriodCurrentMax() As Object
        AlchemyPeriodLoad()
        Return curAlchemy.Periods.MaxPeriods
    End Function

    ''' <summary>
    ''' True when the current product counts period 0 (the opening balance) as a period.
    ''' </summary>
    Public Function AlchemyPeriodCurrentAllowZeroPeriods() As Object
        AlchemyPeriodLoad()
        Return curAlchemy.Periods.Range.AllowZeroPeriods
    End Function

    ''' <summary>
    ''' The first period of the year that the period falls in.
    ''' </summary>
    Public Function AlchemyPeriodGetStart(ByRef Period As Object) As Object
        AlchemyPeriodLoad()
        Return (CInt(Period) \ 1000) * 1000 + CInt(xif(curAlchemy.Periods.Range.AllowZeroPeriods, 0, 1))
    End Function

    ''' <summary>
    ''' A period moved by Offset periods, across years, in a calendar of MaxPeriods a year.
    ''' </summary>
    Private Shared Function AlchemyPeriodAdd(ByVal Period As Integer, ByVal Offset As Integer, ByVal MaxPeriods As Integer, ByVal AllowZero As Boolean) As Integer
        Dim First As Integer = If(AllowZero, 0, 1)
        Dim PerYear As Integer = Math.Max(MaxPeriods - First + 1, 1)
        Dim Index As Integer = (Period \ 1000) * PerYear + (Period Mod 1000 - First) + Offset
        Return (Index \ PerYear) * 1000 + (Index Mod PerYear) + First
    End Function

    ''' <summary>
    ''' Starts a calculation of the period calendar: its codes, and its first period.
    ''' </summary>
    Public Function AlchemyPeriodCalFirstPeriod(ByRef FirstPeriod As Object) As Object
        With curAlchemy.Periods
            If Not .Cal.InitializeDone Or .Cal.CodeArray Is Nothing Then
                .Cal.Initialize()
                For i As Integer = 0 To _PeriodCalCodes.Length - 1
                    .Cal.CodeArray(i) = _PeriodCalCodes(i)
                Next
                .Cal.InitializeDone = True
            End If
            .Cal.FirstPeriod = CInt(FirstPeriod)
            .Cal.Offset = 0
            .Cal.Offset2 = 0
            .Cal.PeriodFrom = 0
            .Cal.PeriodTo = 0
            .Cal.Code = ""
        End With
        Return Nothing
    End Function

    Public Function AlchemyPeriodCalMaxPeriods(ByRef MaxPeriods As Object, ByRef AllowZeroPeriods As Object) As Object
        curAlchemy.Periods.Cal.MaxPeriods = CShort(MaxPeriods)
        curAlchemy.Periods.Cal.AllowZeroPeriods = CBool(AllowZeroPeriods)
        Return Nothing
    End Function

    Public Function AlchemyPeriodCalCurrentPeriod(ByRef CurrentPeriod As Object) As Object
        With curAlchemy.Periods.Cal
            .CurrentPeriod = CInt(CurrentPeriod)
            .CurrentYear = .CurrentPeriod \ 1000
            .CurrentPPP = CShort(.CurrentPeriod Mod 1000)
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' True when the calculation type is a plus code: one offset from the current period.
    ''' </summary>
    Public Function AlchemyPeriodCalEnterPlusCode(ByRef CalType As String) As Object
        Return Array.IndexOf(_PeriodCalPlusCodes, UCase(Trim(CalType))) >= 0
    End Function

    Public Function AlchemyPeriodCalOffset(ByRef PlusOffset As Integer) As Object
        curAlchemy.Periods.Cal.Offset = PlusOffset
        Return Nothing
    End Function

    Public Function AlchemyPeriodCalOffset2(ByRef Plus2 As Integer) As Object
        curAlchemy.Periods.Cal.Offset2 = Plus2
        Return Nothing
    End Function

    ''' <summary>
    ''' Works out the period range of the calculation type from the calendar's current and first
    ''' periods and its offsets:
    ''' C the current period plus the offset; YTD from the start of that period's year to it;
    ''' Y the whole year, the offset counting years; R from current + offset to current + offset 2;
    ''' L the last (offset) periods up to current + offset 2; F from the first period + offset to
    ''' current + offset 2. True when the type is none of these.
    ''' </summary>
    Public Function AlchemyPeriodCalFind(ByRef CalType As String) As Object
        Dim Code As String = UCase(Trim(CalType))
        Dim PeriodFrom, PeriodTo As Integer

        With curAlchemy.Periods.Cal
            If .CodeArray Is Nothing Then Return True
            .Position = CShort(Array.IndexOf(.CodeArray, Code))
            If Code = "" Or .Position < 0 Then Return True
            Dim Max As Integer = .MaxPeriods
            Dim Zero As Boolean = .AllowZeroPeriods
            Dim First As Integer = CInt(xif(Zero, 0, 1))
            Select Case Code
                Case "C"
                    PeriodFrom = AlchemyPeriodAdd(.CurrentPeriod, .Offset, Max, Zero)
                    PeriodTo = PeriodFrom
                Case "YTD"
                    PeriodTo = AlchemyPeriodAdd(.CurrentPeriod, .Offset, Max, Zero)
                    PeriodFrom = (PeriodTo \ 1000) * 1000 + First
                Case "Y"
                    PeriodFrom = (.CurrentYear + .Offset) * 1000 + First
                    PeriodTo = (.CurrentYear + .Offset) * 1000 + Max
                Case "R"
                    PeriodFrom = AlchemyPeriodAdd(.CurrentPeriod, Math.Min(.Offset, .Offset2), Max, Zero)
                    PeriodTo = AlchemyPeriodAdd(.CurrentPeriod, Math.Max(.Offset, .Offset2), Max, Zero)
                Case "L"
                    PeriodTo = AlchemyPeriodAdd(.CurrentPeriod, .Offset2, Max, Zero)
                    PeriodFrom = AlchemyPeriodAdd(PeriodTo, -(Math.Max(.Offset, 1) - 1), Max, Zero)
                Case "F"
                    PeriodFrom = AlchemyPeriodAdd(.FirstPeriod, .Offset, Max, Zero)
                    PeriodTo = AlchemyPeriodAdd(.CurrentPeriod, .Offset2, Max, Zero)
            End Select
            .Code = Code
            .IsRelative = True
            .PeriodFrom = PeriodFrom
            .PeriodTo = PeriodTo
        End With
        Return False
    End Function

    Public Function AlchemyPeriodCalPeriodFrom() As Object
        Return curAlchemy.Periods.Cal.PeriodFrom
    End Function

    Public Function AlchemyPeriodCalPeriodTo() As Object
        Return curAlchemy.Periods.Cal.PeriodTo
    End Function

    ''' <summary>
    ''' A period as the user reads it: YYYY/PPP.
    ''' </summary>
    Public Function AlchemyConvPeriodLocal(ByRef Period As Object) As Object
        Return EngineBase.PeriodConvLocal(CInt(Period))
    End Function

    ''' <summary>
    ''' Reads a period as a user types it (YYYY/PPP, YYYY-P, PPP/YYYY, YYYYPPP, "C" the current
    ''' period, "C-1" or "C+2" one relative to it; "" or "0" for none) into YYYYPPP. True, with
    ''' YearPeriod 0, when the text is none of these or the period is past the current product's
    ''' calendar (its year outside 1000-2300, its period above the periods in a year).
    ''' </summary>
    Public Function AlchemyConvPeriodSmart(ByRef PeriodValue As String, ByRef YearPeriod As Integer) As Boolean
        Dim Text As String = UCase(Trim(CStr(xif(PeriodValue Is Nothing, "", PeriodValue))))
        Dim First As Integer

        AlchemyPeriodLoad()
        First = CInt(xif(curAlchemy.Periods.Range.AllowZeroPeriods, 0, 1))
        YearPeriod = 0
        Select Case True
            Case Text = "" Or Text = "0" : Return False
            Case Text Like "####[/.-]###", Text Like "####[/.-]##", Text Like "####[/.-]#"
                YearPeriod = CInt(Left(Text, 4)) * 1000 + CInt(Mid(Text, 6))
            Case Text Like "###[/.-]####", Text Like "##[/.-]####", Text Like "#[/.-]####"
                YearPeriod = CInt(Right(Text, 4)) * 1000 + CInt(Left(Text, Len(Text) - 5))
            Case Text Like "#######"
                YearPeriod = CInt(Text)
            Case Text = "C", Text Like "C[+-]#*" AndAlso IsNumeric(Mid(Text, 2))
                YearPeriod = AlchemyPeriodAdd(AlchemyPeriodCurrentPeriod(), CInt(Val(Mid(Text, 2).Replace("+", ""))), curAlchemy.Periods.MaxPeriods, First = 0)
            Case Else
                Return True
        End Select
        If YearPeriod \ 1000 < 1000 Or YearPeriod \ 1000 > 2300 Or YearPeriod Mod 1000 < First Or YearPeriod Mod 1000 > curAlchemy.Periods.MaxPeriods Then
            YearPeriod = 0
            Return True
        End If
        Return False
    End Function

#End Region

#Region "Dates"

    ''' <summary>
    ''' The session's date and time: with UseOverride the date of the report logon's override,
    ''' when one uses a date, else now.
    ''' </summary>
    Public Function AlchemyDateSessionNowGet(ByRef UseOverride As Object) As DateTime
        If CBool(UseOverride) Then
            With curAlchemy.OverrideSystem.Reports
                For i As Integer = 1 To .Count
                    If .Item(i).UseDate Then Return .Item(i).DateValue
                Next
            End With
        End If
        Return Now
    End Function

    ''' <summary>
    ''' The date of a filter value: a date, or a code relative to the session's date (T today,
    ''' M the first and ME the last day of the month, SUN..SAT the last such weekday), each with
    ''' "+n" or "-n" days (months for M and ME). Comparison operators before it are left out.
    ''' The engine's null date when the text is none of these.
    ''' </summary>
    Public Function AlchemyDateResolve(ByRef FilterBuffer As String) As DateTime
        Dim Text As String = CStr(xif(FilterBuffer Is Nothing, "", FilterBuffer))
        Dim Upper As Boolean
        Dim Compare As LS_ALCHEMY_FILTER_COMPARE
        Dim Code As String
        Dim Offset As Short
        Dim CalType As LS_CAL_DATE
        Dim Result As Date
        Dim Weekdays() As String = {"SUN", "MON", "TUE", "WED", "THU", "FRI", "SAT"}

        AlchemyFilterCompareOperatorsGet(Text, "", Upper, Compare, True)
        Text = UCase(Trim(Text))
        Dim Match As Global.System.Text.RegularExpressions.Match = Global.System.Text.RegularExpressions.Regex.Match(Text, "^(T|ME|M|SUN|MON|TUE|WED|THU|FRI|SAT)\s*(([+-])\s*(\d+))?$")
        If Not Match.Success Then
            If Text <> "" AndAlso IsDate(Text) Then Return EngineBase.ConvDateAllLanguages(Text)
            Return EngineBase.LE_DATE_IS_NULL
        End If
        Code = Match.Groups(1).Value
        If Match.Groups(2).Success Then Offset = CShort(CInt(Match.Groups(4).Value) * CInt(xif(Match.Groups(3).Value = "-", -1, 1)))
        Select Case Code
            Case "T" : CalType = LS_CAL_DATE.IS_TODAY
            Case "M", "ME" : CalType = LS_CAL_DATE.IS_CURRENT_MONTH
            Case Else : CalType = CType(LS_CAL_DATE.IS_WEEKDAY_SUN + Array.IndexOf(Weekdays, Code), LS_CAL_DATE)
        End Select
        EngineBase.DateCalRelative(AlchemyDateSessionNowGet(True), Result, CalType, Offset, CShort(xif(Code = "ME", 2, 1)))
        Return Result.Date
    End Function

    ''' <summary>
    ''' The date window: with no user to answer it, it takes the dates it is given (dates or date
    ''' codes) as entered: ValueFrom and ValueTo come back as dates (with the time when ShowTime),
    ''' ValueTo empty in SingleMode. True (nothing taken) when a value is no date.
    ''' </summary>
    Public Function AlchemyDateWindow(ByRef ValueFrom As Object, ByRef ValueTo As Object, ByRef SingleMode As Object, ByRef ShowTime As Object) As Object
        Dim Values() As String = {CStr(ValueFrom), CStr(xif(CBool(SingleMode), "", ValueTo))}
        Dim Format As String = CStr(xif(CBool(ShowTime), "yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd"))
        For i As Integer = 0 To 1
            If Trim(Values(i)) = "" Then Continue For
            Dim Value As Date = AlchemyDateResolve(Values(i))
            If Value = EngineBase.LE_DATE_IS_NULL Then Return True
            Values(i) = Value.ToString(Format, Globalization.CultureInfo.InvariantCulture)
        Next
        ValueFrom = Values(0)
        ValueTo = Values(1)
        Return False
    End Function

#End Region

#Region "Value windows"

    ''' <summary>
    ''' The code window, answered as its caller expects with no user there: the codes given are
    ''' taken (ValueTo empty in SingleMode). True when one is longer than MaxLength.
    ''' </summary>
    Public Function AlchemyFieldLookupString(ByRef PassValueFrom As String, ByRef PassValueTo As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef MaxLength As Short, ByRef SingleMode As Boolean) As Boolean
        If MaxLength > 0 AndAlso (Len(PassValueFrom) > MaxLength Or Len(PassValueTo) > MaxLength) Then Return True
        ValueFrom = PassValueFrom
        ValueTo = CStr(xif(SingleMode, "", PassValueTo))
        Return False
    End Function

    ''' <summary>
    ''' The number window: the numbers given are taken. True when one is no number or longer
    ''' than MaxLength.
    ''' </summary>
    Public Function AlchemyFieldLookupNumber(ByRef PassValueFrom As String, ByRef PassValueTo As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef MaxLength As Short, ByRef SingleMode As Boolean) As Boolean
        For Each Value As String In {PassValueFrom, CStr(xif(SingleMode, "", PassValueTo))}
            If Trim(Value) <> "" And Not IsNumeric(Value) Then Return True
        Next
        Return AlchemyFieldLookupString(PassValueFrom, PassValueTo, ValueFrom, ValueTo, MaxLength, SingleMode)
    End Function

    ''' <summary>
    ''' The time window: the times given come back as HH:mm:ss. True when one is no time.
    ''' </summary>
    Public Function AlchemyFieldLookupTime(ByRef PassValueFrom As Object, ByRef PassValueTo As Object, ByRef ValueFrom As Object, ByRef ValueTo As Object, ByRef SingleMode As Object) As Object
        Dim Values() As String = {Trim(CStr(PassValueFrom)), CStr(xif(CBool(SingleMode), "", Trim(CStr(PassValueTo))))}
        For i As Integer = 0 To 1
            If Values(i) = "" Then Continue For
            If Not IsDate(Values(i)) Then Return True
            Values(i) = CDate(Values(i)).ToString("HH:mm:ss")
        Next
        ValueFrom = Values(0)
        ValueTo = Values(1)
        Return False
    End Function

    ''' <summary>
    ''' The period window: the periods given (as AlchemyConvPeriodSmart reads them) come back as
    ''' YYYY/PPP. True when one is no period of the current product's calendar.
    ''' </summary>
    Public Function AlchemyFieldLookupPeriodBasic(ByRef PassValueFrom As Object, ByRef PassValueTo As Object, ByRef ValueFrom As Object, ByRef ValueTo As Object, ByRef SingleMode As Object) As Object
        Dim Values() As String = {CStr(PassValueFrom), CStr(xif(CBool(SingleMode), "", PassValueTo))}
        Dim Period As Integer
        For i As Integer = 0 To 1
            If Trim(Values(i)) = "" Then Continue For
            If AlchemyConvPeriodSmart(Values(i), Period) Then Return True
            Values(i) = CStr(xif(Period = 0, "", AlchemyConvPeriodLocal(Period)))
        Next
        ValueFrom = Values(0)
        ValueTo = Values(1)
        Return False
    End Function

    ''' <summary>
    ''' The help page of the key through the engine's help; with no key the current product's.
    ''' </summary>
    Public Function AlchemyHelp(ByRef HelpKey As String) As Object
        Dim ConIndex As Short = CShort(AlchemyConnectionIndex())
        If Trim(HelpKey) = "" And ConIndex > 0 Then
            EngineBase.WindowHelpBasedOnProductConIndex(ConIndex)
        Else
            EngineBase.WindowHelp(HelpKey, "")
        End If
        Return Nothing
    End Function

#End Region

#Region "Display tree and the custom lookup"

    ''' <summary>
    ''' Lists the table's fields in curAlchemy.Display for the tree: row 0 the table, then each
    ''' field at level 1; a field with a group filter only when FieldGroupFilter names it.
    ''' </summary>
    Public Function AlchemyDisplayTreeObject(ByRef TableCode As String, ByRef FieldGroupFilter As String) As Object
        AlchemyDisplayTreeFill(TableCode, FieldGroupFilter, True)
        Return Nothing
    End Function

    ''' <summary>
    ''' The table's fields listed as AlchemyDisplayTreeObject lists them, with no group filter and
    ''' no tree window behind them.
    ''' </summary>
    Public Function AlchemyDisplayTreeSilent(ByRef TableCode As String) As Object
        AlchemyDisplayTreeFill(TableCode, "", False)
        Return Nothing
    End Function

    Private Sub AlchemyDisplayTreeFill(ByVal TableCode As String, ByVal FieldGroupFilter As String, ByVal ObjectMode As Boolean)
        Dim t As Short = AlchemyTableNo(TableCode)
        Dim Rows As New List(Of LE_ALCHEMY_DISPLAY_ITEM_STRUCT)
        Dim Count As Integer

        If t = 0 Then Throw New ArgumentException("Table '" & TableCode & "' not found in product '" & AlchemyProductCode() & "'")
        AlchemyTableFind(TableCode)
        FieldGroupFilter = CStr(xif(FieldGroupFilter Is Nothing, "", FieldGroupFilter))
        curAlchemy.DisplayFieldGroupFilter = FieldGroupFilter
        curAlchemy.DisplayFieldGroupFilterModeOn = FieldGroupFilter <> ""
        Dim Table As LE_ALCHEMY_TABLE_ITEM_STRUCT = curAlchemyDef.Product(gProductCurrent).Table(t)
        Rows.Add(New LE_ALCHEMY_DISPLAY_ITEM_STRUCT With {.CodePath = Table.InternalCode, .Description = Table.Description, .TableNo = t, .Header = True})
        For f As Short = 1 To Table.ItemCount
            Dim Group As String = If(Table.Item(f).GroupFilter, "")
            If Group <> "" AndAlso (FieldGroupFilter = "" OrElse InStr(1, Group, FieldGroupFilter, CompareMethod.Text) = 0) Then Continue For
            Rows.Add(New LE_ALCHEMY_DISPLAY_ITEM_STRUCT With {.CodePath = Table.InternalCode & "." & Table.Item(f).Code, .Description = Table.Item(f).Description, .TableNo = t, .FieldNo = f, .Level = 1})
        Next
        Count = Math.Min(Rows.Count - 1, CInt(xif(ObjectMode, LE_ALCHEMY_TREE_MAX_DISPLAY, LE_ALCHEMY_TREE_MAX_DISPLAY_SILENT)))
        With curAlchemy.Display
            .Item = Rows.GetRange(0, Count + 1).ToArray()
            .DisplayCount = Count
            .DisplayMax = Count
            .TreeViewObjectMode = ObjectMode
            .ProductCode = AlchemyProductCode()
            .TableNo = t
            .QueryMode = CShort(curAlchemy.QueryMode)
        End With
    End Sub

    ''' <summary>
    ''' The values of the custom SQL lookup window sent back for its list to be refreshed: kept, as
    ''' the window's details script, as its range.
    ''' </summary>
    Public Function AlchemyGenLookupCusWinSqlGuiSend(ByRef ValueFrom As String, ByRef ValueTo As String) As Boolean
        curAlchemyGUI.Send.Buffer = ValueFrom & CStr(xif(ValueTo <> "", vbTab & ValueTo, ""))
        Return False
    End Function

    ''' <summary>
    ''' The number of rows a partial lookup list shows: the partial-lookup transaction limit.
    ''' </summary>
    Public Function AlchemyGenLookupCusPartialSetLimit(ByRef Value As Integer) As Object
        AlchemyTransLimitSet(csEngineConstants.LS_CONNECTION_TRANS_LIMIT.IS_PARTIAL_LOOKUP, Value)
        Return Nothing
    End Function

#End Region

#Region "Number formats and extended options"

    ''' <summary>
    ''' The number format of a mode with DecPlaces decimals, in the local separators: normal
    ''' (decimals as needed), forced decimals, currency with the local symbol, currency without
    ''' a symbol (negatives in brackets), or currency as the control panel sets it.
    ''' </summary>
    Public Function AlchemyNumberFormatGetLocal(ByRef Mode As csAlchemyConstants.LS_ALCHEMY_NUM_FORMAT, ByRef DecPlaces As Short) As Object
        Dim Local As Globalization.NumberFormatInfo = Globalization.CultureInfo.CurrentCulture.NumberFormat
        Dim Decimals As Integer = Math.Max(CInt(DecPlaces), 0)
        Dim Format As String

        Select Case Mode
            Case LS_ALCHEMY_NUM_FORMAT.IS_NORMAL
                Format = "#,##0" & CStr(xif(Decimals > 0, "." & New String("#"c, Decimals), ""))
            Case LS_ALCHEMY_NUM_FORMAT.IS_CURRENCY_CONTROL_PANEL
                Decimals = Local.CurrencyDecimalDigits
                Format = """" & Local.CurrencySymbol & """#,##0" & CStr(xif(Decimals > 0, "." & New String("0"c, Decimals), ""))
            Case Else
                Format = "#,##0" & CStr(xif(Decimals > 0, "." & New String("0"c, Decimals), ""))
                If Mode = LS_ALCHEMY_NUM_FORMAT.IS_CURRENCY Then Format = """" & Local.CurrencySymbol & """" & Format
                If Mode = LS_ALCHEMY_NUM_FORMAT.IS_CURRENCY_WITH_NO_SYMBOL Then Format = Format & ";(" & Format & ")"
        End Select
        curAlchemy.DecimalSeparater = Local.NumberDecimalSeparator
        Return Format.Replace(",", vbNullChar).Replace(".", Local.NumberDecimalSeparator).Replace(vbNullChar, Local.NumberGroupSeparator)
    End Function

    ''' <summary>
    ''' What an output's extended options hold, as shown to the user: Category 1 the formula
    ''' inside the aggregation, 2 the formula outside it, 3 the number format; any other the
    ''' parts that are set, each with its name.
    ''' </summary>
    Public Function AlchemyFieldExtendedOptionsDisplayGet(ByVal ExtendedOptions As String, ByVal Category As Integer) As String
        Dim Tags(,) As String = {{LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_INNER_FORMULA_START_TAG, LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_INNER_FORMULA_END_TAG, "Inner formula"},
                                 {LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_OUTTER_FORMULA_START_TAG, LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_OUTTER_FORMULA_END_TAG, "Outer formula"},
                                 {LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_OUTPUT_NUMBERFORMAT_START_TAG, LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_OUTPUT_NUMBERFORMAT_END_TAG, "Number format"}}
        Dim Buffer As String = CStr(xif(ExtendedOptions Is Nothing, "", ExtendedOptions))
        Dim Parts As New List(Of String)
        For i As Integer = 0 To 2
            Dim Value As String = ""
            If Engine.Library.BetweenGet(Buffer, Tags(i, 0), Tags(i, 1), Value, False) Then Continue For
            Value = Value.Replace(LS_ALCHEMY_OUTPUT_EXTENDED_OPTIONS_FIELD_TAG, "[Field]")
            If Category = i + 1 Then Return Value
            If Value <> "" Then Parts.Add(Tags(i, 2) & ": " & Value)
        Next
        If Category >= 1 And Category <= 3 Then Return ""
        Return String.Join("; ", Parts)
    End Function

#End Region

#Region "Query buffers"

    ''' <summary>
    ''' The current query in the engine's SQL (as AlchemyQueryBufferSet reads it): query mode, top,
    ''' outputs with their extract types, captions and sort, the table, the filters. NoCrLfFormat
    ''' gives it on one line. True when there is no query (no product, table or output).
    ''' </summary>
    Public Function AlchemyQueryBufferGet(ByRef Buffer As String, ByRef NoCrLfFormat As Boolean) As Boolean
        Dim Query As New csDtoQueryItem
        Dim Outputs As New List(Of csDtoQueryOutputItem)
        Dim Filters As New List(Of csDtoQueryFilterItem)
        Dim i As Short

        Buffer = ""
        If AlchemyProductCode() = "" Or AlchemyTableCodeInternal() = "" Or curAlchemy.Output.OutputCount < 1 Then Return True
        Query.ProductCode = AlchemyProductCode()
        Query.TableCode = AlchemyTableCodeInternal()
        Select Case curAlchemy.QueryMode
            Case LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_LINK : Query.QueryMode = LS_QUERY_MODE.IS_SUMMARY_LINK
            Case LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_REPORT : Query.QueryMode = LS_QUERY_MODE.IS_SUMMARY_REPORT
            Case LS_ALCHEMY_QUERY_MODE.IS_DATA_LINK : Query.QueryMode = LS_QUERY_MODE.IS_DATA_LINK
            Case LS_ALCHEMY_QUERY_MODE.IS_TASK : Query.QueryMode = LS_QUERY_MODE.IS_TASK
            Case Else : Query.QueryMode = LS_QUERY_MODE.IS_DETAIL_REPORT
        End Select
        If curAlchemy.SqlTop.LimitNumber > 0 Then
            Query.FilterList.Top = curAlchemy.SqlTop.LimitNumber
            Query.FilterList.TopMode = CType(xif(curAlchemy.SqlTop.IsPercent, LS_QUERY_TOP.IS_PERCENT, LS_QUERY_TOP.IS_ROWS), LS_QUERY_TOP)
        End If
        For i = 1 To curAlchemy.Output.OutputCount
            With curAlchemy.Output.Item(i)
                Dim Output As New csDtoQueryOutputItem
                Output.CodePath = .CodePath
                Select Case .ExtractMode
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_SUM : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_COUNT : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_COUNT
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_AVERAGE : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_AVERAGE
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_MIN : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MIN
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_MAX : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_SUM : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_SUM
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_COUNT : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_COUNT
                    Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_AVERAGE : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_AVERAGE
                    Case Else : Output.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE
                End Select
                Output.SortIndex = .SortOrder
                Output.SortMode = CType(xif(.SortDirection = LS_ALCHEMY_SORT.IS_DESCENDING, LS_QUERY_OUTPUT_SORT.IS_DESCENDING, LS_QUERY_OUTPUT_SORT.IS_ASCENDING), LS_QUERY_OUTPUT_SORT)
                Output.ReverseSign = .ExtractReverseSign
                Output.Alaise = If(.AsDescription, "")
                Outputs.Add(Output)
            End With
        Next
        For i = 1 To curAlchemy.Filter.FilterCount
            With curAlchemy.Filter.Item(i)
                Dim Filter As New csDtoQueryFilterItem
                Filter.CodePath = .CodePath
                Filter.Value = New String() {.Value(1), .Value(2)}
                Select Case .Compare
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL : Filter.Action = LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_BETWEEN : Filter.Action = LS_QUERY_FILTER_ACTION.IS_BETWEEN
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN : Filter.Action = LS_QUERY_FILTER_ACTION.IS_NOT_BETWEEN
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN : Filter.Action = LS_QUERY_FILTER_ACTION.IS_LESS_THAN
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN_OR_EQUAL : Filter.Action = LS_QUERY_FILTER_ACTION.IS_LESS_THAN_OR_EQUAL_TO
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN : Filter.Action = LS_QUERY_FILTER_ACTION.IS_GREATER_THAN
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN_OR_EQUAL : Filter.Action = LS_QUERY_FILTER_ACTION.IS_GREATER_THAN_EQUAL_TO
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_LIKE : Filter.Action = LS_QUERY_FILTER_ACTION.IS_LIKE
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE : Filter.Action = LS_QUERY_FILTER_ACTION.IS_NOT_LIKE
                    Case LS_ALCHEMY_FILTER_COMPARE.IS_EQUAL : Filter.Action = LS_QUERY_FILTER_ACTION.IS_EQUAL
                    Case Else : Continue For
                End Select
                Filters.Add(Filter)
            End With
        Next
        Query.OutputList.Item = Outputs.ToArray()
        If Filters.Count > 0 Then Query.FilterList.Item = Filters.ToArray()
        If New csDtoQuery().ConvertQueryToSQL(Query, Buffer).Item IsNot Nothing Then Return True
        If NoCrLfFormat Then Buffer = Trim(Buffer.Replace(vbCrLf, " "))
        Return False
    End Function

    ''' <summary>
    ''' Adds a query buffer to a list of saved queries (a QueryList document), with the cell (Row,
    ''' Col) and the tag it is kept under.
    ''' </summary>
    Public Function AlchemyQueryBufferAddToList(ByRef ListBuffer As Object, ByRef QueryBuffer As Object, ByRef Row As Object, ByRef Col As Object, ByRef Tag As Object) As Object
        Dim Document As New Xml.XmlDocument
        If Trim(CStr(ListBuffer)) = "" OrElse AlchemyQueryBufferListRead(CStr(ListBuffer), Document) Then
            Document = New Xml.XmlDocument
            Document.AppendChild(Document.CreateElement("QueryList"))
        End If
        Dim Item As Xml.XmlElement = Document.CreateElement("Query")
        Item.SetAttribute("Row", CStr(CInt(Row)))
        Item.SetAttribute("Col", CStr(CInt(Col)))
        Item.SetAttribute("Tag", CStr(Tag))
        Item.InnerText = CStr(QueryBuffer)
        Document.DocumentElement.AppendChild(Item)
        ListBuffer = Document.OuterXml
        Return Nothing
    End Function

    Private Shared Function AlchemyQueryBufferListRead(ByVal ListBuffer As String, ByRef Document As Xml.XmlDocument) As Boolean
        Try
            Document.LoadXml(ListBuffer)
            Return Document.DocumentElement.Name <> "QueryList"
        Catch ex As Xml.XmlException
            Return True
        End Try
    End Function

    ''' <summary>
    ''' Reads a list of saved queries into the query buffer list (items 1 to Count). True, with an
    ''' empty list, when the text is no such list.
    ''' </summary>
    Public Function AlchemyQueryBufferListFind(ByRef ListBuffer As String) As Boolean
        Dim Document As New Xml.XmlDocument
        With curAlchemyQueryBuffer
            .Count = 0
            .Current = 0
            .Max = 0
            ReDim .Item(0)
            If AlchemyQueryBufferListRead(ListBuffer, Document) Then Return True
            For Each Node As Xml.XmlElement In Document.DocumentElement.SelectNodes("Query")
                .Count += 1
                ReDim Preserve .Item(.Count)
                .Item(.Count).Row = CInt(Val(Node.GetAttribute("Row")))
                .Item(.Count).Col = CInt(Val(Node.GetAttribute("Col")))
                .Item(.Count).Tag = Node.GetAttribute("Tag")
                .Item(.Count).Buffer = Node.InnerText
            Next
            .Max = .Count
        End With
        Return False
    End Function

    ''' <summary>
    ''' Keeps a query buffer (or a list of them) in the client settings, with the time it was
    ''' kept, for AlchemyQueryBufferImport to take back.
    ''' </summary>
    Public Function AlchemyQueryBufferExport(ByRef Buffer As String) As Object
        Dim Document As New Xml.XmlDocument
        Engine.Client.SetData(LS_ALV, "AlchemyQueryBuffer", Buffer)
        Engine.Client.SetData(LS_ALV, "AlchemyQueryMuliple", CStr(xif(AlchemyQueryBufferListRead(Buffer, Document), "0", "1")))
        Engine.Client.SetData(LS_ALV, "AlchemyQueryCreated", Now.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture))
        Return Nothing
    End Function

    ''' <summary>
    ''' The query buffer that AlchemyQueryBufferExport kept, whether it is a list of queries, and
    ''' when it was kept. True when none is kept.
    ''' </summary>
    Public Function AlchemyQueryBufferImport(ByRef Buffer As String, ByRef IsMultipleQuery As Boolean, ByRef Created As Date) As Boolean
        Dim Text As String = ""
        Buffer = ""
        If Engine.Client.Find(LS_ALV, "AlchemyQueryBuffer", Buffer) Then Return True
        IsMultipleQuery = Engine.Client.GetValue(LS_ALV, "AlchemyQueryMuliple", "0") = "1"
        Text = Engine.Client.GetValue(LS_ALV, "AlchemyQueryCreated", "")
        If Not Date.TryParseExact(Text, "yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, Created) Then Created = Nothing
        Return False
    End Function

#End Region

#Region "Session state"

    ' The transaction limits of the kinds other than the general one (partial lookups, cubes).
    Private _TransLimits(csEngineConstants.LS_CONNECTION_TRANS_LIMIT.IS_MAX) As Integer
    Private _ShowDetailsState As Boolean

    ''' <summary>
    ''' The most rows a query of the kind gives (0 for no limit): the general limit (also for
    ''' IS_DEFAULT_VALUE), which the query runs under, or that of partial lookups or cubes.
    ''' </summary>
    Public Function AlchemyTransLimitGet(Optional ByVal Category As csEngineConstants.LS_CONNECTION_TRANS_LIMIT = Nothing) As Integer
        If Category > csEngineConstants.LS_CONNECTION_TRANS_LIMIT.IS_GENERAL And Category <= csEngineConstants.LS_CONNECTION_TRANS_LIMIT.IS_MAX Then Return _TransLimits(Category)
        Return curAlchemy.TransLimit
    End Function

    Public Function AlchemyTransLimitSet(ByRef LimitCategory As Object, ByRef Limit As Object) As Object
        Dim Category As csEngineConstants.LS_CONNECTION_TRANS_LIMIT = CType(LimitCategory, csEngineConstants.LS_CONNECTION_TRANS_LIMIT)
        If Category > csEngineConstants.LS_CONNECTION_TRANS_LIMIT.IS_GENERAL And Category <= csEngineConstants.LS_CONNECTION_TRANS_LIMIT.IS_MAX Then
            _TransLimits(Category) = Math.Max(CInt(Limit), 0)
        Else
            curAlchemy.TransLimit = Math.Max(CInt(Limit), 0)
        End If
        Return Nothing
    End Function

    Public Function AlchemyShowDetailsStateGet() As Boolean
        Return _ShowDetailsState
    End Function

    Public Function AlchemyShowDetailsStateSet(ByRef State As Object) As Object
        _ShowDetailsState = CBool(State)
        Return Nothing
    End Function

    ''' <summary>
    ''' True when the logged-on user's session was ended from the server (the engine's check of
    ''' its logon key); False with no user logged on.
    ''' </summary>
    Public Function AlchemyUserKilled() As Boolean
        If Not AlchemyUserIsLoggedOn() Then Return False
        Return EngineBase.UserKilled(Engine.System.ApplicationID, False)
    End Function

#End Region

End Class
