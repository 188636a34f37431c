' Turns delimiter-tagged SQL statements into lookup entries and groups them, runs query DTOs
' through the Alchemy engine, and maps field descriptions back to code paths. LookupSQLGrouping
' strips the tags and parses each statement, adding exactly one QueryList entry per statement that
' reaches the grouping step so that QueryList index i matches statement i. It then assigns
' GroupIDs by comparing those entries. ExecuteBatch calls Execute once per item, and Execute moves
' a DTO into Alchemy, runs it and copies the header and rows into a recordset. Every method works
' through the shared Alchemy.AlchemyBase.curAlchemy state, setting it up before reading results
' from it.
Partial Public Class csDtoQuery

#Region "Lookup Query Group"

    ''' <summary>
    ''' Each RetColletion.Item(i) describes statement i: its code path, tags, filter values, field
    ''' details and GroupID. An abort on errors returns early, before any grouping.
    ''' </summary>
    Public Function LookupSQLGrouping(ByRef pQuerySqlList As csDtoQuerySqlList, _
                                     ByVal TargetParmTag As String, _
                                     ByVal Delimiter As String) As csDtoQueryLookupSQLGroupingList

        Dim RetColletion As New csDtoQueryLookupSQLGroupingList
        Dim RetBuffer As New csDtoQueryFeedBackList()

        Try

            'Get all the Different Querys
            Dim QueryList As New csDtoQueryList()
            ' Sizing by the statement count lets Item(i) line up with pQuerySqlList.Item(i)
            ' throughout.
            RetColletion.Clear(pQuerySqlList.Item.Length)

            Dim i As Integer
            For i = 0 To pQuerySqlList.Item.Length - 1

                ' The flag is set on every pass before the statement is parsed, and this method
                ' does not reset it.
                Alchemy.AlchemyBase.curAlchemy.SuppressSQLExecution = True
                Dim ErrBuffer As String = ""

                'LOOK for Target Tags & Extract CodePath
                Dim sqlText As String = pQuerySqlList.Item(i).SQLstatement
                Dim TagName As String = ""
                ' Each pass takes the first delimiter pair still in sqlText, and that tag is
                ' removed on both the success and the Catch path, so the loop moves forward until
                ' no pair remains. TagName keeps the last matching tag.
                Do

                    Dim TagText As String = ""
                    Dim TagIsolate As String = ""
                    Dim TagErrors As Boolean = Alchemy.AlchemyBase.AlchemyControlTagsGetBetween(sqlText, Delimiter, Delimiter, TagIsolate, TagText)
                    If TagErrors Then Exit Do

                    Try
                        ' Tags whose text does not start with TargetParmTag are only stripped, not
                        ' recorded.
                        If Left(TagText, Len(TargetParmTag)) = TargetParmTag Then

                            'EXTRACT the Array or Code Path
                            Dim dex As Integer = InStr(sqlText, TagIsolate)
                            ' The code path is the bracketed name before the tag. With sqlText
                            ' "WHERE [A/B] = '~TX1~'" and "~" as delimiter, the tag sits at 16,
                            ' closing is 11, closingquote is 15, opening is 7, so Mid(sqlText, 8,
                            ' 3) gives "A/B".
                            Dim closing As Integer = InStrRev(sqlText, "]", dex)
                            Dim closingquote As Integer = InStrRev(sqlText, "'", dex)
                            ' When the nearest quote lies before the nearest "]", the search for
                            ' "]" restarts from that quote.
                            If closingquote < closing And closingquote <> 0 Then closing = InStrRev(sqlText, "]", closingquote)
                            Dim opening As Integer = InStrRev(sqlText, "[", closing)
                            RetColletion.Item(i).CodePath = Mid(sqlText, opening + 1, Math.Abs(opening - closing) - 1)

                            'FOUND MATCHING TARGET TAG (Display Tags, or filter Tags)
                            TagName = TagIsolate
                            ' The leading TargetParmTag is removed. For example, TagText
                            ' "TX1" with TargetParmTag "T" gives "X1".
                            RetColletion.Item(i).Tag(0) = Mid(TagText, Len(TargetParmTag) + 1)

                        End If
                        ' Stripping the tag also leaves plain SQL for AlchemyQueryBufferSet below.
                        sqlText = sqlText.Replace(TagIsolate, "")
                    Catch
                        sqlText = sqlText.Replace(TagIsolate, "")
                    End Try

                Loop 'Do ... Until no more "[....['...]']"

                'Extract Filters
                If Alchemy.AlchemyBase.AlchemyQueryBufferSet(sqlText, ErrBuffer) <> csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_OK Then

                    ' With AbortOnErrors the collection is returned at once, with later statements
                    ' untouched and every GroupID still unset.
                    If pQuerySqlList.AbortOnErrors = True Then
                        RetColletion.ErrorsDetected = True
                        RetColletion.Item(i).ErrorMessage = ErrBuffer
                        RetColletion.Item(i).ErrorOccured = True
                        Return RetColletion
                    End If

                    ' A WHERE followed by either a space or a line feed counts. Without one, the
                    ' statement falls through to the normal transfer below.
                    Dim dex As Integer = InStr(sqlText, "WHERE ")
                    If dex = 0 Then dex = InStr(sqlText, "WHERE" & vbLf)
                    If dex <> 0 Then

                        ' The statement still gets its QueryList entry, holding the code path only, so
                        ' that the grouping below finds statement i at index i.
                        QueryList.Add().FilterList.Add(RetColletion.Item(i).CodePath)
                        ' Only the WHERE clause is scanned, cut at ORDER BY and then at GROUP BY.
                        Dim condition As String = Mid(sqlText, dex)
                        dex = InStr(condition, "ORDER BY")
                        If dex <> 0 Then condition = Left(condition, dex)
                        dex = InStr(condition, "GROUP BY")
                        If dex <> 0 Then condition = Left(condition, dex)
                        ' Because the parse failed, field details come from the code path and
                        ' fixed values: no "/" in the path marks a super field.
                        RetColletion.Item(i).IsSuperField = (InStr(RetColletion.Item(i).CodePath, "/") = 0)
                        RetColletion.Item(i).IsManditory = True
                        RetColletion.Item(i).DataType = csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
                        RetColletion.Item(i).QueryMode = csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DETAIL_REPORT

                        Dim m As Integer
                        ' Up to 100 bracketed names are scanned, each paired with the quoted value
                        ' after it, until one matches this statement's code path.
                        For m = 1 To 100

                            Dim tagName1 As String = ""
                            Dim tagValue1 As String = ""
                            ' Cutting condition just past the bracketed name makes the next search
                            ' start after it.
                            Dim flgError As Boolean = Alchemy.AlchemyBase.AlchemyControlTagsGetBetween(condition, "[", "]", tagValue1, tagName1)
                            If flgError Then GoTo END_TAG_ENUMERATION
                            condition = Mid(condition, InStr(condition, tagValue1) + Len(tagValue1))
                            Dim hypen As Integer = InStr(condition, "'")
                            ' If a "[" comes before the next quote, the field has no quoted value:
                            ' statement i is marked failed and skips range resolution.
                            If hypen <> 0 And InStr(condition, "[") <> 0 And hypen > InStr(condition, "[") Then
                                RetColletion.ErrorsDetected = True
                                RetColletion.Item(i).ErrorMessage = ErrBuffer
                                RetColletion.Item(i).ErrorOccured = True
                                GoTo NEXT_QUERY
                            End If
                            Dim tagValue2a As String = ""
                            Dim tagValue2b As String = ""
                            Dim isRange As Boolean = False
                            ' Example: for condition " BETWEEN 'a' AND 'b'" the first quoted value
                            ' gives tagValue2a "a".
                            flgError = Alchemy.AlchemyBase.AlchemyControlTagsGetBetween(condition, "'", "'", tagValue1, tagValue2a)
                            If flgError Then GoTo END_TAG_ENUMERATION
                            ' The quotes of the consumed value become "_", so the next quote-pair
                            ' search finds the following value ('b' in the example above).
                            condition = Replace(condition, tagValue1, Replace(tagValue1, "'", "_"))
                            ' BETWEEN before the first quote marks a range. Its second quoted
                            ' value is the upper bound.
                            If InStr(condition, "BETWEEN") <> 0 And InStr(condition, "BETWEEN") < hypen Then
                                flgError = Alchemy.AlchemyBase.AlchemyControlTagsGetBetween(condition, "'", "'", tagValue1, tagValue2b)
                                If flgError Then GoTo END_TAG_ENUMERATION
                                RetColletion.Item(i).FilterValue(1) = tagValue2b
                                isRange = True
                            End If

                            ' Only the field matching this statement's code path keeps its values.
                            ' Other fields are passed over.
                            If tagName1 = RetColletion.Item(i).CodePath Then
                                RetColletion.Item(i).FilterValue(0) = tagValue2a
                                RetColletion.Item(i).FilterValue(1) = tagValue2b
                                RetColletion.Item(i).IsRange = isRange

                                GoTo END_TAG_ENUMERATION
                            End If

                        Next
                        ' No match in the scan still goes to range resolution, skipping the normal
                        ' transfer below.
                        GoTo END_TAG_ENUMERATION
                    End If
                End If

                'Extract Query Detes
                Dim query As csDtoQueryItem = QueryList.Add()
                ' The added slot is overwritten by TransferAlchemyToQuery's result, so QueryList
                ' still gains exactly one entry for statement i.
                QueryList.Item(QueryList.Item.Length - 1) = TransferAlchemyToQuery()
                query = QueryList.Item(QueryList.Item.Length - 1)


                ' A statement already flagged keeps its QueryList entry but gets no field details
                ' or filter values.
                If RetColletion.Item(i).ErrorOccured = True Then Continue For
                RetColletion.Item(i).IsSuperField = Alchemy.AlchemyBase.AlchemyFieldIsSuper(RetColletion.Item(i).CodePath)
                RetColletion.Item(i).IsManditory = Alchemy.AlchemyBase.AlchemyFieldManditory(RetColletion.Item(i).CodePath, False)
                RetColletion.Item(i).DataType = Alchemy.AlchemyBase.AlchemyFieldVarTypeFromCodePath(RetColletion.Item(i).CodePath)
                RetColletion.Item(i).QueryMode = Alchemy.AlchemyBase.AlchemyQueryModeGet()

                'Get Filter Value
                Dim flterDEFAULVAL As String = "<BLANK>"
                Dim k As Integer
                ' The first filter on the same code path supplies the values. Without one,
                ' FilterValue and IsRange keep their earlier contents.
                For k = 0 To query.FilterListCount - 1

                    If query.FilterList.Item(k).CodePath = RetColletion.Item(i).CodePath Then

                        ' BETWEEN and NOT BETWEEN both count as ranges, so both bounds are copied
                        ' below.
                        Select Case query.FilterList.Item(k).Action
                            Case LS_QUERY_FILTER_ACTION.IS_BETWEEN, LS_QUERY_FILTER_ACTION.IS_NOT_BETWEEN
                                RetColletion.Item(i).IsRange = True
                            Case Else
                                RetColletion.Item(i).IsRange = False
                        End Select

                        RetColletion.Item(i).FilterValue(0) = query.FilterList.Item(k).Value(0)
                        RetColletion.Item(i).FilterValue(1) = query.FilterList.Item(k).Value(1)
                        Exit For

                    End If
                Next

' Reached from the parsed path and from the WHERE fallback. Failed statements jump past it to
' NEXT_QUERY.
END_TAG_ENUMERATION:
                'Capture TO value (if any) If between Filter .. eg. BETWEEN 'x' AND 'x'
                Try
                    ' Range resolution needs a matching tag, because it decides whether that tag
                    ' is the lower or the upper bound.
                    If RetColletion.Item(i).IsRange = True And TagName <> "" Then

                        ' The original statement is read again because the tags were stripped from
                        ' sqlText.
                        sqlText = pQuerySqlList.Item(i).SQLstatement
                        Dim dex As Integer = InStr(sqlText, TagName)
                        Dim opening As Integer = InStrRev(sqlText, "[" & RetColletion.Item(i).CodePath & "]", dex)
                        ' closing is the first delimiter after "[codepath]", that is, the first
                        ' tag belonging to this field.
                        Dim closing As Integer = InStr(opening, sqlText, Delimiter)
                        ' If the first tag after the field is TagName, the found tag is the lower
                        ' bound and the next tag is the upper one. Otherwise the found tag is the
                        ' upper bound.
                        Dim LookAhead As String = Mid(sqlText, closing, Len(TagName))

                        'Filter is TTAGNAME1 to ...
                        If LookAhead = TagName Then

                            RetColletion.Item(i).IsToValue = False
                            ' Cutting at the next "[" keeps the search within this field's filter.
                            Dim FilterTxt As String = Mid(sqlText, dex, 1000).Replace(TagName, "")
                            If InStr(FilterTxt, "[") <> 0 Then FilterTxt = Left(FilterTxt, InStr(FilterTxt, "["))
                            Dim TagNameResolved As String = ""
                            Dim flgErr As Boolean = Alchemy.AlchemyBase.AlchemyControlTagsGetBetween(FilterTxt, Delimiter, Delimiter, "", TagNameResolved)
                            If flgErr Then Exit Try
                            RetColletion.Item(i).IsToValue = True
                            RetColletion.Item(i).Tag(1) = TagNameResolved

                        Else
                            'Filter is ... to TTAGNAME0
                            Dim FilterTxt As String = Mid(sqlText, opening, 1000).Replace(TagName, "")
                            Dim TagNameResolved As String = ""
                            ' The first tag after the field, with TagName removed, is the lower
                            ' bound.
                            Dim flgErr As Boolean = Alchemy.AlchemyBase.AlchemyControlTagsGetBetween(FilterTxt, Delimiter, Delimiter, "", TagNameResolved)
                            If flgErr Then Exit Try
                            RetColletion.Item(i).IsToValue = True
                            ' The earlier Tag(0) moves to Tag(1) as the upper bound, and Tag(0)
                            ' takes the text between the delimiters of the lower-bound tag.
                            RetColletion.Item(i).Tag(1) = RetColletion.Item(i).Tag(0)
                            RetColletion.Item(i).Tag(0) = TagNameResolved
                        End If

                    End If
                Catch : End Try

' Reached only from the unquoted-value error, skipping range resolution for that statement.
NEXT_QUERY:
            Next i

            'Define Query Groupings (rows must be identical spds eg. code path, queryType (AggregateGroup/Detail), filterFields.
            'Eg {Field contribution Detail Query , Field Contribution Aggregate Query} will be in the same group
            'but the following will each be in their own groups:
            '   Fund Perfomance Query, Customer Select Query, Form Header Query.
            RetColletion.NumberOfGroups = 0
            ' Example: for entries A, B, C where A and C share mode, product and table, A gets
            ' group 1 and pulls C into it, B gets group 2, and C is skipped, giving NumberOfGroups
            ' 2.
            For i = 0 To QueryList.Item.Length - 1

                Dim q0 As csDtoQueryItem = QueryList.Item(i)

                'Ensure a group Number is assigned
                If RetColletion.Item(i).GroupID = 0 Then
                    RetColletion.NumberOfGroups += 1
                    RetColletion.Item(i).GroupID = RetColletion.NumberOfGroups
                End If

                Dim j As Integer
                ' RetColletion is indexed by j as well, which relies on QueryList index j matching
                ' statement j.
                For j = 0 To QueryList.Item.Length - 1

                    ' Entries already grouped are never moved. With a single entry the
                    ' self-comparison is allowed, which only gives it its own group again.
                    If (j = i Or RetColletion.Item(j).GroupID <> 0) And QueryList.Item.Length > 1 Then Continue For
                    Dim q1 As csDtoQueryItem = QueryList.Item(j)
                    If q0.QueryMode <> q1.QueryMode Then Continue For
                    If q0.ProductCode <> q1.ProductCode Or q0.TableCode <> q1.TableCode Then Continue For

                    ' Filters are compared only when both entries have one and q0's first filter
                    ' code path does not start with "/". Then q1's must not start with "/" either,
                    ' and the first values must be equal.
                    If (q0.FilterListCount >= 1 And q1.FilterListCount >= 1) Then

                        If Left(q0.FilterList.Item(0).CodePath, 1) <> "/" Then
                            If Left(q1.FilterList.Item(0).CodePath, 1) = "/" Then Continue For
                            If q0.FilterList.Item(0).Value(0) <> q1.FilterList.Item(0).Value(0) Then Continue For
                        End If

                    End If

                    'It is the same so Group Together
                    RetColletion.Item(j).GroupID = RetColletion.Item(i).GroupID

                Next

            Next

        Catch ex As Exception
            RetColletion.ErrorsDetected = True
        End Try

        Return RetColletion

    End Function

#End Region

#Region "Execute Query"

    ''' <summary>
    ''' Results and feedback share index i with QueryList. With AbortOnErrors, entries after the
    ''' first failure are left unset.
    ''' </summary>
    Public Function ExecuteBatch(ByRef QueryList As csDtoQueryList) As csDtoRecordSetList

        Dim retList As New csDtoRecordSetList()
        retList.DefineSize(QueryList.Item.Length)

        Try
            Dim i As Integer
            For i = 0 To QueryList.Item.Length - 1

                Dim record As csDtoRecordSet = Nothing
                ' Execute leaves record as Nothing on every early error return.
                Dim feedback As csDtoQueryFeedBackList = Execute(QueryList.Item(i), record)
                retList.Item(i) = record
                retList.Feedback(i) = feedback

                If retList.Item(i) IsNot Nothing Then
                    If retList.Item(i).Page.Active Then

                        ' A paged result has its page handle closed here, and an ERROR_PAGE entry
                        ' is added to its feedback.
                        PageHandleClose(retList.Item(i).Page.Handle)

                        If feedback IsNot Nothing Then
                            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PAGE, "Batched Queries do not support paging. query index=" & i)
                        End If

                    End If
                End If

                If feedback IsNot Nothing Then
                    ' A non-Nothing Item array is treated as meaning at least one feedback entry
                    ' was added.
                    If feedback.Item IsNot Nothing Then
                        retList.ErrorsDetected = True
                        If QueryList.AbortOnErrors Then Return retList
                    End If
                End If

            Next
            Return retList

        Catch ex As Exception
            Return retList
        End Try

    End Function

    ''' <summary>
    ''' Runs in stages: DTO transfer, output formats, execution, header and row transfer, and
    ''' paging. Each stage returns its feedback early on failure, leaving rs Nothing.
    ''' </summary>
    Public Function Execute(ByVal pQueryItem As csDtoQueryItem, ByRef rs As csDtoRecordSet) As csDtoQueryFeedBackList

        Dim recordSet As New csDtoRecordSet
        Dim flgMoreDataAvailable, flgFormatingPresent As Boolean

        Dim RowsPerPage As Integer = 0
        Dim PageManualClose As Boolean = False
        Dim QueryFeedback As New csDtoQueryFeedBackList

        Try
            ' Clearing rs first means a caller sees Nothing unless a later stage assigns the
            ' recordset.
            rs = Nothing
            ' Full validation. Any feedback at all stops the query before it runs.
            QueryFeedback = TransferQueryToAlchemy(pQueryItem, LS_QUERY_VALIDATION.IS_ALL, False)
            If QueryFeedback.Item IsNot Nothing Then Return QueryFeedback

        Catch ex As Exception
            QueryFeedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Error while transfering DTO  " & ex.Message)
            Return QueryFeedback
        End Try

        'Set Formats
        Try

            flgFormatingPresent = pQueryItem.OutputList.UseFormats

            If flgFormatingPresent = True Then

                ' Outputs are 1-based here: for three outputs UBound is 2, the array is sized to
                ' 3, and output i goes to slot i + 1.
                ReDim Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Outputs.Item(UBound(pQueryItem.OutputList.Item) + 1)
                ' Formatting counts as present only if at least one output has a non-empty format.
                flgFormatingPresent = False

                Dim i As Int16
                For i = 0 To UBound(pQueryItem.OutputList.Item)

                    Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Outputs.Item(i + 1).FormatIs = pQueryItem.OutputList.Item(i).Format
                    If pQueryItem.OutputList.Item(i).Format <> "" Then flgFormatingPresent = True

                Next
            End If

        Catch ex As Exception
            QueryFeedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "While preparing the query an error occured  " & ex.Message)
            Return QueryFeedback
        End Try

        'Execute Query
        Try

            ' A True result from Execute is treated as a failure, and its error number and
            ' description go into ERROR_SQL feedback.
            If Alchemy.System.Execute = True Then

                Dim errNumber As String = ""
                Dim errDescription As String = ""
                Alchemy.System.ExecuteErrorDetails(errNumber, errDescription)
                QueryFeedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, errNumber & vbLf & vbLf & errDescription, errNumber & vbLf & vbLf & errDescription, pQueryItem.ProductCode)
                Return QueryFeedback

            End If

            'Return Debug Information (if requested by user)
            If pQueryItem.DebugMode = True Then
                recordSet.Debug = New csDtoRecordDebug
                recordSet.Debug.Active = True
                recordSet.Debug.SqlStatement = Alchemy.AlchemyBase.curAlchemy.FeedBackSqlDebug
                recordSet.Debug.QueryTimeSec = Alchemy.AlchemyBase.curAlchemy.FeedBackQueryTimeSec
            End If

        Catch
            QueryFeedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, Err.Number & " Execute Query Error " & Err.Description, "", pQueryItem.ProductCode)
            Return QueryFeedback
        End Try

        'Transfer Result to Engine Recordset
        Try

            ' A False result means the header transfer failed, and its details are already in
            ' QueryFeedback.
            If Me._TransferDataHeaderGet(recordSet, QueryFeedback) = False Then Return QueryFeedback
            RowsPerPage = 0
            PageManualClose = False

            ' Paging applies only to summary and detail reports with a positive page size. Other
            ' modes read all rows in one pass.
            If Alchemy.AlchemyBase.curAlchemy.Filter.PageSize > 0 Then
                Select Case Alchemy.AlchemyBase.AlchemyQueryModeGet()
                    Case csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_REPORT, csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DETAIL_REPORT
                        RowsPerPage = Alchemy.AlchemyBase.curAlchemy.Filter.PageSize
                        PageManualClose = Alchemy.AlchemyBase.curAlchemy.Filter.PageManualClose
                    Case Else : RowsPerPage = 0
                End Select
            End If

            ' _TransferDataRows sets flgMoreDataAvailable when rows remain beyond the first page.
            If Me._TransferDataRows(recordSet, QueryFeedback, flgMoreDataAvailable, flgFormatingPresent, RowsPerPage, True) = False Then Return QueryFeedback

        Catch ex As Exception
            QueryFeedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Loop Tranfer-1 Error " & ex.Message)
            Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = False
            Return QueryFeedback
        End Try

        Try
            'Transfer More Data Support (Paged)
            If flgMoreDataAvailable = True Then

                ' The first page is returned at once, and the remaining rows are spooled under the
                ' registered page handle.
                PageControl.Details = mdAlchemyPageControl.PageControlQueryRegister("", RowsPerPage, PageManualClose)
                PageControl.Active = True
                PageControl.FormatingPresent = flgFormatingPresent
                recordSet.Page.Active = True
                recordSet.Page.RowsPerPage = RowsPerPage
                recordSet.Page.LastPage = False
                recordSet.Page.No = 1
                recordSet.Page.Handle = PageControl.Details.Handle
                recordSet.Page.ManualClose = PageManualClose
                rs = recordSet
                PageControl.rsFirstPage = recordSet
                Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = True

                'Spool.Get ( Continuation Data Set )
                If Me.Engine.System.WebServiceMode = True Then
                    ' In web service mode the spooler runs on a below-normal-priority background
                    ' thread, so Execute returns first.
                    PageControl.Thread = New Threading.Thread(AddressOf _PageControlTransferSpoolerThread)
                    PageControl.Thread.Name = "Spool Page Handle " & PageControl.Details.Handle
                    PageControl.Thread.Priority = Threading.ThreadPriority.BelowNormal
                    PageControl.Thread.Start()
                Else
                    ' Outside web service mode the spooler runs to completion before Execute
                    ' returns.
                    _PageControlTransferSpoolerThread()
                End If

            Else
                ' Without more rows the single page is the last page, and paging is switched off.
                Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = False
                recordSet.Page.Active = False
                recordSet.Page.LastPage = True
                rs = recordSet
            End If

        Catch ex As Exception
            QueryFeedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Loop Tranfer-2 Error " & ex.Message)
            Alchemy.AlchemyBase.curAlchemy.QueryPagingActive = False
            Return QueryFeedback
        End Try

        Return QueryFeedback

    End Function

    ''' <summary>
    ''' First tries exact matches of DescriptionWithPath in the current language, then
    ''' case-insensitive matches in each language. CodePath and Found are set per item, and FoundAll
    ''' only when every item matched.
    ''' </summary>
    Public Function ConvertDescriptionsToCodePaths(ByVal SQLstatement As String, ByRef ConvertList As csDtoQueryConvertDescriptonList) As csDtoQueryFeedBackList

        Dim RetCollection As New csDtoQueryFeedBackList
        Dim ErrBuffer As String = ""
        Dim CurrentLanguage As csEngineConstants.LS_LANGUAGE = csEngineConstants.LS_LANGUAGE.USE_DEFAULT

        Try

            ' A missing list or missing Item array is reported as feedback instead of raising.
            If ConvertList Is Nothing Then RetCollection.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, "csDtoQueryConvertDescriptonList is nothing ") : Return RetCollection
            If ConvertList.Item Is Nothing Then RetCollection.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, "csDtoQueryConvertDescriptonList is nothing ") : Return RetCollection
            ConvertList.FoundAll = False

            Dim i As Integer
            For i = 0 To ConvertList.Item.Length - 1
                ConvertList.Item(i).Found = False
                ConvertList.Item(i).CodePath = ""
            Next

            ' The language is saved first because the second pass changes the engine's
            ' translation.
            CurrentLanguage = Me.Engine.Language.Translation
            ' The buffer is cleared before parsing so the Display entries come only from this
            ' SQLstatement.
            Alchemy.AlchemyBase.curAlchemy.QuerySqlBuffer.Buffer.Count = 0
            If Alchemy.AlchemyBase.AlchemyQueryBufferSet(SQLstatement, ErrBuffer) <> csAlchemyConstants.LS_ALCHEMY_QUERY_CHECK.IS_OK Then
                RetCollection.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_SQL, ErrBuffer)

                Return RetCollection
            End If

        Catch ex As Exception
            RetCollection.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "SQL internal Error " & ex.Message)
            Return RetCollection
        End Try

        Try


            'Lookups with Frield Description Name + Code
            Dim j As Integer
            ' Display items are 1-based, up to DisplayCount. The first display whose description
            ' matches exactly gives the code path.
            For j = 0 To ConvertList.Item.Length - 1

                Dim descriptionName As String = ConvertList.Item(j).DescriptionWithPath
                Dim i As Integer
                For i = 1 To Alchemy.AlchemyBase.curAlchemy.Display.DisplayCount

                    Dim codePath As String = Alchemy.AlchemyBase.curAlchemy.Display.Item(i).CodePath
                    If descriptionName = Alchemy.AlchemyBase.AlchemyFieldDescriptionWithPath(codePath, "") Then
                        ConvertList.Item(j).CodePath = codePath
                        ConvertList.Item(j).Found = True
                        Exit For
                    End If

                Next
            Next

            'Lookups using Field Descriptions in each Language (case insensitive)
            Dim flgNotFound As Boolean = False
            Dim m As Integer

            ' Only items the exact pass missed reach this pass.
            For m = 0 To ConvertList.Item.Length - 1

                If ConvertList.Item(m).Found = False Then
                    Dim descriptionName As String = ConvertList.Item(m).DescriptionWithPath
                    Dim i As Integer
                    For i = 1 To Alchemy.AlchemyBase.curAlchemy.Display.DisplayCount

                        Dim k As csEngineConstants.LS_LANGUAGE
                        Dim codePath As String = Alchemy.AlchemyBase.curAlchemy.Display.Item(i).CodePath
                        ' Display items form the outer loop, so an earlier display item wins over
                        ' a language later in the range.
                        For k = csEngineConstants.LS_LANGUAGE.ENGLISH To csEngineConstants.LS_LANGUAGE.RUSSIAN

                            ' Each comparison uses the description in language k. Translation
                            ' stays changed until it is restored below.
                            Me.Engine.Language.Translation = k

                            If descriptionName.ToUpper = Alchemy.AlchemyBase.AlchemyFieldDescriptionWithPath(codePath, "").ToUpper Then
                                ConvertList.Item(m).CodePath = codePath
                                ConvertList.Item(m).Found = True
                                GoTo NEXT_It
                            End If

                        Next k
                    Next i
                End If

' The GoTo lands here so the first match moves on to the next item.
NEXT_It:
            Next

            ' FoundAll starts True and drops to False on any unmatched item. An empty list stays
            ' True.
            ConvertList.FoundAll = True

            Dim l As Integer
            For l = 0 To ConvertList.Item.Length - 1
                If ConvertList.Item(l).Found = False Then ConvertList.FoundAll = False
            Next

            ' Restores the language the caller had before the second pass.
            Me.Engine.Language.Translation = CurrentLanguage
            Return RetCollection

        Catch ex As Exception
            ' CurrentLanguage still being USE_DEFAULT means it was never captured, so there is
            ' nothing to restore.
            If CurrentLanguage <> csEngineConstants.LS_LANGUAGE.USE_DEFAULT Then Me.Engine.Language.Translation = CurrentLanguage
            RetCollection.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "ConvertDescriptionsToCodePaths Error " & ex.Message)
        End Try

        Return RetCollection

    End Function

#End Region

End Class
