' The filter and output members of the query core: the engine's own filter-value forms (the
' comparison written into the values, "<<" lists, "<IS NULL>" markers, wildcards), their checks
' and their conversions between the local and the English (neutral) form, output columns and
' their values as a text buffer, and the text helpers of the SQL paths (quotes, tags, GO blocks).
Imports System.Globalization

Partial Public Class csAlchemyBase

    Private Const LE_FILTER_LIST_TAG As String = "<<"
    Private Const LE_FILTER_IS_NULL As String = "<IS NULL>"
    Private Const LE_FILTER_IS_NOT_NULL As String = "<IS NOT NULL>"

    ' Why the last AlchemyFilterAdd or AlchemyFilterCheckValues refused its values.
    Friend AlchemyFilterError As String = ""

#Region "Filters"

    ''' <summary>
    ''' True when the filter value is a wildcard search: "*" (any text), "#" (any one character)
    ''' or SQL's own "%".
    ''' </summary>
    Public Function AlchemyFilterIsSqlLikeSearch(ByRef FilterValue As String) As Boolean
        Dim Text As String = If(FilterValue, "")
        Return InStr(Text, "*") <> 0 Or InStr(Text, "#") <> 0 Or InStr(Text, "%") <> 0
    End Function

    ' Splits a filter value into what is written before its values (upper case "^", the
    ' comparison, the list tag "<<") and the values themselves (a list's split at its commas).
    Private Function AlchemyFilterValueSplit(ByVal Value As String, ByRef Prefix As String, ByRef IsList As Boolean) As List(Of String)
        Dim Values As New List(Of String)
        Dim Bare As String = If(Value, "")
        Dim Upper As Boolean
        Dim Compare As LS_ALCHEMY_FILTER_COMPARE

        Prefix = "" : IsList = False
        If Bare = LE_FILTER_IS_NULL Or Bare = LE_FILTER_IS_NOT_NULL Then Prefix = Bare : Return Values
        If Bare.StartsWith("^") Then Prefix = "^" : Bare = Bare.Substring(1)
        If Bare.StartsWith("<>" & LE_FILTER_LIST_TAG) Then Prefix &= "<>" : Bare = Bare.Substring(2)
        If Bare.StartsWith(LE_FILTER_LIST_TAG) Then
            Prefix &= LE_FILTER_LIST_TAG
            IsList = True
            For Each Item As String In Split(Bare.Substring(LE_FILTER_LIST_TAG.Length), ",")
                Values.Add(Trim(Item))
            Next
            Return Values
        End If
        Dim Rest As String = Bare
        AlchemyFilterCompareOperatorsGet(Rest, "", Upper, Compare, True)
        Prefix &= Left(Bare, Len(Bare) - Len(Rest))
        If Rest <> "" Then Values.Add(Rest)
        Return Values
    End Function

    Private Function AlchemyFilterBareValues(ByVal Value As String) As List(Of String)
        Return AlchemyFilterValueSplit(Value, "", False)
    End Function

    ''' <summary>
    ''' True when a value is longer than the field holds (ErrorMessage says which); each value of
    ''' a list is measured on its own, the comparison written before it left out.
    ''' </summary>
    Public Function AlchemyFilterCheckValuesLength(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef ErrorMessage As String) As Boolean
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        ErrorMessage = ""
        If Not AlchemyFieldFind(CodePath, Field) OrElse Field.MaxLength <= 0 Then Return False
        For Each Value As String In AlchemyFilterBareValues(ValueFrom).Concat(AlchemyFilterBareValues(ValueTo))
            If Len(Value) > Field.MaxLength Then
                ErrorMessage = "The filter value '" & Value & "' is longer than the " & Field.MaxLength & " characters of field '" & Field.Description & "'"
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Checks the filter values of a field: a comparison the engine reads, no value longer than
    ''' the field, numbers and dates in a form of their type (wildcard searches aside), and of a
    ''' range the high value not below the low. True on success; ErrorMessage on failure.
    ''' </summary>
    Public Function AlchemyFilterCheckValues(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String, ByRef ErrorMessage As String) As Boolean
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        Dim Values As List(Of String)
        Dim Low, High As String

        ErrorMessage = ""
        If Not AlchemyFieldFind(CodePath, Field) Then
            ErrorMessage = "Invalid code path '" & CodePath & "'"
            Return False
        End If
        For Each Value As String In {ValueFrom, ValueTo}
            Values = AlchemyFilterBareValues(Value)
            If Values.Count = 1 AndAlso "=<>!".IndexOf(Left(Values(0), 1)) >= 0 Then
                ErrorMessage = "Unknown comparison operator in the filter value '" & Value & "' of field '" & Field.Description & "'"
                Return False
            End If
        Next
        If AlchemyFilterCheckValuesLength(CodePath, ValueFrom, ValueTo, ErrorMessage) Then Return False
        If AlchemyFilterIsSqlLikeSearch(ValueFrom) Then Return True
        For Each Value As String In AlchemyFilterBareValues(ValueFrom).Concat(AlchemyFilterBareValues(ValueTo))
            If AlchemyFilterValueOfType(Field, Value) Is Nothing Then
                ErrorMessage = "The filter value '" & Value & "' is no " & CStr(xif(AlchemyFieldIsDate(Field), "date", "number")) & " for field '" & Field.Description & "'"
                Return False
            End If
        Next
        If Trim(ValueTo) = "" Or InStr(ValueFrom, LE_FILTER_LIST_TAG) <> 0 Then Return True
        Low = AlchemyFilterBareValues(ValueFrom).FirstOrDefault()
        High = AlchemyFilterBareValues(ValueTo).FirstOrDefault()
        If Low Is Nothing Or High Is Nothing Then Return True
        If CType(AlchemyFilterValueOfType(Field, Low), IComparable).CompareTo(AlchemyFilterValueOfType(Field, High)) > 0 Then
            ErrorMessage = "The high value '" & High & "' is below the low value '" & Low & "' of field '" & Field.Description & "'"
            Return False
        End If
        Return True
    End Function

    Private Shared Function AlchemyFieldIsNumber(ByVal Field As LE_ALCHEMY_FIELD_ITEM_STRUCT) As Boolean
        Select Case CType(Field.DataType, LS_ALCHEMY_FIELD_VARTYPE)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_LONG, LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER, LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE, LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY, LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
                Return True
        End Select
        Return False
    End Function

    Private Shared Function AlchemyFieldIsDate(ByVal Field As LE_ALCHEMY_FIELD_ITEM_STRUCT) As Boolean
        Select Case CType(Field.DataType, LS_ALCHEMY_FIELD_VARTYPE)
            Case LS_ALCHEMY_FIELD_VARTYPE.IS_DATE, LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME, LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                Return True
        End Select
        Return False
    End Function

    ' A filter value as its field's type (Double, Date or the text itself), read in the local form
    ' or the English one; Nothing when it is none of the type.
    Private Shared Function AlchemyFilterValueOfType(ByVal Field As LE_ALCHEMY_FIELD_ITEM_STRUCT, ByVal Value As String) As Object
        Dim Number As Double
        Dim Day As Date
        If AlchemyFieldIsNumber(Field) Then
            If Double.TryParse(Value, NumberStyles.Any, CultureInfo.CurrentCulture, Number) OrElse Double.TryParse(Value, NumberStyles.Any, CultureInfo.InvariantCulture, Number) Then Return Number
            Return Nothing
        End If
        If AlchemyFieldIsDate(Field) Then
            If Date.TryParse(Value, CultureInfo.CurrentCulture, DateTimeStyles.None, Day) OrElse Date.TryParse(Value, CultureInfo.InvariantCulture, DateTimeStyles.None, Day) Then Return Day
            Return Nothing
        End If
        Return Value
    End Function

    ''' <summary>
    ''' Adds a filter in the engine's own value form: the comparison written before ValueFrom
    ''' ("&lt;&gt;", "&gt;=", "&lt;=", "&gt;", "&lt;", "^" for upper case), a range when ValueTo is
    ''' given and not ValueFrom again, a list "&lt;&lt;a,b" (with "&lt;&gt;" not in it), "&lt;IS NULL&gt;" or
    ''' "&lt;IS NOT NULL&gt;", a wildcard search ("*" any text, "#" one character) as a LIKE. The
    ''' values are checked first unless NoCheckingFilterValues. ReplaceExistingDetailsIfPossible
    ''' puts it in place of the filter on the same field (and CodePathNo, when given). True when
    ''' the filter was not added (AlchemyFilterError says why).
    ''' </summary>
    Public Function AlchemyFilterAdd(ByRef CodePath As Object, ByRef ValueFrom As Object, ByRef ValueTo As Object, ByRef CodePathNo As Object, ByRef ReplaceExistingDetailsIfPossible As Object, ByRef NoCheckingFilterValues As Object, ByRef ExtendedOptions As Object) As Object
        Dim Path As String = CStr(If(CodePath, ""))
        Dim Value1 As String = CStr(If(ValueFrom, ""))
        Dim Value2 As String = CStr(If(ValueTo, ""))
        If Value2 = Value1 Then Value2 = "" ' equal from and to values are one value
        Dim Upper As Boolean
        Dim Compare As LS_ALCHEMY_FILTER_COMPARE
        Dim No As Short = CShort(Val(CStr(If(CodePathNo, 0))))
        Dim Replace As Short = 0

        AlchemyFilterError = ""
        If Not CBool(If(NoCheckingFilterValues, False)) AndAlso Not AlchemyFilterCheckValues(Path, Value1, Value2, AlchemyFilterError) Then Return True
        Dim Prefix As String = ""
        Dim IsList As Boolean
        AlchemyFilterValueSplit(Value1, Prefix, IsList)
        If Value1 = LE_FILTER_IS_NULL Then
            Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NULL : Value1 = "" : Value2 = ""
        ElseIf Value1 = LE_FILTER_IS_NOT_NULL Then
            Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_NULL : Value1 = "" : Value2 = ""
        ElseIf IsList Then
            Upper = Prefix.StartsWith("^")
            Compare = CType(xif(InStr(Prefix, "<>" & LE_FILTER_LIST_TAG) <> 0, LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL, LS_ALCHEMY_FILTER_COMPARE.IS_EQUAL), LS_ALCHEMY_FILTER_COMPARE)
            Value1 = Mid(Value1, InStr(Value1, LE_FILTER_LIST_TAG))
            Value2 = ""
        Else
            AlchemyFilterCompareOperatorsGet(Value1, Value2, Upper, Compare, True)
            If AlchemyFilterIsSqlLikeSearch(Value1) And (Compare = LS_ALCHEMY_FILTER_COMPARE.IS_EQUAL Or Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL Or Compare = LS_ALCHEMY_FILTER_COMPARE.IS_LIKE Or Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE) Then
                Compare = CType(xif(Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL Or Compare = LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE, LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE, LS_ALCHEMY_FILTER_COMPARE.IS_LIKE), LS_ALCHEMY_FILTER_COMPARE)
                Value1 = Value1.Replace("*", "%").Replace("#", "_")
                Value2 = ""
            End If
        End If

        If CBool(If(ReplaceExistingDetailsIfPossible, False)) Then
            For f As Short = 1 To curAlchemy.Filter.FilterCount
                If UCase(curAlchemy.Filter.Item(f).CodePath) = UCase(Path) And (No = 0 Or curAlchemy.Filter.Item(f).CodePathNo = No) Then Replace = f : Exit For
            Next
        End If
        If Not AlchemyQueryFilterAdd(Path, Compare, Value1, Value2, Upper) Then
            AlchemyFilterError = "Invalid code path '" & Path & "'"
            Return True
        End If
        With curAlchemy.Filter
            If No > 0 Then .Item(.FilterCount).CodePathNo = No
            .Item(.FilterCount).ExtendedOptions = CStr(If(ExtendedOptions, ""))
            If Replace > 0 Then
                .Item(Replace) = .Item(.FilterCount)
                .FilterCount -= 1S
                ReDim Preserve .Item(.FilterCount)
            End If
        End With
        Return False
    End Function

    ''' <summary>
    ''' The default low and high filter values that the product gives a field ("" when none):
    ''' its filter defaults each hold the code path, then the two values.
    ''' </summary>
    Public Function AlchemyFilterDefaultValuesGet(ByRef CodePath As String, ByRef ValueFrom As String, ByRef ValueTo As String) As Object
        Dim t, f, dt, df As Short
        ValueFrom = "" : ValueTo = ""
        If Not AlchemyCodePathResolve(CodePath, t, f) Then Return True
        With curAlchemyDef.Product(gProductCurrent).FilterDefaults
            For d As Integer = 1 To .Count
                If AlchemyCodePathResolve(.Item(d).Value(0), dt, df) AndAlso dt = t And df = f Then
                    ValueFrom = If(.Item(d).Value(1), "")
                    ValueTo = If(.Item(d).Value(2), "")
                    Exit For
                End If
            Next
        End With
        Return False
    End Function

    ''' <summary>
    ''' The filter value that matches an output value of a segment extract mode: the segment's
    ''' characters at its offset in a LIKE pattern ("__AB%" for "AB" from the third character).
    ''' </summary>
    Public Function AlchemyFilterCompOpSegmentBuild(ByRef Value As Object, ByRef ExtractType As LS_ALCHEMY_EXTRACT_MODE) As Object
        Dim Offset, Length As Short
        AlchemyOutputExtractTypeSegmentGet(ExtractType, Offset, Length)
        Return New String("_"c, Math.Max(0, Offset - 1)) & CStr(If(Value, "")) & "%"
    End Function

#End Region

#Region "Conversions between the local and the English form"

    ''' <summary>
    ''' Converts filter values of a field from the local form (the current culture's numbers and
    ''' dates, the current language's code conversions) to the English one: numbers with a point
    ''' and no grouping, dates as yyyy-MM-dd. The comparison before a value and each value of a
    ''' list stay. Returns "" or, when BeExact and a value is none of its type, the error.
    ''' </summary>
    Public Function AlchemyConvToEnglish(ByRef CodePath As Object, ByRef ValueFrom As Object, ByRef ValueTo As Object, ByRef BeExact As Object) As Object
        Return AlchemyConvFilterValues(CStr(CodePath), ValueFrom, ValueTo, CBool(If(BeExact, False)), True)
    End Function

    ''' <summary>
    ''' Converts filter values of a field from the English form to the local one (the reverse of
    ''' AlchemyConvToEnglish). Returns "" or, when BeExact and a value is none of its type, the error.
    ''' </summary>
    Public Function AlchemyConvToLocal(ByRef CodePath As Object, ByRef ValueFrom As Object, ByRef ValueTo As Object, ByRef BeExact As Object) As Object
        Return AlchemyConvFilterValues(CStr(CodePath), ValueFrom, ValueTo, CBool(If(BeExact, False)), False)
    End Function

    Private Function AlchemyConvFilterValues(ByVal CodePath As String, ByRef ValueFrom As Object, ByRef ValueTo As Object, ByVal BeExact As Boolean, ByVal ToEnglish As Boolean) As String
        Dim Field As LE_ALCHEMY_FIELD_ITEM_STRUCT
        Dim ErrorMessage As String = ""
        If Not AlchemyFieldFind(CodePath, Field) Then Return "Invalid code path '" & CodePath & "'"
        ValueFrom = AlchemyConvFilterValue(Field, CStr(If(ValueFrom, "")), BeExact, ToEnglish, ErrorMessage)
        If ErrorMessage <> "" Then Return ErrorMessage
        ValueTo = AlchemyConvFilterValue(Field, CStr(If(ValueTo, "")), BeExact, ToEnglish, ErrorMessage)
        Return ErrorMessage
    End Function

    Private Function AlchemyConvFilterValue(ByVal Field As LE_ALCHEMY_FIELD_ITEM_STRUCT, ByVal Value As String, ByVal BeExact As Boolean, ByVal ToEnglish As Boolean, ByRef ErrorMessage As String) As String
        Dim Items As New List(Of String)
        Dim FromCulture As CultureInfo = CType(xif(ToEnglish, CultureInfo.CurrentCulture, CultureInfo.InvariantCulture), CultureInfo)
        Dim Number As Double
        Dim Day As Date
        Dim Prefix As String = ""
        Dim IsList As Boolean

        If Value = "" Or AlchemyFilterIsSqlLikeSearch(Value) Then Return Value
        For Each Item As String In AlchemyFilterValueSplit(Value, Prefix, IsList)
            If AlchemyFieldIsNumber(Field) Then
                If Double.TryParse(Item, NumberStyles.Any, FromCulture, Number) Then
                    Item = Number.ToString(CType(xif(ToEnglish, CultureInfo.InvariantCulture, CultureInfo.CurrentCulture), CultureInfo))
                ElseIf BeExact Then
                    ErrorMessage = "The filter value '" & Item & "' is no number for field '" & Field.Description & "'"
                End If
            ElseIf AlchemyFieldIsDate(Field) Then
                If Date.TryParse(Item, FromCulture, DateTimeStyles.None, Day) Then
                    Item = CStr(xif(ToEnglish, Day.ToString(CStr(xif(Day.TimeOfDay.Ticks = 0, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss")), CultureInfo.InvariantCulture), Day.ToString(CStr(xif(Day.TimeOfDay.Ticks = 0, "d", "G")), CultureInfo.CurrentCulture)))
                ElseIf BeExact Then
                    ErrorMessage = "The filter value '" & Item & "' is no date for field '" & Field.Description & "'"
                End If
            ElseIf Len(Item) = 1 And If(Field.ConvAndCheck, "") <> "" Then
                Item = AlchemyConvCode(Field.ConvAndCheck, Item, ToEnglish)
            End If
            Items.Add(Item)
        Next
        Return Prefix & String.Join(",", Items)
    End Function

    ' A one-character code through the product's conversion codes of the field's tag: the current
    ' language's combination to the English one (index 0), or back.
    Private Function AlchemyConvCode(ByVal Tag As String, ByVal Code As String, ByVal ToEnglish As Boolean) As String
        With curAlchemyDef.Product(gProductCurrent).Conversions
            Dim Language As Short = .LanguageIndex
            For c As Integer = 1 To .Count
                If UCase(.Item(c).Code) <> UCase(Tag) Or .Item(c).AlwaysInEnglish Or .Item(c).Combinations Is Nothing Then Continue For
                Dim Local As String = If(.Item(c).Combinations(Language), "")
                Dim English As String = If(.Item(c).Combinations(0), "")
                For p As Integer = 1 To Math.Min(Len(Local), Len(English))
                    If ToEnglish And Mid(Local, p, 1) = Code Then Return Mid(English, p, 1)
                    If Not ToEnglish And Mid(English, p, 1) = Code Then Return Mid(Local, p, 1)
                Next
            Next
        End With
        Return Code
    End Function

#End Region

#Region "Outputs"

    ''' <summary>
    ''' Adds an output column (the field, its extract mode and sort) with the input index
    ''' CodePathNo and its extended options. True when the code path names no field.
    ''' </summary>
    Public Function AlchemyOutputAdd(ByRef CodePath As Object, ByRef ExtractMode As Object, ByRef SortOrder As Object, ByRef SortDirection As Object, ByRef CodePathNo As Object, ByRef ExtendedOptions As Object) As Object
        If Not AlchemyQueryOutputAdd(CStr(CodePath), CType(ExtractMode, LS_ALCHEMY_EXTRACT_MODE), CShort(If(SortOrder, 0)), CType(If(SortDirection, 0), LS_ALCHEMY_SORT), "") Then
            Engine.Debug.WarningWindow("AlchemyOutputAdd", "Invalid code path '" & CStr(CodePath) & "'")
            Return True
        End If
        With curAlchemy.Output
            If CShort(If(CodePathNo, 0)) > 0 Then .Item(.OutputCount).CodePathNo = CShort(CodePathNo)
            .Item(.OutputCount).ExtendedOptions = CStr(If(ExtendedOptions, ""))
        End With
        Return False
    End Function

    ''' <summary>
    ''' The name of an extract mode ("Sum", "Count" ...; ShortName gives the SQL function), with
    ''' "(Reverse Sign)" for a reversed mode as the output's ExtractType gives it (negative).
    ''' </summary>
    Public Function AlchemyExtractTypeDescriptionGet(ByRef ExtractType As Object, ByRef ShortName As Object) As String
        Dim Mode As Integer = CInt(ExtractType)
        Dim Reverse As Boolean = Mode < 0
        Dim Text As String
        If Mode = LS_ALCHEMY_EXTRACT_MODE.IS_NONE_REVERSE_SIGN Then Mode = LS_ALCHEMY_EXTRACT_MODE.IS_NONE
        Mode = Math.Abs(Mode)
        Dim Brief As Boolean = CBool(If(ShortName, False))
        Select Case Mode
            Case LS_ALCHEMY_EXTRACT_MODE.IS_NONE : Text = CStr(xif(Brief, "", "Value"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_SUM : Text = CStr(xif(Brief, "SUM", "Sum"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_COUNT : Text = CStr(xif(Brief, "COUNT", "Count"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_AVERAGE : Text = CStr(xif(Brief, "AVG", "Average"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_MIN : Text = CStr(xif(Brief, "MIN", "Minimum"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_MAX : Text = CStr(xif(Brief, "MAX", "Maximum"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_SUM : Text = CStr(xif(Brief, "SUM DISTINCT", "Distinct Sum"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_COUNT : Text = CStr(xif(Brief, "COUNT DISTINCT", "Distinct Count"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_AVERAGE : Text = CStr(xif(Brief, "AVG DISTINCT", "Distinct Average"))
            Case LS_ALCHEMY_EXTRACT_MODE.IS_CALCULATED_FIELD : Text = "Calculated Field"
            Case LS_ALCHEMY_EXTRACT_MODE.IS_FILTERED_COLUMN : Text = "Filtered Column"
            Case LS_ALCHEMY_EXTRACT_MODE.IS_LOOKUP_CODE : Text = "Lookup Code"
            Case LS_ALCHEMY_EXTRACT_MODE.IS_LOOKUP_DESC : Text = "Lookup Description"
            Case LS_ALCHEMY_EXTRACT_MODE.IS_LOOKUP_SHORT_DESC : Text = "Lookup Short Description"
            Case LS_ALCHEMY_EXTRACT_MODE.IS_PLACE_HOLDER : Text = "Place Holder"
            Case LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_1 To LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_9 : Text = "Hierarchy Level " & (Mode - LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_STUFF_START)
            Case LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_STUFF_START To LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_STUFF_END : Text = "Hierarchy"
            Case LS_ALCHEMY_EXTRACT_MODE.IS_ON_COLUMNS_NONE To LS_ALCHEMY_EXTRACT_MODE.IS_ON_COLUMNS_LOOKUP_SHORT_DESC : Text = "On Columns"
            Case LS_ALCHEMY_EXTRACT_MODE.IS_SEQMENT_START To LS_ALCHEMY_EXTRACT_MODE.IS_SEQMENT_END : Text = "Segment"
            Case Else : Text = ""
        End Select
        If Reverse Then Text = Trim(Text & " (Reverse Sign)")
        Return Text
    End Function

    ''' <summary>
    ''' Writes the rows of the executed query from the current one on into Buffer, a line a row
    ''' (columns by tab, lines by CR LF), headed by the header codes and the captions when asked;
    ''' at most BlockRows rows (0 for all), each added to RowCount. True when the result was
    ''' already at its end.
    ''' </summary>
    Public Function AlchemyOutputValuesToBuffer(ByRef Buffer As Object, ByRef RowCount As Object, ByRef OutputHeader As Object, ByRef OutputCaptions As Object, ByRef BlockRows As Object) As Boolean
        Dim Text As New Text.StringBuilder
        Dim Line As New List(Of String)
        Dim Rows As Integer
        Dim AtEnd As Boolean = AlchemyExecuteEof()

        With curAlchemy.Output
            If CBool(If(OutputHeader, False)) Then
                For no As Short = 1 To .Map.Count : Line.Add(AlchemyBufferCell(.Map.Item(no).Header)) : Next
                Text.Append(String.Join(vbTab, Line) & vbCrLf) : Line.Clear()
            End If
            If CBool(If(OutputCaptions, False)) Then
                For no As Short = 1 To .Map.Count : Line.Add(AlchemyBufferCell(.Map.Item(no).Caption)) : Next
                Text.Append(String.Join(vbTab, Line) & vbCrLf) : Line.Clear()
            End If
            While Not AlchemyExecuteEof() AndAlso (CInt(If(BlockRows, 0)) <= 0 OrElse Rows < CInt(BlockRows))
                For no As Short = 1 To .Map.Count : Line.Add(AlchemyBufferCell(.Item(.Map.Item(no).ValueIndex).Value)) : Next
                Text.Append(String.Join(vbTab, Line) & vbCrLf) : Line.Clear()
                Rows += 1
                AlchemyExecuteMoveNext()
            End While
        End With
        Buffer = Text.ToString()
        RowCount = CInt(If(RowCount, 0)) + Rows
        Return AtEnd
    End Function

    Private Shared Function AlchemyBufferCell(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        If TypeOf Value Is Date Then Return CDate(Value).ToString(If(CDate(Value).TimeOfDay.Ticks = 0, "yyyy-MM-dd", "yyyy-MM-dd HH:mm:ss"), CultureInfo.InvariantCulture)
        Return Convert.ToString(Value, CultureInfo.InvariantCulture).Replace(vbTab, " ").Replace(vbCr, " ").Replace(vbLf, " ")
    End Function

#End Region

#Region "SQL text helpers"

    ''' <summary>
    ''' The value with its single quotes doubled for a SQL string literal; Enclose puts it in
    ''' quotes as well.
    ''' </summary>
    Public Function AlchemyQuote(ByRef Value As Object, ByRef Enclose As Object) As Object
        Dim Text As String = Replace(CStr(If(Value, "")), "'", "''")
        If CBool(If(Enclose, False)) Then Text = "'" & Text & "'"
        Return Text
    End Function

    ''' <summary>
    ''' The first text in Buffer that StartTag opens and EndTag closes: Isolate gets it with its
    ''' tags, Between without. True (both "") when there is none.
    ''' </summary>
    Public Function AlchemyControlTagsGetBetween(ByRef Buffer As Object, ByRef StartTag As Object, ByRef EndTag As Object, ByRef Isolate As Object, ByRef Between As Object) As Object
        Dim Text As String = CStr(If(Buffer, ""))
        Dim Opening As String = CStr(If(StartTag, ""))
        Dim Closing As String = CStr(If(EndTag, ""))
        Dim StartAt, EndAt As Integer

        Isolate = "" : Between = ""
        If Opening = "" Or Closing = "" Then Return True
        StartAt = Text.IndexOf(Opening, StringComparison.Ordinal)
        If StartAt < 0 Then Return True
        EndAt = Text.IndexOf(Closing, StartAt + Opening.Length, StringComparison.Ordinal)
        If EndAt < 0 Then Return True
        Between = Text.Substring(StartAt + Opening.Length, EndAt - StartAt - Opening.Length)
        Isolate = Text.Substring(StartAt, EndAt + Closing.Length - StartAt)
        Return False
    End Function

    ''' <summary>
    ''' Splits a SQL script into its statements, each ended by a line "GO", into List(1 to
    ''' Count); ClearList starts the list afresh, else the statements are added to it. Blank
    ''' statements are left out.
    ''' </summary>
    Public Function AlchemySqlSplitStatement(ByRef Buffer As Object, ByRef List As Object, ByRef Count As Object, ByRef ClearList As Object) As Object
        Dim Items As New List(Of String)
        Dim Statement As New Text.StringBuilder

        If CBool(If(ClearList, False)) OrElse List Is Nothing Then
            Items.Add("")
        Else
            Dim Old() As String = CType(List, String())
            For i As Integer = 0 To Math.Min(CInt(If(Count, 0)), UBound(Old))
                Items.Add(Old(i))
            Next
        End If
        For Each Line As String In Split(Replace(CStr(If(Buffer, "")), vbCr, ""), vbLf)
            If UCase(Trim(Line)) = "GO" Then
                If Trim(Statement.ToString()) <> "" Then Items.Add(Statement.ToString())
                Statement.Clear()
            Else
                Statement.Append(Line & vbLf)
            End If
        Next
        If Trim(Statement.ToString()) <> "" Then Items.Add(Statement.ToString())
        List = Items.ToArray()
        Count = CShort(Items.Count - 1)
        Return False
    End Function

#End Region

End Class
