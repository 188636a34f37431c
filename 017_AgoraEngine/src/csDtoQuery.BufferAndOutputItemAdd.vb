' Rebuilds a query item from a tagged text buffer, repairs a query until validation finds nothing
' more it can fix, and adds report columns with a default aggregation. BufferSet first reads the
' whole-query tags (start and end markers, filter and output lists, mode, product, table,
' formatting). It then walks each <Item> of the filter list and the output list, so any required
' tag that is missing stops the parse with one feedback entry. ValidateAndClean runs Validate,
' removes offending filters or outputs or resets the query, and validates again after every pass
' that changed something. The OutputItemAdd overloads check each codepath through FieldDetailsGet
' before adding it, GetFilterMultipleDetail counts the filters that share a codepath, and the
' public methods hand problems back in a csDtoQueryFeedBackList.
Partial Class csDtoQuery

#Region "Buffer rehydration"
    ''' <summary>
    ''' Parses Buffer into a fresh query placed in pQueryItem and returns the feedback; an empty
    ''' list means the whole buffer was read. In these calls BetweenGet returning True is treated as
    ''' the tag being absent, and the text between the markers comes back in its fourth argument.
    ''' Parsing stops at the first required tag that is absent or holds an unknown value, returning
    ''' one entry whose detail text carries the whole buffer, and pQueryItem keeps whatever was
    ''' filled in before that point.
    ''' </summary>
    Function BufferSet(ByVal Buffer As String, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
        Dim _Feeds As New csDtoQueryFeedBackList
        Dim TagItem As String
        Dim TagFilterList As String
        Dim tagFilterItem As String

        Dim TagOutputList As String
        Dim TagOutputItem As String

        Dim tagCodePath As String
        Dim ExtractType As LS_QUERY_OUTPUT_EXTRACT_TYPE
        Dim tagIndex As Integer
        Dim tagFormat As String
        Dim TagValue1 As String
        Dim TagValue2 As String
        Dim TagReverseSign As Boolean
        Dim TagSort As String
        Dim TagSortDirection As LS_QUERY_OUTPUT_SORT
        Dim TagSortPriority As Integer
        Dim tagOutputId As String
        Dim TagOutputTag As String

        ' A double quote, used below to cut the quoted value out of a Direction="..." attribute
        ' inside <Sort>.
        Dim Qt As String = Chr(34)

        TagItem = ""
        TagFilterList = ""
        tagFilterItem = ""
        TagOutputList = ""
        TagOutputItem = ""
        tagCodePath = ""
        TagValue1 = ""
        TagValue2 = ""
        TagSort = ""
        tagFormat = ""
        tagOutputId = ""
        TagOutputTag = ""

        ' pQueryItem is replaced before anything is read, so the caller's previous query is
        ' discarded even when the buffer is rejected.
        Try
            'create a BLANK query
            pQueryItem = New csDtoQueryItem

            'check the buffer begin/end markers
            If Engine.Library.BetweenGet(Buffer, "<FentenoQuery", "</FentenoQuery>", TagItem, False) Then
                ' TagItem is not used afterwards; this only checks that both query markers are
                ' present. The start marker has no closing bracket, so the opening tag may carry
                ' more text before its '>'.
                _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_QUERY_MODE, "Invalid Query Buffer missing <FentenoQuery>", "Invalid Query Buffer missing <FentenoQuery>" & vbLf & Buffer, "")
                Return _Feeds
            End If
            'get the filter
            If Engine.Library.BetweenGet(Buffer, "<FilterList>", "</FilterList>", TagFilterList, False) Then
                _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, "Invalid Query Buffer missing <FilterList>", "Invalid Query Buffer missing <FilterList> " & vbLf & Buffer, "")
                Return _Feeds
            End If
            'get the output
            If Engine.Library.BetweenGet(Buffer, "<OutputList>", "</OutputList>", TagOutputList, False) Then
                _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_CODEPATH, "Invalid Query Buffer missing <OutputList>", "Invalid Query Buffer missing <OutputList> " & vbLf & Buffer, "")
                Return _Feeds
            End If

            'get the mode
            If Engine.Library.BetweenGet(Buffer, "<Mode>", "</Mode>", TagOutputTag, False) Then
                _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_QUERY_MODE, "Invalid Query Buffer missing <Mode>", "Invalid Query Buffer missing <Mode> " & vbLf & Buffer, "")
                Return _Feeds
            Else
                ' Matching ignores case and surrounding spaces, so " summary link " gives
                ' IS_SUMMARY_LINK; any other text, including an empty <Mode></Mode>, stops the
                ' parse.
                Select Case UCase(Trim(TagOutputTag))
                    Case "SUMMARY LINK"
                        pQueryItem.QueryMode = LS_QUERY_MODE.IS_SUMMARY_LINK
                    Case "SUMMARY REPORT"
                        pQueryItem.QueryMode = LS_QUERY_MODE.IS_SUMMARY_REPORT
                    Case "DETAIL REPORT"
                        pQueryItem.QueryMode = LS_QUERY_MODE.IS_DETAIL_REPORT
                    Case "DATA LINK"
                        pQueryItem.QueryMode = LS_QUERY_MODE.IS_DATA_LINK
                    Case "TASK"
                        pQueryItem.QueryMode = LS_QUERY_MODE.IS_TASK
                    Case Else
                        _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_QUERY_MODE, "Invalid Query Buffer <Mode>" & vbLf & TagOutputTag, "Invalid Query Buffer <Mode>" & vbLf & TagOutputTag & vbLf & Buffer, "")
                        Return _Feeds
                End Select
            End If

            'get the product code
            pQueryItem.ProductCode = ""


            'get the product code
            If Engine.Library.BetweenGet(Buffer, "<Product>", "</Product>", TagOutputTag, False) Then
                _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE, "Invalid Query Buffer missing <Product>", "Invalid Query Buffer missing <Product> " & vbLf & Buffer, "")
                Return _Feeds
            Else
                ' Product and table codes are stored trimmed; an empty tag gives an empty code and
                ' is not rejected here.
                pQueryItem.ProductCode = Trim(TagOutputTag)
            End If

            'get the table code
            If Engine.Library.BetweenGet(Buffer, "<Table>", "</Table>", TagOutputTag, False) Then
                _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE, "Invalid Query Buffer missing <Table>", "Invalid Query Buffer missing <Table> " & vbLf & Buffer, "")
                Return _Feeds
            Else
                pQueryItem.TableCode = Trim(TagOutputTag)
            End If

            'the formatting flag
            If Engine.Library.BetweenGet(Buffer, "<Formatting>", "</Formatting>", TagOutputTag, False) Then
                'not a problem its an old output key or one that does not have formatting
            Else
                ' <Formatting> is optional; when present, formats are used only for the exact text
                ' 1 after trimming, so "0", "true" or an empty tag turn them off.
                pQueryItem.OutputList.UseFormats = (UCase(Trim(TagOutputTag)) = "1")
            End If

            'process all the filter items
            For FilterItemPos As Int16 = 0 To 10000
                ' Each pass takes the next <Item> from TagFilterList, and the loop relies on the
                ' True flag moving BetweenGet past the item just read. It ends when no further
                ' <Item> is found, or after 10001 items, past which any more are ignored.
                If Engine.Library.BetweenGet(TagFilterList, "<Item>", "</Item>", tagFilterItem, True) Then Exit For

                'set defaults for each filter item
                tagCodePath = ""
                ' Defaults are reset for each item so a filter without <Index> does not take the
                ' previous item's index.
                tagIndex = 0
                TagValue1 = ""
                TagValue2 = ""
                'get the codepath
                If Engine.Library.BetweenGet(tagFilterItem, "<CodePath>", "</CodePath>", tagCodePath, True) Then
                    _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, "Invalid Query Buffer missing <CodePath> in <FilterList>", "Invalid Query Buffer missing <CodePath> in <FilterList>" & vbLf & Buffer, "")
                    Return _Feeds
                End If
                'get the index
                If Engine.Library.BetweenGet(tagFilterItem, "<Index>", "</Index>", TagOutputTag, True) Then
                    'not a problem its an old query with out an index
                ElseIf IsNumeric(TagOutputTag) Then
                    ' Index is optional; a numeric value such as "3" gives 3, while a missing or
                    ' non-numeric one leaves 0. A value outside the Short range makes CShort below
                    ' throw, which the Catch turns into an ERROR_INTERNAL entry.
                    tagIndex = CInt(Val(TagOutputTag))
                End If
                'get the first value
                If Engine.Library.BetweenGet(tagFilterItem, "<Value1>", "</Value1>", TagValue1, True) Then
                    ' <Value1> must be present, though it may be empty; <Value2> below is optional
                    ' and its result is not checked.
                    _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, "Invalid Query Buffer missing <Value1> in <FilterList> <Item>", "Invalid Query Buffer missing <Value1> in <FilterList> <Item>" & vbLf & Buffer, "")
                    Return _Feeds
                End If
                'get the 2nd value
                Engine.Library.BetweenGet(tagFilterItem, "<Value2>", "</Value2>", TagValue2, True)
                'add the filter
                pQueryItem.FilterList.Add(tagCodePath, TagValue1, TagValue2, CShort(tagIndex))
            Next

            'process all the output items
            For OutputItemPos As Int16 = 0 To 1000
                'get the cat
                If Engine.Library.BetweenGet(TagOutputList, "<Item>", "</Item>", TagOutputItem, True) Then Exit For

                'defaults for each value
                tagCodePath = ""
                ' Reached once per <Item> in TagOutputList, up to 1001 items, with the same
                ' stepping as the filter loop.
                tagIndex = 0
                ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE
                TagReverseSign = False
                TagSortPriority = 0
                TagSortDirection = LS_QUERY_OUTPUT_SORT.IS_ASCENDING
                tagOutputId = ""

                'get the codepath
                If Engine.Library.BetweenGet(TagOutputItem, "<CodePath>", "</CodePath>", tagCodePath, True) Then
                    _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_CODEPATH, "Invalid Query Buffer missing <CodePath> in <OutputList>", "Invalid Query Buffer missing <CodePath> in <OutputList>" & vbLf & Buffer, "")
                    Return _Feeds
                End If
                'get the index
                If Engine.Library.BetweenGet(TagOutputItem, "<Index>", "</Index>", TagOutputTag, True) Then
                    'not a problem its an old query with out an index
                ElseIf IsNumeric(TagOutputTag) Then
                    ' Same optional index rule as for filters, including the CShort limit when the
                    ' item is added.
                    tagIndex = CInt(Val(TagOutputTag))
                End If

                'return the extract type
                If Engine.Library.BetweenGet(TagOutputItem, "<Function>", "</Function>", TagOutputTag, True) Then
                Else
                    ' A missing <Function> keeps IS_NONE; the text is matched trimmed and
                    ' upper-cased, so "sum" gives IS_SUM and an empty tag also gives IS_NONE.
                    Select Case Trim(UCase(TagOutputTag))
                        Case "", "NONE"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE
                        Case "SUM"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM
                        Case "COUNT"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_COUNT
                        Case "AVERAGE"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_AVERAGE
                        Case "MIN"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MIN
                        Case "MAX"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX
                        Case "DISTINCT AVERAGE"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_AVERAGE
                        Case "DISTINCT COUNT"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_COUNT
                        Case "DISTINCT SUM"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_SUM
                        Case "LOOKUP CODE"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_LOOKUP_CODE
                        Case "LOOKUP DESCRIPTION"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_LOOKUP_DESC
                        Case "LOOKUP SHORT DESCRIPTION"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_LOOKUP_SHORT_DESC
                        Case "HIERARCHY LEVEL 1"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_1
                        Case "HIERARCHY LEVEL 2"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_2
                        Case "HIERARCHY LEVEL 3"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_3
                        Case "HIERARCHY LEVEL 4"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_4
                        Case "HIERARCHY LEVEL 5"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_5
                        Case "HIERARCHY LEVEL 6"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_6
                        Case "HIERARCHY LEVEL 7"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_7
                        Case "HIERARCHY LEVEL 8"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_8
                        Case "HIERARCHY LEVEL 9"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_9
                        Case "HIERARCHY LEVEL N"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_N
                        Case "HIERARCHY LEVEL X"
                            ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_HIERARCHY_LEVEL_X
                        Case Else
                            ' Text that names no function is accepted only as a number from 10000
                            ' to 19999, which is cast straight to the enum. For example "12000"
                            ' stores 12000 as the extract type, while "9999" or "ABC" stops the
                            ' parse with an output feedback entry.
                            If IsNumeric(Trim(TagOutputTag)) AndAlso Val(Trim(TagOutputTag)) >= 10000 AndAlso Val(Trim(TagOutputTag)) <= 19999 Then 'SEGMENT RANGE
                                ExtractType = CType(CInt(Val(Trim(TagOutputTag))), LS_QUERY_OUTPUT_EXTRACT_TYPE)
                            Else
                                _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_CODEPATH, "Invalid Query Buffer unknown value in <Function> in <OutputList>" & vbLf & TagOutputTag, "Invalid Query Buffer unknown value in <Function> in <OutputList>" & vbLf & TagOutputTag & vbLf & Buffer, "")
                                Return _Feeds
                            End If
                    End Select
                End If

                'read the sort tag
                If Engine.Library.BetweenGet(TagOutputItem, "<Sort", "</Sort>", TagSort, True) Then
                    'not a problem its an old query with no sort or reverse sign
                Else
                    'direction
                    If Engine.Library.BetweenGet(TagSort, "<Direction=" & Qt, Qt, TagOutputTag, True) Then
                        'not a problem no direction
                    Else
                        ' The direction is the quoted value after Direction= in the sort text;
                        ' "descending" in any case gives IS_DESCENDING, a missing direction keeps
                        ' ascending, and any other value stops the parse.
                        Select Case Trim(UCase(TagOutputTag))
                            Case "ASCENDING"
                                TagSortDirection = LS_QUERY_OUTPUT_SORT.IS_ASCENDING
                            Case "DESCENDING"
                                TagSortDirection = LS_QUERY_OUTPUT_SORT.IS_DESCENDING
                            Case Else
                                _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_CODEPATH, "Invalid Query Buffer <Sort Direction> in <OutputList>" & vbLf & TagOutputTag, "Invalid Query Buffer <Sort Direction> in <OutputList>" & vbLf & vbLf & Buffer, "")
                                Return _Feeds
                        End Select
                    End If
                    'priority
                    If IsNumeric(Trim(TagSort)) Then
                        ' A priority is set only when the trimmed sort text is numeric as a whole;
                        ' otherwise it stays 0.
                        TagSortPriority = CInt(Val(Trim(TagSort)))
                    End If
                End If

                'read the format
                Engine.Library.BetweenGet(TagOutputItem, "<Format>", "</Format>", tagFormat, True)

                'read the reverse sign
                If Engine.Library.BetweenGet(TagOutputItem, "<ReverseSign>", "</ReverseSign>", TagOutputTag, True) Then
                    'not a problem its an old query with out an reverse sign
                Else
                    ' As with formatting, only the exact text 1 after trimming turns the sign
                    ' reversal on.
                    TagReverseSign = (UCase(Trim(TagOutputTag)) = "1")
                End If

                'check for a special id tag
                If Engine.Library.BetweenGet(TagOutputItem, "<OutputTag>", "</OutputTag>", TagOutputTag, True) Then
                    'not a problem its an old query with out an tag
                Else
                    ' The <OutputTag> text becomes the item's id as read, without trimming;
                    ' without the tag the id stays empty.
                    tagOutputId = TagOutputTag
                End If

                'add the new item
                pQueryItem.OutputList.Add(tagCodePath, ExtractType, tagFormat, CShort(tagIndex), CShort(TagSortPriority), TagSortDirection, TagReverseSign, 0, 0, tagOutputId, "", "")
            Next

        Catch Ex As Exception
            ' Any exception while parsing, such as an index or priority too large for CShort, ends
            ' here; the entry's code is whatever product code the query holds at that moment.
            _Feeds.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & Ex.Message, "Internal error " & Ex.Message, pQueryItem.ProductCode)
            Return _Feeds
        End Try

        Return _Feeds
    End Function
#End Region

    ''' <summary>
    ''' Repeatedly validates query and repairs it in place, returning the feedback the caller should
    ''' show. A mode, product or table error resets the query down to that level, clears the output
    ''' list and returns a single message at once. Filter and output errors remove every item that
    ''' FindFilterItem or FindOutputItem finds for the entry's Code, and Validate runs again only if
    ''' something was removed. Any category it cannot repair returns Validate's feedback, and an
    ''' exception is swallowed, returning the messages gathered so far.
    ''' </summary>
    Function ValidateAndClean(ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
        Dim ReturnList As New csDtoQueryFeedBackList

        Try
            'validate the query
            Dim FeedBack As csDtoQueryFeedBackList = Validate(query)

            ' The loop runs while Validate reports an item array; a Nothing array ends it and the
            ' empty ReturnList is returned.
            Do While FeedBack.Item IsNot Nothing
                'apply the changes to the query
                '   validation only occurs on the client so any query changes have to be applied
                '   here and the new query set in to the viewer and the other windows
                Dim QueryChanges As Boolean = False
                ' Entries are handled in order, and the first reset-type entry returns at once, so
                ' later entries in the same list are not acted on.
                For FeedIndex As Int32 = 0 To FeedBack.Item.Length - 1
                    Select Case FeedBack.Item(FeedIndex).Category
                        ' The message returned for a mode error carries the ERROR_PRODUCT_CODE
                        ' category, the same as for a product error.
                        Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_QUERY_MODE
                            'return query mode to default
                            query.QueryMode = LS_QUERY_MODE.IS_NONE
                            'reset Product to blank
                            query.ProductCode = ""
                            'reset table to blank
                            query.TableCode = ""
                            'reset output list to empty
                            If query.IsOutputListDefined Then query.OutputList.Clear()
                            'add feedback that the output sel is reset
                            ReturnList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE, "Query mode is invalid, so clear the selection window", "The selection window is no longer valid.", "")
                            'exit
                            Return ReturnList
                        Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE
                            'reset Product to blank
                            query.ProductCode = ""
                            'reset table to blank
                            query.TableCode = ""
                            'reset output list to empty
                            If query.IsOutputListDefined Then query.OutputList.Clear()
                            'add feedback that the output sel is reset
                            ReturnList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE, "Product code is invalid, so clear the selection window", "The selection window is no longer valid.", "")
                            'exit
                            Return ReturnList
                        Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE
                            'reset table to blank
                            query.TableCode = ""
                            'reset output list to empty
                            If query.IsOutputListDefined Then query.OutputList.Clear()
                            'add feedback that the output sel is reset
                            ReturnList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE, "Table code is invalid, so clear the selection window", "The selection window is no longer valid.", "")
                            'exit
                            Return ReturnList
                        Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_VALUE
                            '   delete filter if has either codepath or value errors
                            If query.FilterListCount <> 0 Then
                                ' Positions shift after each Remove, so the search is repeated
                                ' until FindFilterItem returns -1; a Code that matches three
                                ' filters is removed in three passes.
                                Dim DeletePos As Int32 = query.FindFilterItem(FeedBack.Item(FeedIndex).Code)
                                Do While DeletePos <> -1
                                    QueryChanges = True
                                    query.FilterList.Remove(DeletePos)
                                    DeletePos = query.FindFilterItem(FeedBack.Item(FeedIndex).Code)
                                Loop
                            End If
                        Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_CODEPATH, csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_SEGMENT
                            '   delete output if has either codepath or segment errors
                            If query.OutputListCount <> 0 Then
                                ' Same repeated search and removal as for filters, applied to the
                                ' output list.
                                Dim DeletePos As Int32 = query.FindOutputItem(FeedBack.Item(FeedIndex).Code)
                                Do While DeletePos <> -1
                                    QueryChanges = True
                                    query.OutputList.Remove(DeletePos)
                                    DeletePos = query.FindOutputItem(FeedBack.Item(FeedIndex).Code)
                                Loop
                            End If
                        ' Left to other code, so it neither changes the query nor causes another
                        ' Validate pass; if only such entries remain, the method returns an empty
                        ' list.
                        Case csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_FIELD_REQUIRED
                            'this error is fixed by the output dgv clean up code
                        Case Else
                            ' An unrepairable category hands back the full Validate feedback
                            ' instead of ReturnList.
                            Return FeedBack
                    End Select
                Next
                'if no query changes are done then exit
                If Not QueryChanges Then Return ReturnList
                'recheck to the query
                FeedBack = Validate(query)
            Loop
        Catch
        End Try
        Return ReturnList
    End Function

    ''' <summary>
    ''' Adds codepath as a new output column once FieldDetailsGet has checked it against this query,
    ''' and returns that feedback unchanged when CheckFeedback flags it. Numeric field types
    ''' (currency, double, integer, long, percent, time, time in seconds, single) default to IS_SUM
    ''' in summary link and summary report modes. Anything else, such as a currency field in a
    ''' detail report, starts as IS_NONE.
    ''' </summary>
    Function OutputItemAdd(ByRef query As csDtoQueryItem, ByRef codepath As String) As csDtoQueryFeedBackList
        Dim FeedList As New csDtoQueryFeedBackList
        Try
            'get the code path information
            Dim FieldDetails As New csDtoFieldItem
            FeedList = FieldDetailsGet(query, codepath, FieldDetails)
            If CheckFeedback(FeedList) Then
                'we have an error return it
                Return FeedList
            End If

            'codepath is valid so create the default new report column
            Dim Item As New csDtoQueryOutputItem
            ' Item only holds the chosen extract type; the column is created by OutputList.Add
            ' below, and the type is then written to the last element, which relies on Add
            ' appending at the end of Item.
            Item.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE
            'set sum for summary link and summary report
            Select Case FieldDetails.DataType
                Case csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_CURRENCY, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_DOUBLE, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_INTEGER, _
                    csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_LONG, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_PERCENT, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME, _
                    csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_TIME_SEC, csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_SINGLE
                    Select Case query.QueryMode
                        Case LS_QUERY_MODE.IS_SUMMARY_LINK, LS_QUERY_MODE.IS_SUMMARY_REPORT
                            Item.ExtractType = LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM
                    End Select
            End Select

            'add the item
            query.OutputList.Add(codepath)
            'set the extract type
            query.OutputList.Item(query.OutputList.Item.Length - 1).ExtractType = Item.ExtractType

            Return FeedList
        Catch Ex As Exception
            ' Exceptions come back as a single ERROR_INTERNAL entry with an empty code.
            FeedList.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & Ex.Message, "Internal error " & Ex.Message, "")
            Return FeedList
        End Try
    End Function

    ''' <summary>
    ''' Adds each codepath in order through the single overload and stops at the first one
    ''' CheckFeedback flags, leaving the columns added before it in place. Returns that failing
    ''' feedback, or the last codepath's feedback; Nothing or an empty array gives an empty list.
    ''' </summary>
    Function OutputItemAdd(ByRef query As csDtoQueryItem, ByRef codepath() As String) As csDtoQueryFeedBackList
        Dim FeedBack As New csDtoQueryFeedBackList
        If codepath Is Nothing Then Return FeedBack

        For Index As Int32 = 0 To codepath.Length - 1
            FeedBack = OutputItemAdd(query, codepath(Index))
            If CheckFeedback(FeedBack) Then Return FeedBack
        Next
        Return FeedBack
    End Function

    ''' <summary>
    ''' Counts the filters whose CodePath equals codePath and records the positions of the first and
    ''' last match. For filters A, B, A and codePath A the result is Count 2, FirstIndex 0,
    ''' LastIndex 2; with no filters the item is returned as constructed.
    ''' </summary>
    Private Function GetFilterMultipleDetail(ByRef query As csDtoQueryItem, ByVal codePath As String) As qdFilterMultipleDetail
        Dim FilterItem As csDtoQueryFilterItem
        Dim ReturnItem As New qdFilterMultipleDetail(codePath)

        'get the list
        If query.FilterListCount = 0 Then Return ReturnItem

        'look though the complete list at the item
        For Index As Int32 = 0 To query.FilterList.Item.Length - 1
            'get the filter item
            FilterItem = query.FilterList.Item(Index)
            'check the codepath
            If FilterItem.CodePath = codePath Then
                'same code path
                ReturnItem.Count += 1
                ' FirstIndex is set only on the first match, which relies on the
                ' qdFilterMultipleDetail constructor starting it at -1.
                If ReturnItem.FirstIndex = -1 Then ReturnItem.FirstIndex = Index
                ReturnItem.LastIndex = Index
            End If
        Next

        'return the result
        Return ReturnItem
    End Function

End Class
