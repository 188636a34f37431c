' Edits a query item's filter and output lists, rewrites SQL around filter reference names, and
' declares the enums and record-set containers the query code shares. Filter edits keep filters on
' one code path together with a 1-based Index, using the run details that GetFilterMultipleDetail
' returns. Output sort edits treat SortIndex 0 as unsorted and keep the other SortIndex values in
' a sequence from 1. The reference methods parse SQL with ConvertSQLToQuery, rewrite value slots
' of the filters, and rebuild the text with ConvertQueryToSQL. Public methods return a feedback
' list that callers test with CheckFeedback, and a caught exception becomes one internal-error
' entry instead of propagating.
Partial Public Class csDtoQuery

    ''' <summary>
    ''' Adds a filter for codepath and returns its position in rowIndex. A path with no filter yet
    ''' is appended at the end. A path that already has filters gets the new one after FirstIndex
    ''' plus Count positions, numbered Count + 1. Example: filters for the path at 3 and 4 give
    ''' FirstIndex 3 and Count 2, so the new filter goes to position 5 with Index 3.
    ''' </summary>
    Public Function FilterItemAdd(ByVal query As csDtoQueryItem, ByVal codepath As String, ByRef rowIndex As Integer, ByVal isNormalFilter As Boolean) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            Dim details As qdFilterMultipleDetail
            ' The run details are read before anything changes, so Count holds only the filters
            ' that already exist.
            details = GetFilterMultipleDetail(query, codepath)

            ' When isNormalFilter is False the field rules are skipped, so the filter is added
            ' even where the rules forbid filtering or multiple filters.
            If isNormalFilter Then

                Dim sf As csDtoFieldItem = Nothing
                ' A field lookup that fails returns its feedback and adds nothing.
                Dim feedbackTmp As csDtoQueryFeedBackList = FieldDetailsGet(query, codepath, sf)
                If CheckFeedback(feedbackTmp) Then Return feedbackTmp

                ' A lookup that reports nothing but leaves sf as Nothing also adds nothing, and
                ' returns an empty list.
                If sf Is Nothing Then Return feedback

                If sf.Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.IS_NOT_ALLOWED Then
                    feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, Translate("@FILTER_CANNOT"))
                    Return feedback
                ElseIf sf.Rules.AllowMultipleFilters = False Then
                    If details.Count <> 0 Then
                        feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, Translate("@FILTER_CANNOT"))
                        Return feedback
                    End If
                End If

            End If

            If details.Count = 0 Then
                query.FilterList.Add(codepath)
                rowIndex = query.FilterList.Item.Length - 1
            Else
                Dim index As Integer = details.FirstIndex + details.Count
                Dim filter As csDtoQueryFilterItem
                ' When the run ends at the last filter, the insertion point equals the count, so
                ' the filter is appended. The appended item is then fetched back so its Index can
                ' be set.
                If index = query.FilterListCount Then
                    query.FilterList.Add(codepath)
                    filter = query.FilterList.Item(query.FilterList.Item.Length - 1)
                Else
                    filter = New csDtoQueryFilterItem(codepath)
                    query.FilterList.Insert(index, filter)
                End If
                filter.Index = CShort(details.Count + 1)
                rowIndex = index
            End If

        Catch ex As Exception
            ' On any exception, such as a bad index or a null query, the caller gets a single
            ' internal-error entry.
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback
    End Function


    ''' <summary>
    ''' Removes the filter at index and renumbers the remaining filters on the same code path 1, 2
    ''' and so on. An index past the end returns an empty list and changes nothing.
    ''' </summary>
    Public Function FilterItemDelete(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            If query.FilterListCount - 1 < index Then Return feedback

            Dim filter As csDtoQueryFilterItem = query.FilterList.Item(index)

            Dim details As qdFilterMultipleDetail
            ' The details are taken before Remove, so they still describe the run including the
            ' filter being deleted.
            details = GetFilterMultipleDetail(query, filter.CodePath)

            query.FilterList.Remove(index)

            ' With Count 1 the run disappears and there is nothing to renumber. Otherwise the
            ' positions FirstIndex through LastIndex - 1 are renumbered, one fewer than the run
            ' had. Example: FirstIndex 2 and LastIndex 4 renumber positions 2 and 3 to Index 1 and
            ' 2.
            If details.Count > 1 Then
                Dim tmpIndex As Integer = 0
                For i As Integer = details.FirstIndex To details.LastIndex - 1
                    tmpIndex += 1
                    query.FilterList.Item(i).Index = CShort(tmpIndex)
                Next
            End If

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback
    End Function

    ''' <summary>
    ''' Removes one output column. An index past the end returns empty feedback and changes nothing.
    ''' </summary>
    Public Function OutputItemDelete(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            If query.OutputListCount - 1 < index Then Return feedback

            query.OutputList.Remove(index)

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback
    End Function

    Public Function OutputItemDelete(ByRef query As csDtoQueryItem, ByVal index() As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            ' Sorting a copy leaves the caller's array untouched. Walking from the largest index
            ' down means a removal shifts only positions above those still to be removed. Example:
            ' {1, 4} removes 4 and then 1, so the items that started at 1 and 4 are the ones
            ' removed.
            Dim sortedIndex As New List(Of Integer)(index)
            sortedIndex.Sort()

            For i As Integer = sortedIndex.Count - 1 To 0 Step -1
                ' If any index is past the end, the largest one is, and it is checked first. The
                ' list then comes back unchanged with empty feedback.
                If query.OutputListCount - 1 < sortedIndex(i) Then Return feedback
                query.OutputList.Remove(sortedIndex(i))
            Next

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback
    End Function


    ''' <summary>
    ''' Gives an unsorted column (SortIndex 0) the position one above FindSortMaximum, and leaves an
    ''' already sorted column as it is. Example: with positions 1 and 2 in use, the column gets 3.
    ''' </summary>
    Public Function OutputItemSortNew(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            If query.OutputList.Item(index).SortIndex <> 0 Then Return feedback

            query.OutputList.Item(index).SortIndex = CShort(query.FindSortMaximum + 1)

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback

    End Function

    ''' <summary>
    ''' Toggles the sort direction. Any mode other than descending, including an unset 0, becomes
    ''' descending.
    ''' </summary>
    Public Function OutputItemSortModeChange(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            If query.OutputList.Item(index).SortMode = LS_QUERY_OUTPUT_SORT.IS_DESCENDING Then
                query.OutputList.Item(index).SortMode = LS_QUERY_OUTPUT_SORT.IS_ASCENDING
            Else
                query.OutputList.Item(index).SortMode = LS_QUERY_OUTPUT_SORT.IS_DESCENDING
            End If

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback

    End Function

    ''' <summary>
    ''' Rotates the whole sort order forward by one instead of moving only the column at index.
    ''' Every sorted SortIndex rises by one and the highest wraps to 1, so 1, 2, 3 become 2, 3, 1.
    ''' The column at index matters only when it is unsorted, and then it is simply appended to the
    ''' sort order.
    ''' </summary>
    Public Function OutputItemSortMoveNext(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            If query.OutputList.Item(index).SortIndex = 0 Then
                Return OutputItemSortNew(query, index)
            End If

            ' The maximum is read once so that all columns share a single wrap target while the
            ' loop raises values.
            Dim tempMaximum As Integer = query.FindSortMaximum()

            For i As Integer = 0 To query.OutputListCount - 1
                If query.OutputList.Item(i).SortIndex <> 0 Then
                    If query.OutputList.Item(i).SortIndex = tempMaximum Then
                        query.OutputList.Item(i).SortIndex = 1
                    Else
                        query.OutputList.Item(i).SortIndex += 1S
                    End If
                End If
            Next

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback

    End Function

    ''' <summary>
    ''' Repeats the single step count times and stops at the first step whose feedback has entries.
    ''' For a column that starts unsorted, the first step only appends it, so count 3 appends it and
    ''' rotates twice. A count of 0 or less returns empty feedback.
    ''' </summary>
    Public Function OutputItemSortMoveNext(ByRef query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            For i As Integer = 0 To count - 1
                feedback = OutputItemSortMoveNext(query, index)
                If CheckFeedback(feedback) Then Return feedback
            Next

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback
    End Function

    ''' <summary>
    ''' Rotates the whole sort order backward. Every sorted SortIndex drops by one and position 1
    ''' wraps to the maximum, so 1, 2, 3 become 3, 1, 2. An unsorted column is appended instead, as
    ''' in the forward step.
    ''' </summary>
    Public Function OutputItemSortMovePrevious(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            If query.OutputList.Item(index).SortIndex = 0 Then
                Return OutputItemSortNew(query, index)
            End If

            Dim tempMaximum As Integer = query.FindSortMaximum()
            ' With one sorted column the maximum is 1, and there is nothing to rotate.
            If tempMaximum = 1 Then Return feedback

            For i As Integer = 0 To query.OutputListCount - 1
                If query.OutputList.Item(i).SortIndex <> 0 Then
                    If query.OutputList.Item(i).SortIndex = 1 Then
                        query.OutputList.Item(i).SortIndex = CShort(tempMaximum)
                    Else
                        query.OutputList.Item(i).SortIndex -= 1S
                    End If
                End If
            Next

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback

    End Function

    ''' <summary>
    ''' Repeats the backward step count times and stops at the first step whose feedback has
    ''' entries.
    ''' </summary>
    Public Function OutputItemSortMovePrevious(ByRef query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            For i As Integer = 0 To count - 1
                feedback = OutputItemSortMovePrevious(query, index)
                If CheckFeedback(feedback) Then Return feedback
            Next

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback

    End Function

    ''' <summary>
    ''' Clears the column's sort position and moves every higher position down one, so the positions
    ''' stay a run from 1. Example: positions 1, 2, 3 with 2 cancelled become 1, 0, 2.
    ''' </summary>
    Public Function OutputItemSortCancel(ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            Dim myItemSort As Integer = query.OutputList.Item(index).SortIndex

            If myItemSort = 0 Then Return feedback

            For i As Integer = 0 To query.OutputList.Item.Length - 1
                If query.OutputList.Item(i).SortIndex <> 0 Then
                    If query.OutputList.Item(i).SortIndex = myItemSort Then
                        query.OutputList.Item(i).SortIndex = 0
                    ElseIf query.OutputList.Item(i).SortIndex > myItemSort Then
                        query.OutputList.Item(i).SortIndex -= 1S
                    End If
                End If
            Next

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback

    End Function

    ''' <summary>
    ''' Replaces reference names in the filter values of sql with the supplied values, matching
    ''' names and values by position. The caller's sql is replaced only when every step succeeds.
    ''' </summary>
    Public Function UpdateSqlWithReferenceValues(ByRef sql As String, ByVal referenceName() As String, ByVal referenceValue() As String) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            Dim isBad As Boolean = False

            ' Both arrays Nothing is a no-op with empty feedback. One array Nothing, or arrays of
            ' different lengths, is reported as an error.
            If referenceName Is Nothing Then
                If referenceValue Is Nothing Then
                    Return feedback
                Else
                    isBad = True
                End If
            ElseIf referenceValue Is Nothing Then
                isBad = True
            Else
                isBad = referenceName.Length <> referenceValue.Length
            End If

            If isBad Then
                feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error : invalid reference name/value combination", "Internal error : invalid reference name/value combination", "")
                Return feedback
            End If

            ' Every name and every value must be non-null and not blank after trimming. Names are
            ' checked before values, and the first bad entry is reported with its position.
            For i As Integer = 0 To referenceName.Length - 1
                isBad = (referenceName(i) Is Nothing)
                If isBad = False Then
                    isBad = (referenceName(i).Trim = "")
                End If
                If isBad Then
                    feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error : invalid reference name at index " & i.ToString, "Internal error : invalid reference name at index " & i.ToString, "")
                    Return feedback
                End If
            Next

            For i As Integer = 0 To referenceValue.Length - 1
                isBad = (referenceValue(i) Is Nothing)
                If isBad = False Then
                    isBad = (referenceValue(i).Trim = "")
                End If
                If isBad Then
                    feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error : invalid reference value at index " & i.ToString, "Internal error : invalid reference value at index " & i.ToString, "")
                    Return feedback
                End If
            Next

            ' Dictionary.Add throws on a repeated name, and the Catch turns that into an internal
            ' error. Keys compare case-sensitively under the default string comparer.
            Dim dictonary As New Dictionary(Of String, String)

            For i As Integer = 0 To referenceName.Length - 1
                dictonary.Add(referenceName(i), referenceValue(i))
            Next

            Dim query As csDtoQueryItem = Nothing
            Dim feedbackTmp As csDtoQueryFeedBackList = Me.ConvertSQLToQuery(sql, query)
            If Me.CheckFeedback(feedbackTmp) Then Return feedbackTmp

            Dim list As New List(Of String)

            ' Filters with only two value slots carry no references and are skipped. Slots 2 and 3
            ' hold the names for slots 0 and 1. A name starting with a single quote is left alone,
            ' and a name missing from the dictionary leaves its slot unchanged.
            For i As Integer = 0 To query.FilterListCount - 1
                If query.FilterList.Item(i).Value.Length = 2 Then Continue For

                If query.FilterList.Item(i).Value(2) IsNot Nothing Then
                    If query.FilterList.Item(i).Value(2).StartsWith("'") = False Then
                        If dictonary.ContainsKey(query.FilterList.Item(i).Value(2)) Then
                            query.FilterList.Item(i).Value(0) = dictonary.Item(query.FilterList.Item(i).Value(2))
                        End If
                    End If
                End If

                If query.FilterList.Item(i).Value(3) IsNot Nothing Then
                    If query.FilterList.Item(i).Value(3).StartsWith("'") = False Then
                        If dictonary.ContainsKey(query.FilterList.Item(i).Value(3)) Then
                            query.FilterList.Item(i).Value(1) = dictonary.Item(query.FilterList.Item(i).Value(3))
                        End If
                    End If
                End If

                ' Trimming each value array to two slots drops the reference names before the SQL
                ' is rebuilt.
                Array.Resize(query.FilterList.Item(i).Value, 2)

            Next

            Dim sqlTmp As String = ""
            feedbackTmp = Me.ConvertQueryToSQL(query, sqlTmp)
            If Me.CheckFeedback(feedbackTmp) Then Return feedbackTmp

            ' sql is assigned only here, so any earlier return leaves the caller's text unchanged.
            sql = sqlTmp

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback
    End Function

    ''' <summary>
    ''' Writes each filter's unquoted reference names into value slots 0 and 1, so the names stand
    ''' as the values, then rebuilds the SQL. Entries starting with a single quote keep their
    ''' current values.
    ''' </summary>
    Public Function UpdateSqlWithReferenceNames(ByRef sql As String) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            Dim query As csDtoQueryItem = Nothing
            Dim feedbackTmp As csDtoQueryFeedBackList = Me.ConvertSQLToQuery(sql, query)
            If Me.CheckFeedback(feedbackTmp) Then Return feedbackTmp

            Dim list As New List(Of String)

            For i As Integer = 0 To query.FilterListCount - 1
                If query.FilterList.Item(i).Value.Length = 2 Then Continue For

                If query.FilterList.Item(i).Value(2) IsNot Nothing Then
                    If query.FilterList.Item(i).Value(2).StartsWith("'") = False Then
                        query.FilterList.Item(i).Value(0) = query.FilterList.Item(i).Value(2)
                    End If
                End If

                If query.FilterList.Item(i).Value(3) IsNot Nothing Then
                    If query.FilterList.Item(i).Value(3).StartsWith("'") = False Then
                        query.FilterList.Item(i).Value(1) = query.FilterList.Item(i).Value(3)
                    End If
                End If

                Array.Resize(query.FilterList.Item(i).Value, 2)

            Next

            Dim sqlTmp As String = ""
            feedbackTmp = Me.ConvertQueryToSQL(query, sqlTmp)
            If Me.CheckFeedback(feedbackTmp) Then Return feedbackTmp

            sql = sqlTmp

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback
    End Function

    ''' <summary>
    ''' Lists the distinct reference names in slots 2 and 3 of filters with more than two value
    ''' slots, in first-seen order, skipping entries that start with a single quote. A query with no
    ''' names yields an empty array. On failure, referenceName is left as passed in.
    ''' </summary>
    Public Function GetReferenceNames(ByVal sql As String, ByRef referenceName() As String) As csDtoQueryFeedBackList
        Dim feedback As New csDtoQueryFeedBackList

        Try

            Dim query As csDtoQueryItem = Nothing
            Dim feedbackTmp As csDtoQueryFeedBackList = Me.ConvertSQLToQuery(sql, query)

            If Me.CheckFeedback(feedbackTmp) Then Return feedbackTmp

            Dim list As New List(Of String)
            Dim tempString As String = Nothing

            For i As Integer = 0 To query.FilterListCount - 1
                If query.FilterList.Item(i).Value.Length <> 2 Then

                    tempString = query.FilterList.Item(i).Value(2)
                    If tempString IsNot Nothing Then
                        ' List.Contains compares case-sensitively, so names that differ only in
                        ' case are both kept.
                        If tempString.StartsWith("'") = False AndAlso list.Contains(tempString) = False Then
                            list.Add(tempString)
                        End If
                    End If

                    tempString = query.FilterList.Item(i).Value(3)
                    If tempString IsNot Nothing Then
                        If tempString.StartsWith("'") = False AndAlso list.Contains(tempString) = False Then
                            list.Add(tempString)
                        End If
                    End If

                End If
            Next

            referenceName = list.ToArray()

        Catch ex As Exception
            feedback.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_INTERNAL, "Internal error " & ex.Message, "Internal error " & ex.Message, "")
        End Try

        Return feedback
    End Function


    ''' <summary>
    ''' Returns True when the list's Item array is set. Callers take that as the signal to stop and
    ''' return this feedback, whatever the category of its entries.
    ''' </summary>
    Private Function CheckFeedback(ByRef feedback As csDtoQueryFeedBackList) As Boolean
        If feedback Is Nothing Then Return False
        If feedback.Item Is Nothing Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Looks up the text for a language key through the engine's language service, passing Nothing
    ''' for the five remaining arguments.
    ''' </summary>
    Private Function Translate(ByVal languageKey As String) As String
        Return Engine.Language.TransMes(languageKey, Nothing, Nothing, Nothing, Nothing, Nothing)
    End Function


    ''' <summary>
    ''' Describes the filters on one code path. FirstIndex and LastIndex start at -1 and Count at 0,
    ''' which the filter edits read as the path having no filter yet.
    ''' </summary>
    Private Class qdFilterMultipleDetail
        Private _codePath As String
        Private _firstIndex As Integer
        Private _lastIndex As Integer
        Private _count As Integer

        Public ReadOnly Property CodePath() As String
            Get
                Return _codePath
            End Get
        End Property

        Public Property FirstIndex() As Integer
            Get
                Return _firstIndex
            End Get
            Set(ByVal Value As Integer)
                _firstIndex = Value
            End Set
        End Property

        Public Property LastIndex() As Integer
            Get
                Return _lastIndex
            End Get
            Set(ByVal Value As Integer)
                _lastIndex = Value
            End Set
        End Property

        Public Property Count() As Integer
            Get
                Return _count
            End Get
            Set(ByVal Value As Integer)
                _count = Value
            End Set
        End Property

        Public Sub New(ByVal codePath As String)
            _codePath = codePath
            _firstIndex = -1
            _lastIndex = -1
            _count = 0
        End Sub

    End Class

    ''' <summary>
    ''' Values run 1 to 10 for comparisons, 20 and 21 for brackets, 30 to 35 for member selections,
    ''' 40 to 44 for exclusions, and 99 for unknown. Aliases share values with the IS_ names, so
    ''' turning a value back into a name can give either spelling; compare values rather than names.
    ''' </summary>
    Public Enum LS_QUERY_FILTER_ACTION As Integer
        IS_NONE = 0
        IS_EQUAL = 1
        IS_NOT_EQUAL = 2
        IS_BETWEEN = 3
        IS_NOT_BETWEEN = 4
        IS_LESS_THAN = 5
        IS_LESS_THAN_OR_EQUAL_TO = 6
        IS_GREATER_THAN = 7
        IS_GREATER_THAN_EQUAL_TO = 8
        IS_LIKE = 9
        IS_NOT_LIKE = 10
        ' Names the query controls (011) use: the same actions under their spelling, the brackets, and
        ' the cube member selections.
        None = IS_NONE
        Equal = IS_EQUAL
        LessThan = IS_LESS_THAN
        LessThanOrEqual = IS_LESS_THAN_OR_EQUAL_TO
        GreaterThan = IS_GREATER_THAN
        GreaterThanOrEqual = IS_GREATER_THAN_EQUAL_TO
        [Like] = IS_LIKE
        NotLike = IS_NOT_LIKE
        NotBetween = IS_NOT_BETWEEN
        LS_QUERY_FILTER_ACTION_EQUAL = IS_EQUAL
        LS_QUERY_FILTER_ACTION_LESSTHEN = IS_LESS_THAN
        LS_QUERY_FILTER_ACTION_GREATERTHEN = IS_GREATER_THAN
        BracketOpen = 20
        BracketClose = 21
        SELECTMEMBERS = 30
        SELECTMEMBERSTEMP = 31
        SELECTRANGE = 32
        SELECTRANGESIN = 33
        SELECTDATERANGE = 34
        SELECTTOPMEMBERS = 35
        EXCLUDEMEMBERS = 40
        EXCLUDEMEMBERSTEMP = 41
        EXCLUDERANGE = 42
        EXCLUDERANGESIN = 43
        EXCLUDEDATERANGE = 44
        ActionUnknown = 99
    End Enum

    Public Enum LS_QUERY_FILTER_FUNCTION As Integer
        IS_NONE = 0
        IS_UPPER = 1
        IS_LOWER = 2
    End Enum

    ''' <summary>
    ''' LS_ENQUIRY, StatisticalSum and StatisticalAverage take new values 8 to 10. Every other alias
    ''' repeats a value from 0 to 5.
    ''' </summary>
    Public Enum LS_QUERY_MODE As Integer
        IS_NONE = 0
        IS_SUMMARY_LINK = 1
        IS_SUMMARY_REPORT = 2
        IS_DETAIL_REPORT = 3
        IS_DATA_LINK = 4
        IS_TASK = 5
        IS_PROMPT = 6
        IS_SHOW_HIDDEN = 7
        ' Names the query controls (011) use.
        LS_UNDEFINED = IS_NONE
        QMODE_SUMMARY_LINK = IS_SUMMARY_LINK
        QMODE_SUMMARY_REPORT = IS_SUMMARY_REPORT
        QMODE_DETAIL_REPORT = IS_DETAIL_REPORT
        QMODE_DETAIL_LINK = IS_DATA_LINK
        QMODE_TASK = IS_TASK
        LS_ENQUIRY = 8
        StatisticalSum = 9
        StatisticalAverage = 10
        ' Names the query tool (051) uses.
        qm_mode_none = IS_NONE
        SUMMARY_LINK = IS_SUMMARY_LINK
        SUMMARY_REPORT = IS_SUMMARY_REPORT
        DETAIL_REPORT = IS_DETAIL_REPORT
        DATA_LINK = IS_DATA_LINK
        TASK = IS_TASK
    End Enum

    ''' <summary>
    ''' Values fall into ranges: 1 to 8 for aggregates, 20 to 22 for lookups, 201 to 209 for
    ''' hierarchy levels followed by 299, 399 and 400, and 1000 plus a lookup value for the
    ''' on-columns variants. Example: 1000 + 21 = 1021.
    ''' </summary>
    Public Enum LS_QUERY_OUTPUT_EXTRACT_TYPE As Integer
        IS_NONE = 0
        IS_SUM = 1
        IS_COUNT = 2
        IS_AVERAGE = 3
        IS_MIN = 4
        IS_MAX = 5
        IS_DISTINCT_SUM = 6
        IS_DISTINCT_COUNT = 7
        IS_DISTINCT_AVERAGE = 8
        IS_RANGE_BALANCE_CAL_END = 8
        IS_LOOKUP_CODE = 20
        IS_LOOKUP_DESC = 21
        IS_LOOKUP_SHORT_DESC = 22
        IS_HIERARCHY_LEVEL_1 = 201
        IS_HIERARCHY_LEVEL_2 = 202
        IS_HIERARCHY_LEVEL_3 = 203
        IS_HIERARCHY_LEVEL_4 = 204
        IS_HIERARCHY_LEVEL_5 = 205
        IS_HIERARCHY_LEVEL_6 = 206
        IS_HIERARCHY_LEVEL_7 = 207
        IS_HIERARCHY_LEVEL_8 = 208
        IS_HIERARCHY_LEVEL_9 = 209
        IS_HIERARCHY_LEVEL_N = 299
        IS_HIERARCHY_LEVEL_X = 399
        IS_HIERARCHY_DRILL_MODE = 400
        IS_ON_COLUMNS_NONE = 1000
        IS_ON_COLUMNS_LOOKUP_CODE = 1020
        IS_ON_COLUMNS_LOOKUP_DESC = 1021
        IS_ON_COLUMNS_LOOKUP_SHORT_DESC = 1022
        IS_SEGMENT = 10000
        ' Names the query controls (011) use.
        Sum = IS_SUM
        Count = IS_COUNT
        Average = IS_AVERAGE
        Min_ = IS_MIN
        Max_ = IS_MAX
        SumDistinct = IS_DISTINCT_SUM
        DistinctCount = IS_DISTINCT_COUNT
        AverageDistinct = IS_DISTINCT_AVERAGE
    End Enum

    Public Enum LS_QUERY_OUTPUT_FUNCTION As Integer
        IS_NONE = 0
        IS_UPPER = 1
        IS_LOWER = 2
    End Enum

    ''' <summary>
    ''' No member has value 0, so an unset sort mode matches neither name, and
    ''' OutputItemSortModeChange turns it into descending.
    ''' </summary>
    Public Enum LS_QUERY_OUTPUT_SORT As Integer
        IS_ASCENDING = 1
        IS_DESCENDING = 2
        SORT_ASC = IS_ASCENDING
        SORT_DESC = IS_DESCENDING
    End Enum

    Public Enum LS_QUERY_TOP As Integer
        IS_NONE = 0
        IS_ROWS = 1
        IS_PERCENT = 2
    End Enum

    ''' <summary>
    ''' Numbering starts at 1, so level n has value n + 1.
    ''' </summary>
    Public Enum LS_QUERY_VALIDATION As Integer
        IS_ALL = 1
        IS_LEVEL_1_PRODUCT = 2
        IS_LEVEL_2_SUPER_FIELD = 3
        IS_LEVEL_3_TABLE = 4
        IS_LEVEL_4_FILTERS = 5
        IS_LEVEL_5_OUTPUTS = 6
    End Enum

End Class

''' <summary>
''' The defaults describe an empty string column. IsNumeric and Length are stored separately from
''' DataType and are not derived from it here.
''' </summary>
<Serializable()> Public Class csDtoRecordSetColumnItem
    Public CodePath As String = ""
    Public Header As String = ""
    Public Description As String = ""
    Public DescriptionWithPath As String = ""
    Public DataType As csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE = csAlchemyConstants.LS_ALCHEMY_FIELD_VARTYPE.IS_STRING
    Public IsNumeric As Boolean = False
    Public Length As Integer = 0

End Class

''' <summary>
''' Add grows Item by one slot per call with ReDim Preserve, copying the array each time, and
''' returns the new column for the caller to fill. _Count is an Int16, so CShort throws
''' OverflowException beyond 32767 columns, and Add does not catch it.
''' </summary>
<Serializable()> Public Class csDtoRecordSetColumnList
    Friend _Count As Int16 = 0
    Public Item() As csDtoRecordSetColumnItem

    Public Function Add() As csDtoRecordSetColumnItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = CShort(Item.Length + 1)
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoRecordSetColumnItem
        Return Item(_Count - 1)
    End Function

End Class

<Serializable()> Public Class csDtoRecordSetPage
    Public Active As Boolean
    Public No As Integer
    Public RowsPerPage As Integer
    Public LastPage As Boolean
    Public Handle As String
    Public ManualClose As Boolean = False

End Class

''' <summary>
''' Holds one result row: Value has one object per column, and Category marks the row as data, title
''' or a total level.
''' </summary>
<Serializable()> Public Class csDtoRecordSetItem
    ''' <summary>
    ''' Subtotal levels use 101 to 105, and rs_row_sub_total and rs_row_total take 106 and 107.
    ''' Title is 2, and the other aliases repeat existing values.
    ''' </summary>
    Public Enum LS_RECORDSET_ROW_CATAGORY
        IS_NORMAL = 0
        IS_GRAND_TOTAL = 1
        IS_SUB_TOTAL_1 = 101
        IS_SUB_TOTAL_2 = 102
        IS_SUB_TOTAL_3 = 103
        IS_SUB_TOTAL_4 = 104
        IS_SUB_TOTAL_5 = 105
        ' Names the category control (011) uses.
        Normal = IS_NORMAL
        Level0 = IS_GRAND_TOTAL
        Level1 = IS_SUB_TOTAL_1
        Title = 2
        ' Names the query tool (051) uses.
        rs_row_data = IS_NORMAL
        rs_row_grand_total = IS_GRAND_TOTAL
        rs_row_sub_total = 106
        rs_row_total = 107
    End Enum
    Public Category As LS_RECORDSET_ROW_CATAGORY = LS_RECORDSET_ROW_CATAGORY.IS_NORMAL
    Public Value() As Object
End Class

<Serializable()> Public Class csDtoRecordDebug
    Public Active As Boolean
    Public SqlStatement As String
    Public QueryTimeSec As Double
End Class

''' <summary>
''' Holds a query result as columns, paging state and rows. Columns and Page are created with the
''' object, but Debug starts as Nothing and must be checked before use.
''' </summary>
<Serializable()> Public Class csDtoRecordSet
    Public ProductCode As String = ""
    Public QueryMode As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE = csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_NONE
    ''' <summary>
    ''' ColumnCount is set separately from Columns, and nothing here keeps the two equal.
    ''' </summary>
    Public ColumnCount As Short = 0

    Public Columns As New csDtoRecordSetColumnList
    Public Page As New csDtoRecordSetPage
    Public Debug As csDtoRecordDebug

    Friend _Count As Integer = 0
    Public Item() As csDtoRecordSetItem

    ''' <summary>
    ''' Appends a row whose Value array has ColumnCount slots, so ColumnCount must be set before
    ''' rows are added. Rows added earlier keep their old size if ColumnCount changes later.
    ''' ColumnCount 0 gives ReDim Value(-1), which is an empty array.
    ''' </summary>
    Public Function Add() As csDtoRecordSetItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoRecordSetItem
        ReDim Item(_Count - 1).Value(ColumnCount - 1)
        Return Item(_Count - 1)
    End Function
End Class
