' Converts between the live Alchemy query state and portable forms: a csDtoQueryItem describing
' the query, an ADO.NET DataSet holding the result rows, and the header and column list of a
' csDtoRecordSet. TransferAlchemyToQuery maps Alchemy enums onto csDtoQuery enums one value at a
' time and calls ExtendedOptionsDeparse, which uses ExtendedOptionsDeparseHelper to pull tagged
' text out of each output's extended options. All of these methods read the shared Alchemy object
' and its cursors. The filter and output-list loops first position their cursor with Find or
' ListFind and advance it at the end of each pass. TransferResultToDataSet instead reads
' Alchemy.Output from wherever it currently stands until Eof. Failures produce Nothing in
' TransferAlchemyToQuery, are skipped silently in TransferResultToDataSet, and are reported as
' False plus a feedback entry in _TransferDataHeaderGet.
Partial Public Class csDtoQuery


    ''' <summary>
    ''' Any exception anywhere in the build discards the partly filled item and returns Nothing, so
    ''' callers must test for Nothing rather than for an empty query.
    ''' </summary>
    Public Function TransferAlchemyToQuery() As csDtoQueryItem

        Dim q As New csDtoQueryItem

        Try

            With q

                ' Resets the item first, so any property not mapped below keeps the value Clear
                ' gives it.
                .Clear()

                'Query Mode
                Select Case Alchemy.System.QueryMode
                    ' Each Alchemy query mode maps to the DTO mode of the same name; a mode not
                    ' listed here leaves QueryMode as Clear set it.
                    Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_LINK : .QueryMode = LS_QUERY_MODE.IS_SUMMARY_LINK
                    Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_REPORT : .QueryMode = LS_QUERY_MODE.IS_SUMMARY_REPORT
                    Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DETAIL_REPORT : .QueryMode = LS_QUERY_MODE.IS_DETAIL_REPORT
                    Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DATA_LINK : .QueryMode = LS_QUERY_MODE.IS_DATA_LINK
                    Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_TASK : .QueryMode = LS_QUERY_MODE.IS_TASK
                    Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_PROMPT : .QueryMode = LS_QUERY_MODE.IS_PROMPT
                End Select

                .ProductCode = Alchemy.Product.Code
                .TableCode = Alchemy.Table.CodeInternalCurrentDisplayTree

            End With

            'FILTER TOP - SETTINGS

            With q.FilterList

                ' Select Case True runs the first branch whose condition holds, so a "%" anywhere
                ' wins over plain text, and only an empty Top falls through to IS_NONE.
                Select Case True

                    Case InStr(Alchemy.System.Top, "%") <> 0

                        ' Val reads leading numeric characters only, so "10%" yields 10 percent
                        ' and "25" yields 25 rows, while non-numeric text such as "abc" yields 0
                        ' with mode IS_ROWS.
                        .Top = Val(Alchemy.System.Top)
                        .TopMode = LS_QUERY_TOP.IS_PERCENT

                    Case Len(Alchemy.System.Top) <> 0

                        .Top = Val(Alchemy.System.Top)
                        .TopMode = LS_QUERY_TOP.IS_ROWS

                    Case Else

                        .Top = 0
                        .TopMode = LS_QUERY_TOP.IS_NONE

                End Select

                'FILTER - BUILD

                Alchemy.Filter.Find()

                ' Walks every filter from the position set by Find; the MoveNext at the end of
                ' each pass is what lets Eof become true.
                While Not Alchemy.Filter.Eof

                    ' Add appends a new filter item to the DTO list and returns it for filling.
                    Dim f As csDtoQueryFilterItem = .Add

                    With f

                        .CodePath = Alchemy.Filter.CodePath
                        .Index = Alchemy.Filter.CodePathNo
                        ' IS_EQUAL is a default that is kept whenever the compare result below
                        ' matches none of the listed cases.
                        .Action = csDtoQuery.LS_QUERY_FILTER_ACTION.IS_EQUAL

                        ' Alchemy filter values are 1-based while the DTO array is 0-based, so
                        ' Alchemy value 1 lands in slot 0 and value 2 in slot 1.
                        .Value(0) = Alchemy.Filter.Value(1)
                        .Value(1) = Alchemy.Filter.Value(2)

                        ' Only an exact count of four grows the array; ReDim Preserve keeps slots
                        ' 0 and 1 and adds slots 2 and 3, while any other count copies just the
                        ' first two values.
                        If Alchemy.Filter.ValueCount = 4 Then
                            ReDim Preserve .Value(3)
                            .Value(2) = Alchemy.Filter.Value(3)
                            .Value(3) = Alchemy.Filter.Value(4)
                        End If

                        Dim apply As Boolean
                        Dim compare As csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE

                        ' apply and compare are read straight after this call, so the call is
                        ' relied on to set them from the first two values.
                        Alchemy.AlchemyBase.AlchemyFilterCompareOperatorsGet(.Value(0), .Value(1), apply, compare, True)

                        Select Case compare

                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_EQUAL : .Action = LS_QUERY_FILTER_ACTION.IS_EQUAL
                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL : .Action = LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL
                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_BETWEEN : .Action = LS_QUERY_FILTER_ACTION.IS_BETWEEN
                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN : .Action = LS_QUERY_FILTER_ACTION.IS_NOT_BETWEEN

                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN : .Action = LS_QUERY_FILTER_ACTION.IS_GREATER_THAN
                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN_OR_EQUAL : .Action = LS_QUERY_FILTER_ACTION.IS_GREATER_THAN_EQUAL_TO
                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN : .Action = LS_QUERY_FILTER_ACTION.IS_LESS_THAN
                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN_OR_EQUAL : .Action = LS_QUERY_FILTER_ACTION.IS_LESS_THAN_OR_EQUAL_TO

                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_LIKE : .Action = LS_QUERY_FILTER_ACTION.IS_LIKE
                            Case csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE : .Action = LS_QUERY_FILTER_ACTION.IS_NOT_LIKE

                        End Select

                        ' When apply comes back True, the filter is marked to compare through the
                        ' upper-case function; otherwise ApplyFunction is left as the new item had
                        ' it.
                        If apply Then
                            .ApplyFunction = LS_QUERY_FILTER_FUNCTION.IS_UPPER
                        End If

                    End With

                    Alchemy.Filter.MoveNext()

                End While

            End With

            'OUTPUT - BUILD

            With q.OutputList


                ' ListFind positions the output list cursor, and ListMoveNext at the end of each
                ' pass advances it until ListEof.
                Alchemy.Output.ListFind()

                While Not Alchemy.Output.ListEof

                    Dim o As csDtoQueryOutputItem = .Add

                    Dim extractMode As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE

                    With o

                        .CodePath = Alchemy.Output.ListCodePath
                        .Index = Alchemy.Output.ListCodePathNo

                        ' A negative extract mode carries a sign reversal: ReverseSign is set and
                        ' the magnitude is used for the mapping, so a mode of -n is treated as n
                        ' with its sign reversed.
                        extractMode = Alchemy.Output.ListExtractMode

                        If extractMode < 0 Then
                            .ReverseSign = True
                            ' IS_NONE_REVERSE_SIGN is mapped straight to IS_NONE instead of being
                            ' negated like the other negative modes.
                            If extractMode = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_NONE_REVERSE_SIGN Then
                                extractMode = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_NONE
                            Else
                                extractMode = -extractMode
                            End If

                        Else
                            .ReverseSign = False
                        End If

                        ' The range-balance mode is carried as IS_SUM; IS_CALCULATED_FIELD and any
                        ' unlisted mode leave ExtractType unchanged.
                        Select Case extractMode
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_NONE : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_RANGE_BALANCE_CAL_START : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_COUNT : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_COUNT
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_AVERAGE : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_AVERAGE
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_MAX : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_MIN : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MIN
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_AVERAGE : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_AVERAGE
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_COUNT : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_COUNT
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_SUM : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_SUM
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_CALCULATED_FIELD 'Not Handled

                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_DRILL_MODE : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_DRILL_MODE

                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_1 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_1
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_2 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_2
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_3 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_3
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_4 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_4
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_5 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_5
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_6 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_6
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_7 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_7
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_8 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_8
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_9 : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_9

                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_N : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_N
                            Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_HIERARCHY_LEVEL_X : .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_X

                            ' Modes from 10000 to 19999 are segment modes. SegmentOffset and
                            ' SegmentLength are passed for the call to fill, and ExtractType is
                            ' set to IS_SEGMENT only when the call returns False.
                            Case 10000 To 19999

                                'SEGMENT
                                If Alchemy.AlchemyBase.AlchemyOutputExtractTypeSegmentGet(extractMode, o.SegmentOffset, o.SegmentLength) Then

                                Else
                                    .ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SEGMENT
                                End If

                        End Select

                        .SortIndex = Alchemy.Output.ListSortOrder

                        ' Only an explicit descending direction is kept; don't-care and every
                        ' other value become ascending.
                        Select Case Alchemy.Output.ListSortDirection
                            Case csAlchemyConstants.LS_ALCHEMY_SORT.IS_DESCENDING : .SortMode = LS_QUERY_OUTPUT_SORT.IS_DESCENDING
                            Case csAlchemyConstants.LS_ALCHEMY_SORT.IS_DONT_CARE : .SortMode = LS_QUERY_OUTPUT_SORT.IS_ASCENDING
                            Case Else : .SortMode = LS_QUERY_OUTPUT_SORT.IS_ASCENDING
                        End Select


                        'EXTRACTED - EXTENDED OPTIONS

                        ExtendedOptionsDeparse(Alchemy.Output.ListExtendedOptions, o)

                        'ALIAS
                        .Alaise = Alchemy.Output.ListAlias


                    End With

                    ' Advances the output list; without it the loop would never reach ListEof.
                    Alchemy.Output.ListMoveNext()

                End While

            End With

        Catch ex As Exception

            ' The partly built q is dropped and Nothing is returned instead.
            Return Nothing

        End Try

        Return q

    End Function

    ''' <summary>
    ''' Fills ScalingInsideAggregations, ScalingOutsideAggregations and Format from tagged text. For
    ''' example, "&lt;sNf&gt;#,##0&lt;/sNf&gt;" gives Format "#,##0" and both scaling values "".
    ''' Blank input returns early and leaves all three properties untouched.
    ''' </summary>
    Private Sub ExtendedOptionsDeparse(extendedOptions As String, item As csDtoQueryOutputItem)

        extendedOptions = extendedOptions.Trim

        If extendedOptions = "" Then
            Return
        End If

        ' Every "{_sf_}" marker is removed before the tags are searched, so it never appears in
        ' any extracted value.
        extendedOptions = extendedOptions.Replace("{_sf_}", "")

        item.ScalingInsideAggregations = ExtendedOptionsDeparseHelper(extendedOptions, "<sFm1>", "</sFm1>")
        item.ScalingOutsideAggregations = ExtendedOptionsDeparseHelper(extendedOptions, "<sFm2>", "</sFm2>")
        item.Format = ExtendedOptionsDeparseHelper(extendedOptions, "<sNf>", "</sNf>")

    End Sub

    ''' <summary>
    ''' Returns the text between the first tagStart and the first tagEnd, or "" if either tag is
    ''' absent. For "&lt;sFm1&gt;1000&lt;/sFm1&gt;", start is 0 + 6 = 6, end is 10, and Substring(6,
    ''' 4) gives "1000".
    ''' </summary>
    Private Function ExtendedOptionsDeparseHelper(extendedOptions As String, tagStart As String, tagEnd As String) As String

        Dim start As Integer = extendedOptions.IndexOf(tagStart)

        If start = -1 Then
            Return ""
        End If

        ' Moves start past the opening tag so the tag itself is not part of the result.
        start += tagStart.Length

        Dim [end] As Integer = extendedOptions.IndexOf(tagEnd)

        If [end] = -1 Then
            Return ""
        End If

        Return extendedOptions.Substring(start, [end] - start)

    End Function

    ''' <summary>
    ''' Builds a DataSet named "Table" holding one DataTable named "Row". It has one column per
    ''' output field, named C1, C2 and so on in field order, and one row per remaining output
    ''' record, with type and naming metadata kept in extended properties.
    ''' </summary>
    Public Function TransferResultToDataSet() As DataSet

        Dim ds As New DataSet("Table")
        Dim i As Short
        Dim j As Integer

        Dim dt As DataTable = ds.Tables.Add("Row")
        ' The DataColumn created here is replaced by the column returned from Columns.Add on each
        ' field.
        Dim dc As DataColumn = New DataColumn
        Dim dr As DataRow

        ' Product and table identity travel as DataSet extended properties; readers must use the
        ' keys exactly as written here, including "TableInernalCode".
        ds.ExtendedProperties("ProductCode") = Alchemy.Product.Code
        ds.ExtendedProperties("ProductDescription") = Alchemy.Product.Description
        ds.ExtendedProperties("TableInernalCode") = Alchemy.Table.CodeInternalCurrentDisplayTree
        ds.ExtendedProperties("TableDescription") = Alchemy.Table.Description(False)

        Dim formatTable As Boolean = Alchemy.Output.FormatTableRequired

        ' Alchemy output fields are numbered from 1, so field i becomes column "C" & i at ordinal
        ' i - 1.
        For i = 1 To Alchemy.Output.FieldCount

            ' An exception for one field is swallowed by the empty Catch and the loop goes on to
            ' the next field.
            Try

                ' Columns.Add by name creates a String column, and its DataType can still be
                ' changed below because the table holds no rows yet.
                dc = dt.Columns.Add("C" & i)

                dc.ExtendedProperties.Add("CodePath", Alchemy.Output.CodePath(i, True))
                dc.ExtendedProperties.Add("Header", Alchemy.Output.Header(i))

                dc.Caption = Alchemy.Output.Caption(i)
                ' ADO.NET lets values be set on a detached new row before Rows.Add, so the row
                ' loop can still fill these read-only columns.
                dc.ReadOnly = True

                With Alchemy.Output

                    ' Currency and percent both become Decimal, and the five date and time kinds
                    ' all become DateTime. The VarType property keeps the original kind apart for
                    ' consumers. An unknown kind becomes String tagged "??".
                    Select Case .VariableType(i)

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                            dc.DataType = System.Type.GetType("System.String")
                            dc.ExtendedProperties.Add("VarType", "String")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE
                            dc.DataType = System.Type.GetType("System.Double")
                            dc.ExtendedProperties.Add("VarType", "Double")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY
                            dc.DataType = System.Type.GetType("System.Decimal")
                            dc.ExtendedProperties.Add("VarType", "Currency")

                        ' Alchemy's INTEGER maps to 16-bit Int16 and LONG to 32-bit Int32, and
                        ' VarType records them by their VB.NET names Short and Integer.
                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER
                            dc.DataType = System.Type.GetType("System.Int16")
                            dc.ExtendedProperties.Add("VarType", "Short")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG
                            dc.DataType = System.Type.GetType("System.Int32")
                            dc.ExtendedProperties.Add("VarType", "Integer")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE
                            dc.DataType = System.Type.GetType("System.Single")
                            dc.ExtendedProperties.Add("VarType", "Single")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
                            dc.DataType = System.Type.GetType("System.Decimal")
                            dc.ExtendedProperties.Add("VarType", "Percent")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
                            dc.DataType = System.Type.GetType("System.DateTime")
                            dc.ExtendedProperties.Add("VarType", "Date")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME
                            dc.DataType = System.Type.GetType("System.DateTime")
                            dc.ExtendedProperties.Add("VarType", "DateTime")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                            dc.DataType = System.Type.GetType("System.DateTime")
                            dc.ExtendedProperties.Add("VarType", "DateTimeSec")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME
                            dc.DataType = System.Type.GetType("System.DateTime")
                            dc.ExtendedProperties.Add("VarType", "Time")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC
                            dc.DataType = System.Type.GetType("System.DateTime")
                            dc.ExtendedProperties.Add("VarType", "TimeSec")

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                            dc.DataType = System.Type.GetType("System.String")
                            dc.ExtendedProperties.Add("VarType", "Period")

                        Case Else
                            dc.DataType = System.Type.GetType("System.String")
                            dc.ExtendedProperties.Add("VarType", "??")

                    End Select

                End With

            Catch

            Finally

            End Try


        Next

        ' Rows are read from the output's current position, not a rewound one, until Eof.
        While Not Alchemy.Output.Eof

            ' A row that fails, for example because a value cannot convert to its column type, is
            ' dropped without notice while later rows are still read.
            Try

                dr = dt.NewRow

                For i = 1 To Alchemy.Output.FieldCount

                    ' Converts the 1-based field number to the 0-based column ordinal, so field 1
                    ' goes to column C1 at ordinal 0.
                    j = i - 1

                    dr(j) = Alchemy.Output.Value(i)

                Next

                dt.Rows.Add(dr)

            Catch

            End Try

            ' Sits outside the Try, so the cursor advances even after a failed row and the loop
            ' cannot stick on one record.
            Alchemy.Output.MoveNext()

        End While


        Return ds

    End Function

    ''' <summary>
    ''' Fills xRs in two guarded phases, general settings and then columns. A failure in either
    ''' phase adds an ERROR_INTERNAL feedback entry with its own message prefix and returns False,
    ''' and columns added before the failure stay in xRs. True is returned only when both phases
    ''' finish.
    ''' </summary>
    Private Function _TransferDataHeaderGet(ByRef xRs As csDtoRecordSet, ByRef xQueryFeedBackList As csDtoQueryFeedBackList) As Boolean

        Dim col As csDtoRecordSetColumnItem
        Dim colCount As Short
        Dim i As Short

        Try

            colCount = Alchemy.Output.FieldCount

            xRs.ProductCode = Alchemy.Product.Code
            ' The raw Alchemy query mode is stored here without the enum mapping that
            ' TransferAlchemyToQuery applies.
            xRs.QueryMode = Alchemy.System.QueryMode
            xRs.ColumnCount = colCount

        Catch ex As Exception

            xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "General Settings Error " & ex.Message)

            Return False

        End Try

        Try

            ' Columns are added in field order, so xRs column index i - 1 matches output field i;
            ' the buffer pass below relies on that pairing.
            For i = 1 To colCount

                col = xRs.Columns.Add

                With col

                    .CodePath = Alchemy.Output.CodePath(i, True)

                    'SP 93*
                    If Alchemy.Output.IsJoinLookup(i) Then
                        ' For a join lookup field, the lookup's code path replaces the field's own
                        ' code path before any naming below uses it.
                        .CodePath = Alchemy.Output.JoinLookupCodePath(i)
                    End If

                    .Header = Alchemy.Output.Header(i) 'Not Used, ie. CACHE/Transfer to Table/Listing uses Code/Path

                    .Description = Alchemy.Output.Caption(i)

                    'Note: As Alchemy querysql is now generating column names as field aliases
                    'The DataGrid autocolumn generate will use this field to name columns
                    'So.... assign the code/path to this value for autocolumn generator

                    If Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.LookupMode Then

                        'SP10
                        'In Lookup Mode, just the code/path and others fields
                        'ie. the 3 OLAP buffer fields are returned - see above

                        .DescriptionWithPath = .CodePath


                    Else

                        ' InStr returns a position and any nonzero position counts as True, so
                        ' "SUB_SELECT[" anywhere in the path makes the caption serve as both code
                        ' path and name.
                        If InStr(.CodePath, "SUB_SELECT[") Then

                            .CodePath = .Description
                            .DescriptionWithPath = .Description

                        Else

                            ' When CodeCheck accepts the code path, a non-aliased column is named
                            ' by the path. Otherwise it takes Alchemy.Field's path-qualified
                            ' description. Aliased columns keep their caption either way.
                            If Alchemy.Field.CodeCheck(.CodePath) Then

                                If Alchemy.Output.IsAlais(i) Then
                                    .DescriptionWithPath = .Description
                                Else
                                    .DescriptionWithPath = .CodePath
                                End If

                            Else

                                If Alchemy.Output.IsAlais(i) Then
                                    .DescriptionWithPath = .Description
                                Else
                                    .DescriptionWithPath = Alchemy.Field.DescriptionWithPath(.CodePath, .Description)
                                End If

                            End If

                        End If

                    End If

                    .DataType = Alchemy.Output.VariableType(i)
                    ' The length starts from the field's maximum length and may be overridden
                    ' twice: lookup descriptions get 100, and the type checks below then win. For
                    ' example, a lookup description of date type ends at 10.
                    .Length = Alchemy.AlchemyBase.AlchemyFieldMaxLength(i)

                    Select Case Alchemy.Output.ExtractType(i)

                        Case csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_LOOKUP_DESC, csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_LOOKUP_SHORT_DESC
                            .Length = 100

                    End Select

                    Select Case Alchemy.Output.VariableType(i)

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE,
                             csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE,
                             csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT
                            ' Only these six types are flagged numeric; the string, date, time and
                            ' period kinds keep the IsNumeric value that Add gave them.
                            .IsNumeric = True

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERIOD
                            .Length = 8

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATE
                            .Length = 10

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DATETIME_SEC
                            .Length = 20

                        Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME
                            ' IS_TIME_SEC has no case here, so it keeps the length set earlier.
                            .Length = 8

                    End Select

                End With

            Next


            ' The rename pass runs only when the SQL buffer is active. It touches only non-aliased
            ' columns, or every column when in lookup mode. IsAlais takes i + 1 because xRs
            ' columns are 0-based and output fields are 1-based.
            If Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Active Then

                Select Case Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Buffer.OptionFieldLanguageSet

                    ' Both the description and the path-qualified name become the bare code path.
                    Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_BUFFER_COLUMN_FIELDS.IS_CODEPATHS
                        'Change Column name so DataGrid AutoColumn gen will show code/path
                        For i = 0 To xRs.Columns.Item.Length - 1
                            If (Alchemy.Output.IsAlais(i + 1) = False) Or (Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.LookupMode = True) Then
                                xRs.Columns.Item(i).Description = xRs.Columns.Item(i).CodePath
                                xRs.Columns.Item(i).DescriptionWithPath = xRs.Columns.Item(i).CodePath
                            End If
                        Next

                    ' Same as the code-path option, but Header is also set. It is the code path
                    ' for renamed columns and the caption for aliased ones outside lookup mode.
                    Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_BUFFER_COLUMN_FIELDS.IS_CODEPATHS_AND_HEADERS
                        'Change Column name so DataGrid AutoColumn gen will show code/path
                        For i = 0 To xRs.Columns.Item.Length - 1
                            If (Alchemy.Output.IsAlais(i + 1) = False) Or (Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.LookupMode = True) Then
                                xRs.Columns.Item(i).Description = xRs.Columns.Item(i).CodePath
                                xRs.Columns.Item(i).DescriptionWithPath = xRs.Columns.Item(i).CodePath
                                xRs.Columns.Item(i).Header = xRs.Columns.Item(i).CodePath
                            Else
                                xRs.Columns.Item(i).Header = xRs.Columns.Item(i).Description
                            End If
                        Next

                    ' Only DescriptionWithPath is changed; the caption in Description stays as
                    ' built above.
                    Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_BUFFER_COLUMN_FIELDS.IS_CODEPATH_MIXED
                        'Change Column name so DataGrid AutoColumn gen will show code/path
                        For i = 0 To xRs.Columns.Item.Length - 1
                            If (Alchemy.Output.IsAlais(i + 1) = False) Or (Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.LookupMode = True) Then
                                xRs.Columns.Item(i).DescriptionWithPath = xRs.Columns.Item(i).CodePath
                            End If
                        Next


                    Case csAlchemyGlobal.LS_ALCHEMY_QUERY_SQL_BUFFER_COLUMN_FIELDS.IS_CODEPATH_GROOMED

                        'Use this option for BIE SSAS conn
                        For i = 0 To xRs.Columns.Item.Length - 1
                            If (Alchemy.Output.IsAlais(i + 1) = False) Or (Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.LookupMode = True) Then
                                ' Slashes, dots, asterisks and spaces in the code path become
                                ' underscores, so "SALES/AMT.X" becomes "SALES_AMT_X", and that
                                ' text is used for both names.
                                xRs.Columns.Item(i).DescriptionWithPath = Replace(Replace(Replace(Replace(xRs.Columns.Item(i).CodePath, "/", "_"), ".", "_"), "*", "_"), " ", "_")
                                xRs.Columns.Item(i).Description = xRs.Columns.Item(i).DescriptionWithPath
                            End If
                        Next
                End Select

            End If

        Catch ex As Exception

            ' Reports which column phase failed, using the exception's message, before returning
            ' False.
            xQueryFeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Columns Error " & ex.Message)

            Return False

        End Try

        ' Reached only after both phases completed without an exception.
        Return True

    End Function

End Class
