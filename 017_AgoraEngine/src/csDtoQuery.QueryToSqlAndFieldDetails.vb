Partial Public Class csDtoQuery

#Region " Private / Public Variables "

#End Region

#Region " Query <-> SQL Builders "

    'COPYALSO csQuery  (the same structure is also found within the Alchemy Query class)
    Public Function ConvertQueryToSQL(ByRef pQueryItem As csDtoQueryItem, ByRef SQLstatement As String) As csDtoQueryFeedBackList
        '
        ' Builds up an SQL statement from a query
        '
        Dim FeedBackList As New csDtoQueryFeedBackList

        ' The statement is built from separate SELECT, FROM, WHERE and ORDER BY parts and joined
        ' only at the end, so a failure anywhere leaves SQLstatement as the caller passed it and
        ' only the feedback list reports the error.
        Try

            'Make up the SQL statement
            '-------------------------

            Dim SqlFrom As String = ""
            Dim SqlWhere As String = ""
            Dim SqlSelect As String = ""
            Dim SqlOrderBy As String = ""

            ' A non-blank lookup code switches on lookup mode, which adds the SET LOOKUPCODE lines
            ' further down. FilterList is read here before any Nothing check, so a query without a
            ' filter list throws and comes back as an internal error.
            Dim IsLookupMode As Boolean = Not (Trim(pQueryItem.FilterList.Options.LookupCode) = "")

            ' The product and table codes share one bracketed name, for example product "P1" and
            ' table "T" give "FROM [P1.T]".
            SqlFrom = "FROM [" + pQueryItem.ProductCode + "." + pQueryItem.TableCode + "]" & vbCrLf

            SqlSelect = "SELECT" & vbCrLf
            ' Only the two TOP modes change the SELECT line, and only when Top is not zero. For
            ' example IS_PERCENT with Top 10 gives "SELECT TOP 10 PERCENT", and IS_ROWS with Top
            ' 10 gives "SELECT TOP 10".
            Select Case pQueryItem.FilterList.TopMode
                Case csDtoQuery.LS_QUERY_TOP.IS_NONE
                Case csDtoQuery.LS_QUERY_TOP.IS_PERCENT
                    If pQueryItem.FilterList.Top <> Nothing Then
                        SqlSelect = "SELECT TOP " & pQueryItem.FilterList.Top & " PERCENT" & vbCrLf
                    End If
                Case csDtoQuery.LS_QUERY_TOP.IS_ROWS
                    If pQueryItem.FilterList.Top <> Nothing Then
                        SqlSelect = "SELECT TOP " & pQueryItem.FilterList.Top & vbCrLf
                    End If
            End Select

            'Output Fields
            If Not (pQueryItem.OutputList Is Nothing) Then
                If Not (pQueryItem.OutputList.Item Is Nothing) Then

                    Dim SQLFieldDelimiter As String = ""
                    ' The keys are built so that sorting them in text order gives the ORDER BY
                    ' order. Each value is the column's 1-based position in the SELECT list.
                    Dim SortList As New SortedList(Of String, Integer)

                    For I = 0 To pQueryItem.OutputList.Item.Length - 1
                        With pQueryItem.OutputList.Item(I)

                            Dim SqlItem As String = "[" + .CodePath + "]"

                            ' A negative sort index is shorthand for a descending sort. It is
                            ' rewritten on the output item itself, so the caller's query keeps the
                            ' positive index and the descending mode afterwards.
                            If .SortIndex < 0 Then
                                .SortIndex = (-.SortIndex)
                                .SortMode = csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_DESCENDING
                            End If

                            ' Both numbers are zero-padded to ten digits, so text order matches
                            ' numeric order. The column position breaks ties between equal sort
                            ' indexes and keeps keys unique for SortList.Add. For example index 2
                            ' on column 0 gives "00000000020000000000", and index 1 descending on
                            ' column 3 gives "00000000010000000003 DESC", which sorts first.
                            If .SortIndex > 0 Then
                                If (.SortMode = csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_DESCENDING) Then
                                    SortList.Add(.SortIndex.ToString("D10") + I.ToString("D10") + " DESC", I + 1)
                                Else
                                    SortList.Add(.SortIndex.ToString("D10") + I.ToString("D10"), I + 1)
                                End If
                            End If

                            ' The wrapping order matters: case function, then SUBSTRING, inner
                            ' scaling, aggregate, outer scaling, sign, alias and format. For
                            ' example UPPER, SUM and ReverseSign on "[A]" give "-SUM(UPPER([A]))".
                            Select Case .ApplyFunction
                                Case LS_QUERY_OUTPUT_FUNCTION.IS_LOWER
                                    SqlItem = "LOWER(" + SqlItem + ")"
                                Case LS_QUERY_OUTPUT_FUNCTION.IS_UPPER
                                    SqlItem = "UPPER(" + SqlItem + ")"
                            End Select

                            ' Both offset and length must be positive. If either is zero, the
                            ' field is taken whole.
                            If .SegmentOffset > 0 And .SegmentLength > 0 Then
                                SqlItem = "SUBSTRING(" & SqlItem & "," & .SegmentOffset.ToString & "," & .SegmentLength.ToString & ")"
                            End If

                            ' Scaling text is appended as written inside the aggregate, so "*100"
                            ' with SUM gives "SUM([A]*100)". The outer scaling below lands after
                            ' the closing parenthesis instead.
                            If .ScalingInsideAggregations <> "" Then
                                SqlItem = SqlItem + .ScalingInsideAggregations
                            End If

                            Select Case .ExtractType
                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM
                                    SqlItem = "SUM(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_AVERAGE
                                    SqlItem = "AVG(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_COUNT
                                    SqlItem = "COUNT(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX
                                    SqlItem = "MAX(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MIN
                                    SqlItem = "MIN(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_SUM
                                    SqlItem = "DISTINCT SUM(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_COUNT
                                    SqlItem = "DISTINCT COUNT(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_AVERAGE
                                    SqlItem = "DISTINCT AVG(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_DRILL_MODE
                                    SqlItem = "HIERARCHYLEVELD(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_1
                                    SqlItem = "HIERARCHYLEVEL1(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_2
                                    SqlItem = "HIERARCHYLEVEL2(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_3
                                    SqlItem = "HIERARCHYLEVEL3(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_4
                                    SqlItem = "HIERARCHYLEVEL4(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_5
                                    SqlItem = "HIERARCHYLEVEL5(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_6
                                    SqlItem = "HIERARCHYLEVEL6(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_7
                                    SqlItem = "HIERARCHYLEVEL7(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_8
                                    SqlItem = "HIERARCHYLEVEL8(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_9
                                    SqlItem = "HIERARCHYLEVEL9(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_N
                                    SqlItem = "HIERARCHYLEVELN(" + SqlItem + ")"

                                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_X
                                    SqlItem = "HIERARCHYLEVELX(" + SqlItem + ")"
                            End Select

                            If .ScalingOutsideAggregations <> "" Then
                                SqlItem = SqlItem + .ScalingOutsideAggregations
                            End If

                            If .ReverseSign Then
                                SqlItem = "-" & SqlItem
                            End If

                            ' The alias goes in double quotes after AS, followed by a trailing
                            ' space.
                            If .Alaise <> "" Then
                                SqlItem = SqlItem + " AS """ + .Alaise + """ "
                            End If

                            If .Format <> "" Then
                                SqlItem = SqlItem + " /*FORMAT=" + .Format + "*/"
                            End If

                            ' No comma goes before the first column, and every later column is
                            ' prefixed with one.
                            SqlSelect = SqlSelect + SQLFieldDelimiter + SqlItem + vbCrLf
                            SQLFieldDelimiter = ","

                        End With
                    Next

                    'Order-By Below.
                    '#Normally only 1 field can be sorted either DESC or ASC
                    '#However in a popular implementation of a report, multiple fields could be chosen for sorting
                    If SortList.Count <> Nothing Then

                        ' Each entry becomes a column position, with a comma before every entry
                        ' but the first. Only keys that had " DESC" appended fail IsNumeric, so
                        ' those get DESC. With the two keys from the example above the result is
                        ' "4 DESC,1".
                        For I = 0 To SortList.Count - 1
                            If I <> Nothing Then
                                SqlOrderBy += ","
                            End If
                            If (IsNumeric(SortList.Keys(I))) Then
                                SqlOrderBy += SortList.Values(I).ToString
                            Else
                                SqlOrderBy += SortList.Values(I).ToString + " DESC"
                            End If
                        Next

                    End If

                End If

                ' This sits inside the output-list check, so ORDER BY can only appear when output
                ' fields exist.
                If SqlOrderBy <> "" Then
                    SqlOrderBy = "ORDER BY " + SqlOrderBy + vbCrLf
                End If

            End If

            'Filter Fields
            If Not (pQueryItem.FilterList Is Nothing) AndAlso Not (pQueryItem.FilterList.Item Is Nothing) Then

                Dim SQLFieldDelimiter As String = ""

                ' Filters are always joined with AND. Any other grouping comes only from the
                ' opening and closing bracket counts on each filter.
                SqlWhere = "WHERE" & vbCrLf

                For I = 0 To pQueryItem.FilterList.Item.Length - 1
                    With pQueryItem.FilterList.Item(I)

                        Dim SqlItem As String = "[" + .CodePath + "]"

                        Select Case .ApplyFunction
                            Case LS_QUERY_FILTER_FUNCTION.IS_LOWER
                                SqlItem = "LOWER(" + SqlItem + ")"
                            Case LS_QUERY_FILTER_FUNCTION.IS_UPPER
                                SqlItem = "UPPER(" + SqlItem + ")"
                        End Select

                        ' Each opening bracket is prepended in turn. A count of 2 on "[A]" gives "
                        ' (  ( [A]" before the comparison is added.
                        If .BracketOpening > Nothing Then
                            For II = 1 To .BracketOpening
                                SqlItem = " ( " + SqlItem
                            Next
                        End If

                        ' Every operator quotes its values through SqlQuoteValue. The NOT BETWEEN
                        ' case and the default case read Value(1), so those filters need at least
                        ' two values or the call ends as an internal error.
                        Select Case .Action
                            Case LS_QUERY_FILTER_ACTION.IS_EQUAL
                                SqlItem = SqlItem + " = " + SqlQuoteValue(.Value(0))
                            Case LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL
                                SqlItem = SqlItem + " <> " + SqlQuoteValue(.Value(0))
                            Case LS_QUERY_FILTER_ACTION.IS_GREATER_THAN
                                SqlItem = SqlItem + " > " + SqlQuoteValue(.Value(0))
                            Case LS_QUERY_FILTER_ACTION.IS_GREATER_THAN_EQUAL_TO
                                SqlItem = SqlItem + " >= " + SqlQuoteValue(.Value(0))
                            Case LS_QUERY_FILTER_ACTION.IS_LESS_THAN
                                SqlItem = SqlItem + " < " + SqlQuoteValue(.Value(0))
                            Case LS_QUERY_FILTER_ACTION.IS_LESS_THAN_OR_EQUAL_TO
                                SqlItem = SqlItem + " <= " + SqlQuoteValue(.Value(0))
                            Case LS_QUERY_FILTER_ACTION.IS_LIKE
                                SqlItem = SqlItem + " LIKE " + SqlQuoteValue(.Value(0))
                            Case LS_QUERY_FILTER_ACTION.IS_NOT_LIKE
                                SqlItem = SqlItem + " NOT LIKE " + SqlQuoteValue(.Value(0))
                            Case LS_QUERY_FILTER_ACTION.IS_NOT_BETWEEN
                                SqlItem = SqlItem + " NOT BETWEEN " + SqlQuoteValue(.Value(0)) + " AND " + SqlQuoteValue(.Value(1))
                            ' Any other action is treated as a range whose form depends on the two
                            ' values. "A","A" gives = 'A', "A","" gives = 'A', and "A","C" or
                            ' "","C" give BETWEEN with both bounds.
                            Case Else

                                'default to equals
                                Select Case True
                                    Case (.Value(0) = .Value(1))
                                        SqlItem = SqlItem + " = " + SqlQuoteValue(.Value(0))
                                    Case .Value(0) <> "" And .Value(1) = ""
                                        SqlItem = SqlItem + " = " + SqlQuoteValue(.Value(0))
                                    Case Else
                                        SqlItem = SqlItem + " BETWEEN " + SqlQuoteValue(.Value(0)) + " AND " + SqlQuoteValue(.Value(1))
                                End Select

                        End Select

                        If .Value.Length = 4 Then
                            Dim Comments As String = ""

                            If Not .Value(2) Is Nothing Then
                                Comments = Comments + "REF0=" + .Value(2)
                            End If

                            If Not .Value(3) Is Nothing Then
                                If Comments.Length Then Comments = Comments + ","
                                Comments = Comments + "REF1=" + .Value(3)
                            End If

                            If Comments.Length <> Nothing Then
                                SqlItem = SqlItem & " /*" & Comments & "*/"
                            End If
                        End If

                        ' Closing brackets come after the comparison and any reference comment,
                        ' each as " ) ".
                        If .BracketClosing > Nothing Then
                            For II = 1 To .BracketClosing
                                SqlItem = SqlItem & " ) "
                            Next
                        End If

                        SqlWhere = SqlWhere & SQLFieldDelimiter & SqlItem & vbCrLf

                        ' The first filter follows WHERE directly, and each later one starts a new
                        ' line with "AND ".
                        SQLFieldDelimiter = "AND "
                    End With
                Next
            End If

            ' Settings collected here are placed on their own lines ahead of the SELECT, in the
            ' order page size, transform, lookup code, lookup option and query mode.
            Dim SQLPre As String = ""

            If pQueryItem.FilterList.PageSize <> Nothing Then
                SQLPre += "SET PAGESIZE " & pQueryItem.FilterList.PageSize & vbCrLf
            End If

            If pQueryItem.FilterList.Options.Transform Then
                SQLPre += "SET TRANSFORM ON" + vbCrLf
            End If

            If IsLookupMode Then

                SQLPre += "SET LOOKUPCODE [" + Trim(pQueryItem.FilterList.Options.LookupCode) + "]" + vbCrLf

                ' The lookup option is written untrimmed and only when the lookup code is set. It
                ' is skipped when it is blank after trimming the end.
                If pQueryItem.FilterList.Options.LookupMode.TrimEnd <> "" Then
                    SQLPre += "SET LOOKUPOPTION  " + pQueryItem.FilterList.Options.LookupMode + vbCrLf
                End If
            End If

            ' Only these five modes write a SET QUERYMODE line. Any other mode adds nothing.
            Select Case pQueryItem.QueryMode

                Case LS_QUERY_MODE.IS_SUMMARY_LINK
                    SQLPre += "SET QUERYMODE SUMMARY_LINK" + vbCrLf
                Case LS_QUERY_MODE.IS_SUMMARY_REPORT
                    SQLPre += "SET QUERYMODE SUMMARY_REPORT" + vbCrLf

                Case LS_QUERY_MODE.IS_DETAIL_REPORT
                    SQLPre += "SET QUERYMODE DETAIL_REPORT" + vbCrLf

                Case LS_QUERY_MODE.IS_DATA_LINK
                    SQLPre += "SET QUERYMODE DATA_LINK" + vbCrLf

                Case LS_QUERY_MODE.IS_TASK
                    SQLPre += "SET QUERYMODE TASK" + vbCrLf

            End Select

            ' For example, with page size 50 and one filter the text becomes "SET PAGESIZE 50",
            ' then SELECT, FROM, WHERE and ORDER BY, each ending in a line break.
            SQLstatement = SQLPre + SqlSelect + SqlFrom + SqlWhere + SqlOrderBy

        Catch ex As Exception

            FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " + ex.Message, "", pQueryItem.ProductCode)

        End Try

        Return FeedBackList

    End Function

    ' A value as a literal of the engine's SQL. Its grammar (FENTENO-SQL.cgt) takes a literal
    ' between single or double quotes and knows no escape, so a value that holds a single quote
    ' goes between double quotes.
    Private Shared Function SqlQuoteValue(ByVal pValue As String) As String
        ' For example O'Neil becomes "O'Neil", while abc becomes 'abc'. A Nothing value has no
        ' quote in it, so it comes out as ''.
        If InStr(pValue, "'") <> 0 Then Return """" & pValue & """"
        Return "'" & pValue & "'"
    End Function

#End Region

#Region "  X <-> Alchemy Code Path Field Conversions"

    ''' <summary>
    ''' The returned list holds one field per code path, in the same order. An invalid path still
    ''' gets a placeholder entry, so positions stay aligned with CodePathList, and it also adds an
    ''' error to the feedback.
    ''' </summary>
    Public Function FieldDetailsListGet(ByVal pQueryItem As csDtoQueryItem, ByRef CodePathList As csDtoFieldCodePathList, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
        '
        'Return the list of server fields corresponding to the list of codepath fields
        '
        Dim FeedBackList As New csDtoQueryFeedBackList

        Try

            ' A new empty list is assigned before validation. Even when validation fails, the
            ' caller gets a list and not its previous contents.
            pFieldList = New csDtoFieldList

            'The Dataentity will be constructed and discarded later
            FeedBackList = Me.TransferQueryToAlchemy(pQueryItem, csDtoQuery.LS_QUERY_VALIDATION.IS_LEVEL_3_TABLE, True)

            If Not (FeedBackList.Item Is Nothing) Then
                Return FeedBackList
            End If

            With CodePathList

                ' CodePathList.Item must not be Nothing. If it is, the loop throws and the error
                ' is reported as internal.
                For L = 0 To .Item.Length - 1

                    ' As elsewhere in this class, a True result from CodeCheck means the code path
                    ' is invalid.
                    If Alchemy.Field.CodeCheck(.Item(L).CodePath) Then

                        FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INVALID_CODE_PATH, Engine.Language.TransMes("@INVALID_ANA", .Item(L).CodePath, Alchemy.Product.Description, Nothing, Nothing, Nothing), "", .Item(L).CodePath)

                        ' The placeholder uses the raw code path for all three description fields,
                        ' so a caller showing the list still has text for the bad entry.
                        Dim FieldItem As csDtoFieldItem = pFieldList.Add

                        FieldItem.CodePath = .Item(L).CodePath
                        FieldItem.Description = .Item(L).CodePath
                        FieldItem.DescriptionWithPath = .Item(L).CodePath

                    Else

                        Dim FieldItem As csDtoFieldItem = pFieldList.Add

                        ' The entry already sits in pFieldList. FieldTranferDetails fills it in
                        ' using the query's mode.
                        FieldTranferDetails(.Item(L).CodePath, pQueryItem.QueryMode, FieldItem)

                    End If

                Next

            End With

        Catch ex As Exception

            FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " + ex.Message, "", pQueryItem.ProductCode)

        End Try

        Return FeedBackList

    End Function

    ''' <summary>
    ''' Unlike the list version, an invalid code path gives no placeholder. The caller gets Nothing
    ''' plus an error.
    ''' </summary>
    Public Function FieldDetailsGet(ByVal pQueryItem As csDtoQueryItem, ByVal CodePath As String, ByRef pFieldItem As csDtoFieldItem) As csDtoQueryFeedBackList
        '
        'Return the server field corresponding the codepath field
        '
        Dim FeedBackList As New csDtoQueryFeedBackList

        Try

            ' This is cleared first, so validation failures, invalid paths and exceptions all
            ' leave the caller with Nothing.
            pFieldItem = Nothing

            'The Dataentity will be constructed and discarded later
            FeedBackList = Me.TransferQueryToAlchemy(pQueryItem, csDtoQuery.LS_QUERY_VALIDATION.IS_LEVEL_3_TABLE, True)

            If Not (FeedBackList.Item Is Nothing) Then
                Return FeedBackList
            End If

            If Alchemy.Field.CodeCheck(CodePath) Then

                FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INVALID_CODE_PATH, Engine.Language.TransMes("@INVALID_ANA", CodePath, Alchemy.Product.Description, Nothing, Nothing, Nothing), "", CodePath)
                Return FeedBackList

            Else

                ' pFieldItem is still Nothing at this point, so the item returned to the caller is
                ' whatever FieldTranferDetails sets on it.
                FieldTranferDetails(CodePath, pQueryItem.QueryMode, pFieldItem)

            End If

        Catch ex As Exception

            FeedBackList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " + ex.Message, "", pQueryItem.ProductCode)

        End Try

        Return FeedBackList

    End Function

#End Region

#Region " FieldTransferStuff "

    ''' <summary>
    ''' The code path is read as "key:=value", and the description of that value is looked up in the
    ''' key's lookup window. The result is False only when a matching row was found. In every other
    ''' case it is True and Description is "??".
    ''' </summary>
    Friend Function FieldTranferDetailsJoinLookupGetDesc(ByVal CodePath As String, ByRef Description As String) As Boolean
        'Internal function used to get **now obselete function ** 
        Try

            Description = "??"

            Dim I As Integer
            Dim Ix As Integer
            Dim LKey As String = ""
            Dim VarX As String = ""

            'Test for existence of ":="
            Ix = InStr(CodePath, ":=")
            ' A code path without ":=" has nothing to look up. It returns True with the
            ' placeholder description.
            If Ix = 0 Then
                Return True
            End If

            ' For example "ABC:=12" gives key "ABC" and value "12". Text after the first ":=" is
            ' kept whole, even if it contains another ":=".
            VarX = Mid(CodePath, Ix + Len(":="))
            LKey = Left(CodePath, Ix - 1)


            ' The value is passed as both description and code to narrow the window. If no lookup
            ' comes back, reading Details throws and the Catch returns True.
            Dim LookupEntity As csDtoLookup = Alchemy.Field.LookupWindow(LKey, VarX, VarX, "")
            Dim LookupDynamicList As csDtoLookupDynamicList = LookupEntity.Details

            If LookupDynamicList.Item Is Nothing Then
                Description = "??"

            Else

                ' Rows are matched on FilterCode exactly as text, with no trimming. The first
                ' match wins.
                For I = 0 To UBound(LookupDynamicList.Item)

                    If VarX = LookupDynamicList.Item(I).FilterCode Then

                        ' With more than one column the second value is taken as the description,
                        ' otherwise the only value is used.
                        If UBound(LookupDynamicList.Columns.Item) > 0 Then
                            Description = LookupDynamicList.Item(I).Value(1)
                        Else
                            Description = LookupDynamicList.Item(I).Value(0)
                        End If
                        Return False

                    End If

                Next

            End If

            ' This is reached when no row matched, so the caller sees "??" and True.
            Description = "??"
            Return True

        Catch

            ' Any failure returns True. Description keeps the "??" set at the start, because the
            ' only other assignment is followed directly by Return False.
            Return True

        End Try

    End Function

#End Region

End Class
