' The query DTO handed to the query engine: the query that csDtoQuery's calls check and run.
Partial Public Class csAlchemyBase

    ''' <summary>
    ''' Hands a query DTO to the query engine: the logged-on user's session product, the query
    ''' mode, the table, the filters and the outputs, checked up to the Validation level. Returns
    ''' the engine's feedback; a list whose Item is Nothing means the query was taken.
    ''' TransferOnly takes the query without the logon check.
    ''' </summary>
    Friend Function AlchemyQueryTransfer(ByRef pQueryItem As csDtoQueryItem, ByVal Validation As csDtoQuery.LS_QUERY_VALIDATION, ByVal TransferOnly As Boolean) As csDtoQueryFeedBackList
        Dim FeedBack As New csDtoQueryFeedBackList
        Dim Base As csAlchemyBase = Me
        Dim Session As csUserSessionItem = Nothing
        Dim SessionProduct As csUserSessionProductItem = Nothing
        Dim Mode As csAlchemyConstants.LS_ALCHEMY_QUERY_MODE

        Base.AlchemyClear(True, True, True)
        Base.curAlchemy.TransLimit = 0

        If Not TransferOnly Then
            If Not Base.AlchemyUserIsLoggedOn() Then
                FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_USER_NOT_LOGGED_ON, "No user is logged on", "", pQueryItem.ProductCode)
                Return FeedBack
            End If
            ' Looks up the current session through gUserSessionCurrent. Only that session's
            ' product list is searched for the query's product.
            Session = curUserSession.Item(Base.gUserSessionCurrent)
            For i As Integer = 1 To Session.Product.Count
                ' The DTO code is trimmed and upper-cased before the comparison, so " abc "
                ' matches a session code "ABC". The loop has no exit, so if a code appears twice
                ' the last match wins.
                If Session.Product.Item(i).Code = UCase(Trim(pQueryItem.ProductCode)) Then SessionProduct = Session.Product.Item(i)
            Next
        End If

        'PRODUCT
        If Base.AlchemyProductFind(pQueryItem.ProductCode, True) Then
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE, "Product '" & pQueryItem.ProductCode & "' not found", Base.AlchemyProductLoadError, pQueryItem.ProductCode)
            Return FeedBack
        End If
        ' This is reached only after the user is logged on. A product the engine knows but the
        ' user does not hold is rejected here.
        If Not TransferOnly And SessionProduct Is Nothing Then
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE, "Product '" & pQueryItem.ProductCode & "' is not one of the user's products", "", pQueryItem.ProductCode)
            Return FeedBack
        End If
        ' SessionProduct is always Nothing when TransferOnly is set, so access and
        ' transaction-limit rules apply only to checked queries.
        If SessionProduct IsNot Nothing Then
            If SessionProduct.AccessDenied Then
                FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_PRODUCT_CODE, "Access to product '" & pQueryItem.ProductCode & "' is denied", "", pQueryItem.ProductCode)
                Return FeedBack
            End If
            Base.curAlchemy.TransLimit = SessionProduct.TransLimit
        End If
        ' Levels 1 and 2 both stop after the product checks. The returned list is empty unless a
        ' product error was added above.
        If Validation = csDtoQuery.LS_QUERY_VALIDATION.IS_LEVEL_1_PRODUCT Or Validation = csDtoQuery.LS_QUERY_VALIDATION.IS_LEVEL_2_SUPER_FIELD Then Return FeedBack

        'QUERY MODE
        Select Case pQueryItem.QueryMode
            Case csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_LINK : Mode = csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_LINK
            Case csDtoQuery.LS_QUERY_MODE.IS_SUMMARY_REPORT : Mode = csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_SUMMARY_REPORT
            ' A query with no mode given (SQL without SET QUERYMODE, LS_UNDEFINED) lists its rows.
            Case csDtoQuery.LS_QUERY_MODE.IS_DETAIL_REPORT, csDtoQuery.LS_QUERY_MODE.IS_SHOW_HIDDEN, csDtoQuery.LS_QUERY_MODE.IS_NONE : Mode = csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DETAIL_REPORT
            Case csDtoQuery.LS_QUERY_MODE.IS_DATA_LINK : Mode = csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_DATA_LINK
            Case csDtoQuery.LS_QUERY_MODE.IS_TASK : Mode = csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_TASK
            Case csDtoQuery.LS_QUERY_MODE.IS_PROMPT : Mode = csAlchemyConstants.LS_ALCHEMY_QUERY_MODE.IS_PROMPT
            Case Else
                FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_QUERY_MODE, "No query mode given", "", pQueryItem.ProductCode)
                Return FeedBack
        End Select
        ' The mode is set before the table is found, so it is already in place for
        ' AlchemyTableFind and for the filter and output calls that follow.
        Base.AlchemyQueryModeSet(Mode)

        'TABLE
        If Base.AlchemyTableFind(pQueryItem.TableCode) Then
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_TABLE_CODE, "Table '" & pQueryItem.TableCode & "' not found in product '" & pQueryItem.ProductCode & "'", "", pQueryItem.TableCode)
            Return FeedBack
        End If
        If Validation = csDtoQuery.LS_QUERY_VALIDATION.IS_LEVEL_3_TABLE Then Return FeedBack

        'TOP
        Select Case pQueryItem.FilterList.TopMode
            Case csDtoQuery.LS_QUERY_TOP.IS_PERCENT : Base.AlchemyQueryTopSet(pQueryItem.FilterList.Top & "%")
            Case csDtoQuery.LS_QUERY_TOP.IS_ROWS : Base.AlchemyQueryTopSet(CStr(pQueryItem.FilterList.Top))
            Case Else : Base.AlchemyQueryTopSet("")
        End Select

        'FILTERS
        Base.curAlchemy.Filter.PageSize = pQueryItem.FilterList.PageSize
        Base.curAlchemy.Filter.PageManualClose = pQueryItem.FilterList.PageHandleManualClose
        If pQueryItem.FilterList.Item IsNot Nothing Then
            For Each f As csDtoQueryFilterItem In pQueryItem.FilterList.Item
                Dim Compare As csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE
                Select Case f.Action
                    ' A raw filter with a missing or empty first value is skipped without any
                    ' feedback. The second value is optional and is sent as "" when absent.
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NONE
                        ' The value itself holds the comparison (the parser writes IN lists as
                        ' "<<a,b" and null tests as "<IS NULL>"): the engine's own filter form.
                        If f.Value Is Nothing OrElse f.Value.Length = 0 OrElse f.Value(0) = "" Then Continue For
                        ' AlchemyFilterAdd returns True on failure, and the text comes from
                        ' AlchemyFilterError. No field-path check is made here, unlike the typed
                        ' filters below.
                        If CBool(Base.AlchemyFilterAdd(f.CodePath, f.Value(0), If(f.Value.Length > 1, f.Value(1), ""), 0, False, False, "")) Then
                            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_VALUE, Base.AlchemyFilterError, "", f.CodePath)
                        End If
                        Continue For
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_EQUAL : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_NOT_EQUAL
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_BETWEEN : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_BETWEEN
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_BETWEEN : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_LESS_THAN : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_LESS_THAN_OR_EQUAL_TO : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_LESS_THAN_OR_EQUAL
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_GREATER_THAN : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_GREATER_THAN_EQUAL_TO : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_GREATER_THAN_OR_EQUAL
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_LIKE : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_LIKE
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NOT_LIKE : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_NOT_LIKE
                    ' Any action not listed, equality included, becomes IS_EQUAL.
                    Case Else : Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_EQUAL
                End Select
                ' Missing values become "". A filter with no values still reaches the value check
                ' with empty strings.
                Dim Value1 As String = If(f.Value IsNot Nothing AndAlso f.Value.Length > 0, f.Value(0), "")
                Dim Value2 As String = If(f.Value IsNot Nothing AndAlso f.Value.Length > 1, f.Value(1), "")
                Dim Message As String = ""
                ' AlchemyFieldCodeCheck returns True when the path is unknown, while
                ' AlchemyFilterCheckValues returns True when the values are valid. Only the first
                ' error for a filter is reported.
                If Base.AlchemyFieldCodeCheck(f.CodePath) Then
                    FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_CODEPATH, "Filter field '" & f.CodePath & "' not found in table '" & pQueryItem.TableCode & "'", "", f.CodePath)
                ElseIf Not Base.AlchemyFilterCheckValues(f.CodePath, Value1, CStr(xif(Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_BETWEEN Or Compare = csAlchemyConstants.LS_ALCHEMY_FILTER_COMPARE.IS_NOT_BETWEEN, Value2, "")), Message) Then
                    FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_FILTER_VALUE, Message, "", f.CodePath)
                Else
                    ' The last argument asks the engine to apply the upper-case function to the
                    ' filter.
                    Base.AlchemyQueryFilterAdd(f.CodePath, Compare, Value1, Value2, f.ApplyFunction = csDtoQuery.LS_QUERY_FILTER_FUNCTION.IS_UPPER)
                End If
            Next
        End If
        ' All filters are processed first, so every filter error is reported together. Any error,
        ' or level 4, then stops before outputs. The Or evaluates both sides, which is harmless
        ' here.
        If FeedBack.Item IsNot Nothing Or Validation = csDtoQuery.LS_QUERY_VALIDATION.IS_LEVEL_4_FILTERS Then Return FeedBack

        'OUTPUTS
        If pQueryItem.OutputList.Item Is Nothing OrElse pQueryItem.OutputList.Item.Length = 0 Then
            FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_FIELD_REQUIRED, "The query has no output field", "", pQueryItem.TableCode)
            Return FeedBack
        End If
        For Each o As csDtoQueryOutputItem In pQueryItem.OutputList.Item
            ' "*" adds every field of the current table of the current product, with no extract,
            ' sort index 0, ascending and no alias. The result of each add is not checked.
            If o.CodePath = "*" Then
                ' SELECT *: every field of the table, in its order.
                With curAlchemyDef.Product(Base.gProductCurrent).Table(curAlchemyDef.Product(Base.gProductCurrent).TableCurrent)
                    For i As Integer = 1 To .ItemCount
                        Base.AlchemyQueryOutputAdd(.Item(i).Code, csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_NONE, 0, csAlchemyConstants.LS_ALCHEMY_SORT.IS_ASCENDING, "")
                    Next
                End With
                Continue For
            End If
            Dim Extract As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE
            Select Case o.ExtractType
                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_SUM : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_SUM
                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_COUNT : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_COUNT
                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_AVERAGE : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_AVERAGE
                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MIN : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_MIN
                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_MAX : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_MAX
                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_SUM : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_SUM
                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_COUNT : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_COUNT
                Case csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_DISTINCT_AVERAGE : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_DISTINCT_AVERAGE
                Case Else : Extract = csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE.IS_NONE
            End Select
            ' Only an explicit descending sort mode flips the direction; every other value sorts
            ' ascending.
            Dim Direction As csAlchemyConstants.LS_ALCHEMY_SORT = csAlchemyConstants.LS_ALCHEMY_SORT.IS_ASCENDING
            If o.SortMode = csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_DESCENDING Then Direction = csAlchemyConstants.LS_ALCHEMY_SORT.IS_DESCENDING
            ' Here False means failure. Each bad output is reported, but the loop goes on, so
            ' valid outputs are still added to the engine.
            If Not Base.AlchemyQueryOutputAdd(o.CodePath, Extract, o.SortIndex, Direction, o.Alaise, o.ReverseSign) Then
                FeedBack.Add(csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT.ERROR_OUTPUT_CODEPATH, "Output field '" & o.CodePath & "' not found in table '" & pQueryItem.TableCode & "'", "", o.CodePath)
            End If
        Next
        ' Output errors do not stop the loop. The engine has been given the valid outputs even
        ' when the returned list holds errors, and only an empty list (Item Nothing) means the
        ' query was taken.
        Return FeedBack
    End Function

End Class
