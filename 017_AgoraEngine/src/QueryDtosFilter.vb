' Serializable data-transfer objects that describe a query: filter criteria, output columns and
' their subtotal groups, feedback messages, description-to-code-path lookups and per-page control
' state. Each list class keeps its elements in a public Item array. The parameterless Add grows
' that array by one with ReDim Preserve and returns the new element, and the typed Add overloads
' route through a private _Add that calls it and fills the fields. Remove and Insert shift
' elements inside the same array. csDtoQueryOutputTotalsList._Add reads a query's output list and
' records the array position of a matching column in a subtotal group.
Imports System.Threading
<Serializable()> Public Class csDtoQueryConvertDescriptonItem
    Public DescriptionWithPath As String = ""
    Public CodePath As String = ""
    Public Found As Boolean = False
End Class
<Serializable()> Public Class csDtoQueryConvertDescriptonList
    ''' <summary>
    ''' Add recomputes _Count from Item.Length every time, so the array length, not this field, is
    ''' the real count. Because _Count is Int16, adding past 32,767 elements throws an
    ''' OverflowException when Item.Length + 1 is assigned to it.
    ''' </summary>
    Dim _Count As Int16 = 0
    Public Item() As csDtoQueryConvertDescriptonItem

    Public FoundAll As Boolean

    ''' <summary>
    ''' Grows Item by one, keeps the existing elements, puts a new empty item in the last slot and
    ''' returns it, so the caller fills it in place. With Item Nothing, _Count becomes 1 and Item(0)
    ''' is created; with 3 elements, _Count becomes 4 and the new item lands in Item(3). Each call
    ''' copies the whole array.
    ''' </summary>
    Public Function Add() As csDtoQueryConvertDescriptonItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQueryConvertDescriptonItem
        Return Item(_Count - 1)
    End Function
    ''' <summary>
    ''' Same growth as the parameterless Add, but presets DescriptionWithPath. CodePath stays "" and
    ''' Found stays False until the caller sets them.
    ''' </summary>
    Public Function Add(DescriptionWithPath As String) As csDtoQueryConvertDescriptonItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQueryConvertDescriptonItem
        Item(_Count - 1).DescriptionWithPath = DescriptionWithPath
        Return Item(_Count - 1)
    End Function
End Class
<Serializable()> Public Class csDtoQuerySuperFieldValueItem
    Public CodePath As String = ""
    Public Code As String = ""
    Public Description As String = ""

End Class
<Serializable()> Public Class csDtoQuerySuperFieldValueList
    Dim _Count As Int16 = 0
    Public Item() As csDtoQuerySuperFieldValueItem

    ''' <summary>
    ''' Grows Item by one the same way as the other lists and returns the new empty element. This
    ''' list has no Remove, Insert or Clear.
    ''' </summary>
    Public Function Add() As csDtoQuerySuperFieldValueItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQuerySuperFieldValueItem
        Return Item(_Count - 1)
    End Function

End Class

<Serializable()> Public Class csDtoQueryFeedBackItem

    Public Code As String = ""

    Public Category As LS_QUERY_FEEDBACK_CAT = LS_QUERY_FEEDBACK_CAT.NONE
    Public UserMessage As String = ""
    Public DeveloperMessage As String = ""

    ''' <summary>
    ''' Backing field starts at 1, so an item whose Index is never set reports 1.
    ''' </summary>
    Dim _Index As Int16 = 1
    Property Index() As Int16
        Get
            Return _Index
        End Get
        Set(value As Int16)
            ' Any value below 2 is stored as 1, so 0 and negative numbers collapse to 1. Setting
            ' -5 gives 1, setting 1 gives 1, and setting 3 gives 3.
            _Index = value
            If _Index < 2 Then _Index = 1
        End Set
    End Property

    Public Enum LS_QUERY_FEEDBACK_CAT
        NONE = 0
        ERROR_QUERY_MODE = 10
        ERROR_PRODUCT_CODE = 20
        ERROR_TABLE_CODE = 30
        ERROR_CODEPATH = 31
        ''' <summary>
        ''' Shares the value 31 with ERROR_CODEPATH, so comparisons cannot tell the two names apart.
        ''' </summary>
        ERROR_INVALID_CODE_PATH = ERROR_CODEPATH
        ERROR_FILTER_CODEPATH = 40
        ERROR_FILTER_VALUE = 41
        ERROR_OUTPUT_CODEPATH = 50
        ERROR_OUTPUT_FIELD_REQUIRED = 51
        ERROR_OUTPUT_SEGMENT = 52
        ERROR_TEMPLATE_NOT_FOUND = 80
        ERROR_TEMPLATE = 81
        ERROR_SQL = 100
        ERROR_INTERNAL = 200
        ''' <summary>
        ''' Alias of ERROR_INTERNAL (200). A category holding 200 matches both names.
        ''' </summary>
        IS_ERR_SYSTEM = ERROR_INTERNAL
        ERROR_CONNECTION_FAILED = 201
        ERROR_PAGE = 300
        ERROR_USER_NOT_LOGGED_ON = 400
        ERROR_USER_KILLED = 401

        RESET_SERVICE_REQUEST = 999
        ' Parts of a query that validation removed, as the query controls (011) report them.
        ERROR_FIELD_REMOVED = 60
        ERROR_FILTER_REMOVED = 61
        ERROR_SUB_FIELDS_REMOVED = 62
        ''' <summary>
        ''' Values 63 to 65 continue the removed-parts group that starts at 60.
        ''' </summary>
        RemovedButReloadedBecauseTableChangedTypeImportAllOutputFields = 63
        RemovedButReloadedBecauseTableChangedTypeImportNoFields = 64
        RemovedButReloadedBecauseTableChangedTypeImportRelevantFields = 65
    End Enum
End Class

<Serializable()> Public Class csDtoQueryFeedBackList

    Dim _Count As Int16 = 0
    Public Item() As csDtoQueryFeedBackItem


    ''' <summary>
    ''' Sets Item to Nothing rather than to an empty array, because Add and the other list methods
    ''' test for Nothing to detect an empty list.
    ''' </summary>
    Public Sub Clear()
        _Count = 0
        Item = Nothing
    End Sub
    ''' <summary>
    ''' An index outside 0 to Item.Length - 1, or a call on an empty list, is ignored silently
    ''' without raising an error.
    ''' </summary>
    Public Sub Remove(ArrayIndex As Integer)
        If Item Is Nothing Then Exit Sub
        If ArrayIndex < 0 Or ArrayIndex > Item.Length - 1 Then Exit Sub

        Dim NvItem As Integer = Item.Length - 1
        ' Removing the only element sets Item back to Nothing instead of leaving a zero-length
        ' array, so "empty" is always represented the same way.
        If ((NvItem) = 0 And ArrayIndex = 0) Then
            Item = Nothing : _Count = 0
            Exit Sub
        End If
        ' Shifts each later element one slot to the left over the removed one, then trims the last
        ' slot. With 4 items and ArrayIndex 1, items 2 and 3 move to slots 1 and 2, and the array
        ' is cut to 3 elements.
        For i = ArrayIndex To NvItem - 1
            Item(i) = Item(i + 1)
        Next

        ReDim Preserve Item(0 To NvItem - 1)
        _Count = Item.Length + 1
    End Sub
    ''' <summary>
    ''' Only inserts before an existing position. An empty list or an index equal to Item.Length is
    ''' ignored, so appending must go through Add. The object passed in is stored itself, so later
    ''' changes made through the caller's reference show in the list.
    ''' </summary>
    Public Sub Insert(ArrayIndex As Integer, ByRef InsertItem As csDtoQueryFeedBackItem)
        If Item Is Nothing Then Exit Sub
        If ArrayIndex < 0 Or ArrayIndex > Item.Length - 1 Then Exit Sub

        ' Grows the array by one, then walks down from the new last slot, copying each element one
        ' slot to the right. With 3 items and ArrayIndex 1, the array becomes 4 long, Item(3) =
        ' Item(2), Item(2) = Item(1), and then Item(1) receives InsertItem.
        ReDim Preserve Item(Item.Length)
        _Count = Item.Length + 1
        For i = Item.Length - 1 To ArrayIndex + 1 Step -1
            Item(i) = Item(i - 1)
        Next
        Item(ArrayIndex) = InsertItem
    End Sub

    Public Function Add() As csDtoQueryFeedBackItem

        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQueryFeedBackItem
        Return Item(_Count - 1)

    End Function
    ''' <summary>
    ''' The shorter overloads pass AddLineFeed True, so every message they store ends with vbLf.
    ''' </summary>
    Public Sub Add(Category As csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT, UserMessage As String)
        _Add(Category, UserMessage, "", "", True)
    End Sub
    Public Sub Add(Category As csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT, UserMessage As String, DeveloperMessage As String)
        _Add(Category, UserMessage, DeveloperMessage, "", True)
    End Sub
    Public Sub Add(Category As csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT, UserMessage As String, DeveloperMessage As String, Code As String)
        _Add(Category, UserMessage, DeveloperMessage, Code, True)
    End Sub
    Public Sub Add(Category As csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT, UserMessage As String, DeveloperMessage As String, Code As String, AddLineFeed As Boolean)
        _Add(Category, UserMessage, DeveloperMessage, Code, AddLineFeed)
    End Sub
    ''' <summary>
    ''' Each message falls back to the other when it is empty. For example, UserMessage "" and
    ''' DeveloperMessage "x" stores "x" &amp; vbLf in both fields. When both are empty, each field
    ''' holds just the line feed, or "" when AddLineFeed is False.
    ''' </summary>
    Private Sub _Add(Category As csDtoQueryFeedBackItem.LS_QUERY_FEEDBACK_CAT, UserMessage As String, DeveloperMessage As String, Code As String, AddLineFeed As Boolean)
        Dim NewItem As csDtoQueryFeedBackItem
        Dim Lf As String

        NewItem = Me.Add()
        Lf = ""
        If AddLineFeed = True Then Lf = vbLf
        With NewItem
            .Category = Category
            If UserMessage = "" And DeveloperMessage <> "" Then
                .UserMessage = DeveloperMessage & Lf
            Else
                .UserMessage = UserMessage & Lf
            End If
            If DeveloperMessage = "" And UserMessage <> "" Then
                .DeveloperMessage = UserMessage & Lf
            Else
                .DeveloperMessage = DeveloperMessage & Lf
            End If
            .Code = Code
        End With
    End Sub

End Class


<Serializable()> Public Class csDtoQueryFilterItem


    Public CodePath As String = ""
    ''' <summary>
    ''' Two slots: Value(0) holds the from-value and Value(1) the to-value. The initializer runs per
    ''' instance, so items never share one array.
    ''' </summary>
    Public Value() As String = {"", ""}
    Public Action As csDtoQuery.LS_QUERY_FILTER_ACTION = csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NONE
    Public ApplyFunction As csDtoQuery.LS_QUERY_FILTER_FUNCTION = csDtoQuery.LS_QUERY_FILTER_FUNCTION.IS_NONE
    Public BracketOpening As Int16 = 0
    Public BracketClosing As Int16 = 0

    ''' <summary>
    ''' Same clamp as the feedback item: stored values below 2 become 1.
    ''' </summary>
    Dim _Index As Int16 = 1
    Property Index() As Int16
        Get
            Return _Index
        End Get
        Set(value As Int16)
            _Index = value
            If _Index < 2 Then _Index = 1
        End Set
    End Property

    ''' <summary>
    ''' An explicit parameterless constructor is required because New(codepath) is declared, and
    ''' csDtoQueryFilterList.Add calls New() to create elements.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(codepath As String)
        Me.CodePath = codepath
    End Sub
End Class

<Serializable()> Public Class csDtoQueryFilterOptions
    Public ExtensionsMode As Boolean

    ' Can be sent to servers for optimise search.
    Public Transform As Boolean

    ' Code of a lookup to be used to transform field values. 
    Public LookupCode As String = ""
    Public LookupMode As String = ""
End Class

<Serializable()> Public Class csDtoQueryFilterList

    Friend _Count As Int16
    Public TopMode As csDtoQuery.LS_QUERY_TOP = csDtoQuery.LS_QUERY_TOP.IS_NONE
    Public Top As Integer
    Public PageSize As Integer
    Public PageHandleManualClose As Boolean = False ' Currently set on from agora.portal handling pagenation
    Public RecordLimit As Integer = -1
    Public Language As csEngineConstants.LS_LANGUAGE = csEngineConstants.LS_LANGUAGE.USE_DEFAULT
    ''' <summary>
    ''' Created with each list, so Options is not Nothing unless a caller replaces it.
    ''' </summary>
    Public Options As New csDtoQueryFilterOptions() ' Used in server processes

    Public Item() As csDtoQueryFilterItem
    Public Sub Clear()
        _Count = 0
        Item = Nothing
    End Sub
    ''' <summary>
    ''' Same rules as the feedback list: out-of-range indexes are ignored, and removing the last
    ''' remaining element resets Item to Nothing.
    ''' </summary>
    Public Sub Remove(ArrayIndex As Integer)
        If Item Is Nothing Then Exit Sub
        If ArrayIndex < 0 Or ArrayIndex > Item.Length - 1 Then Exit Sub

        Dim NvItem As Integer = Item.Length - 1

        If ((NvItem) = 0 And ArrayIndex = 0) Then
            Item = Nothing : _Count = 0
            Exit Sub
        End If
        For i = ArrayIndex To NvItem - 1
            Item(i) = Item(i + 1)
        Next

        ReDim Preserve Item(0 To NvItem - 1)
        _Count = Item.Length + 1
    End Sub
    ''' <summary>
    ''' Inserts before an existing position only. Empty lists and index Item.Length are ignored, and
    ''' elements from ArrayIndex onward shift one slot right.
    ''' </summary>
    Public Sub Insert(ArrayIndex As Integer, ByRef InsertItem As csDtoQueryFilterItem)
        If Item Is Nothing Then Exit Sub
        If ArrayIndex < 0 Or ArrayIndex > Item.Length - 1 Then Exit Sub

        ReDim Preserve Item(Item.Length)
        _Count = Item.Length + 1
        For i = Item.Length - 1 To ArrayIndex + 1 Step -1
            Item(i) = Item(i - 1)
        Next
        Item(ArrayIndex) = InsertItem
    End Sub

    Public Function Add() As csDtoQueryFilterItem

        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQueryFilterItem()
        Return Item(_Count - 1)

    End Function
    ''' <summary>
    ''' Both bounds are "", Index is 1 and Action is IS_NONE.
    ''' </summary>
    Public Sub Add(CodePath As String)
        _Add(CodePath, "", "", 1, csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NONE)
    End Sub
    ''' <summary>
    ''' A single value is stored as both the from-value and the to-value, so Value(0) = Value(1) =
    ''' FromValue.
    ''' </summary>
    Public Sub Add(CodePath As String, FromValue As String)
        _Add(CodePath, FromValue, FromValue, 1, csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NONE)
    End Sub
    Public Sub Add(CodePath As String, FromValue As String, Action As csDtoQuery.LS_QUERY_FILTER_ACTION)
        _Add(CodePath, FromValue, FromValue, 1, Action)
    End Sub
    ''' <summary>
    ''' Overload resolution picks this version when the third argument is a String, and the Action
    ''' version when it is an LS_QUERY_FILTER_ACTION value.
    ''' </summary>
    Public Sub Add(CodePath As String, FromValue As String, ToValue As String)
        _Add(CodePath, FromValue, ToValue, 1, csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NONE)
    End Sub
    Public Sub Add(CodePath As String, FromValue As String, ToValue As String, Index As Int16)
        _Add(CodePath, FromValue, ToValue, Index, csDtoQuery.LS_QUERY_FILTER_ACTION.IS_NONE)
    End Sub
    ''' <summary>
    ''' The public parameter order (Action, Index) is the reverse of _Add's (Index, Action), so the
    ''' arguments are swapped when they are forwarded.
    ''' </summary>
    Public Sub Add(CodePath As String, FromValue As String, ToValue As String, Action As csDtoQuery.LS_QUERY_FILTER_ACTION, Index As Int16)
        _Add(CodePath, FromValue, ToValue, Index, Action)
    End Sub
    ''' <summary>
    ''' Index passes through the item's clamp, so 0 becomes 1. The two values overwrite the slots of
    ''' the item's own Value array. ApplyFunction and the bracket counts keep their defaults.
    ''' </summary>
    Private Sub _Add(CodePath As String, FromValue As String, ToValue As String, Index As Int16, Action As csDtoQuery.LS_QUERY_FILTER_ACTION)

        Dim NewItem As csDtoQueryFilterItem
        NewItem = Me.Add()
        With NewItem
            .CodePath = CodePath
            .Index = Index
            .Value(0) = FromValue
            .Value(1) = ToValue
            .Action = Action
        End With
    End Sub
    ''' <summary>
    ''' Reads Item.Length directly, so on an empty list (Item Nothing, for example after Clear) it
    ''' throws a NullReferenceException instead of returning 0.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer
        Get
            Return Item.Length
        End Get
    End Property
End Class

<Serializable()> Public Class csDtoQueryOutputSubTotals
    ''' <summary>
    ''' Positions in a query's OutputList.Item array that form one subtotal group, filled by
    ''' csDtoQueryOutputTotalsList._Add.
    ''' </summary>
    Public OutputIndex() As Int16
End Class
<Serializable()> Public Class csDtoQueryOutputTotalsList
    Public ShowGrandTotal As Boolean = False
    Dim _Count As Int16 = 0
    Public Item() As csDtoQueryOutputSubTotals

    Public Sub Clear()
        _Count = 0
        Item = Nothing
    End Sub
    Public Sub Remove(ArrayIndex As Integer)
        If Item Is Nothing Then Exit Sub
        If ArrayIndex < 0 Or ArrayIndex > Item.Length - 1 Then Exit Sub

        Dim NvItem As Integer = Item.Length - 1
        If ((NvItem) = 0 And ArrayIndex = 0) Then
            Item = Nothing : _Count = 0
            Exit Sub
        End If
        For i = ArrayIndex To NvItem - 1
            Item(i) = Item(i + 1)
        Next

        ReDim Preserve Item(0 To NvItem - 1)
        _Count = Item.Length + 1
    End Sub
    Public Sub Insert(ArrayIndex As Integer, ByRef InsertItem As csDtoQueryOutputSubTotals)
        If Item Is Nothing Then Exit Sub
        If ArrayIndex < 0 Or ArrayIndex > Item.Length - 1 Then Exit Sub

        ReDim Preserve Item(Item.Length)
        _Count = Item.Length + 1
        For i = Item.Length - 1 To ArrayIndex + 1 Step -1
            Item(i) = Item(i - 1)
        Next
        Item(ArrayIndex) = InsertItem
    End Sub

    Public Function Add() As csDtoQueryOutputSubTotals

        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQueryOutputSubTotals
        Return Item(_Count - 1)
    End Function
    ''' <summary>
    ''' TotalIndex -1 makes _Add start a new subtotal group, and Index defaults to 1.
    ''' </summary>
    Public Sub Add(ByRef Query As csDtoQueryItem, CodePath As String)
        _Add(Query, CodePath, 1, -1)
    End Sub
    Public Sub Add(ByRef Query As csDtoQueryItem, CodePath As String, Index As Int16)
        _Add(Query, CodePath, Index, -1)
    End Sub
    Public Sub Add(ByRef Query As csDtoQueryItem, CodePath As String, Index As Int16, TotalIndex As Int16)
        _Add(Query, CodePath, Index, TotalIndex)
    End Sub
    ''' <summary>
    ''' Writes into Query.OutputList.Totals, not into Me, so it affects this list only when called
    ''' as Query.OutputList.Totals.Add(Query, ...). If no output has both the given CodePath and
    ''' Index, it returns without changing anything.
    ''' </summary>
    Private Sub _Add(ByRef Query As csDtoQueryItem, CodePath As String, Index As Int16, TotalIndex As Int16)

        Dim OutputPos As Int16
        Dim pTotals As Int16
        Dim sbIndex As Int16

        Try

            ' Scans the output columns in array order. An empty output list (Item Nothing) raises
            ' a NullReferenceException here, which the Catch below rethrows.
            For OutputPos = 0 To Query.OutputList.Item.Length - 1
                If Query.OutputList.Item(OutputPos).CodePath = CodePath And Query.OutputList.Item(OutputPos).Index = Index Then
                    ' First group ever: TotalIndex may be 0 or negative, but a positive value
                    ' throws. Group 0 is created holding only this output position.
                    If Query.OutputList.Totals.Item Is Nothing Then
                        pTotals = 0
                        If TotalIndex > 0 Then Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().Name & " TotalIndex is out of bounds should be zero")
                        ReDim Preserve Query.OutputList.Totals.Item(pTotals)
                        Query.OutputList.Totals.Item(pTotals) = New csDtoQueryOutputSubTotals
                        ReDim Query.OutputList.Totals.Item(pTotals).OutputIndex(0)
                        Query.OutputList.Totals.Item(pTotals).OutputIndex(0) = OutputPos
                    Else
                        ' A non-negative TotalIndex appends to that existing group. With group 0 =
                        ' [2] and a match at output position 5, group 0 becomes [2, 5].
                        If TotalIndex >= 0 Then
                            pTotals = TotalIndex
                            If TotalIndex > UBound(Query.OutputList.Totals.Item) Then Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().Name & " TotalIndex is out of bounds")
                            ' Groups created by this method always contain at least one position,
                            ' so UBound is at least 0 and the new slot is one past it.
                            sbIndex = UBound(Query.OutputList.Totals.Item(pTotals).OutputIndex) + 1
                            ReDim Preserve Query.OutputList.Totals.Item(pTotals).OutputIndex(sbIndex)
                            Query.OutputList.Totals.Item(pTotals).OutputIndex(sbIndex) = OutputPos
                        Else
                            ' A negative TotalIndex opens a new group after the existing ones.
                            ' With 2 groups, the new group goes at index 2 and starts with this
                            ' position.
                            pTotals = UBound(Query.OutputList.Totals.Item) + 1
                            ReDim Preserve Query.OutputList.Totals.Item(pTotals)
                            Query.OutputList.Totals.Item(pTotals) = New csDtoQueryOutputSubTotals
                            ReDim Query.OutputList.Totals.Item(pTotals).OutputIndex(0)
                            Query.OutputList.Totals.Item(pTotals).OutputIndex(0) = OutputPos
                        End If
                    End If
                    ' Stops at the first match, so when several outputs share CodePath and Index,
                    ' only the earliest one is recorded.
                    Exit Sub
                End If
            Next

        Catch ex As System.Exception
            ' The new message is the method name joined directly to the original message with no
            ' separator. The original exception is not attached as InnerException.
            Throw New System.Exception(System.Reflection.MethodBase.GetCurrentMethod().Name & ex.Message)
        End Try

    End Sub

End Class

<Serializable()> Public Class csDtoQueryOutputItem


    Public CodePath As String = ""
    Public ExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE = csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE
    Public ReverseSign As Boolean = False
    Public SortMode As csDtoQuery.LS_QUERY_OUTPUT_SORT = csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING
    Public SortIndex As Int16 = 0
    Public Format As String = ""
    Public SegmentOffset As Int16 = 0
    Public SegmentLength As Int16 = 0
    Public ApplyFunction As csDtoQuery.LS_QUERY_OUTPUT_FUNCTION = csDtoQuery.LS_QUERY_OUTPUT_FUNCTION.IS_NONE

    Public Alaise As String = ""
    Public Comment As String = ""
    Public Tag As String = ""

    ''' <summary>
    ''' Unlike the other string fields, these two have no initializer and start as Nothing.
    ''' </summary>
    Public ScalingInsideAggregations As String
    Public ScalingOutsideAggregations As String

    ''' <summary>
    ''' Same clamp as the other items: stored values below 2 become 1.
    ''' </summary>
    Dim _Index As Int16 = 1
    Property Index() As Int16
        Get
            Return _Index
        End Get
        Set(value As Int16)
            _Index = value
            If _Index < 2 Then _Index = 1
        End Set
    End Property


End Class
<Serializable()> Public Class csDtoQueryOuputList

    Public UseFormats As Boolean = False
    ''' <summary>
    ''' Its OutputIndex entries are positions in this list's Item array. Remove and Insert here
    ''' shift positions without adjusting Totals, so a recorded position then refers to whichever
    ''' column now sits there.
    ''' </summary>
    Public Totals As New csDtoQueryOutputTotalsList
    Dim _Count As Int16 = 0
    Public Item() As csDtoQueryOutputItem

    Public Sub Clear()
        _Count = 0
        Item = Nothing
    End Sub
    ''' <summary>
    ''' Same rules as the other lists: out-of-range indexes are ignored, and removing the only
    ''' element resets Item to Nothing.
    ''' </summary>
    Public Sub Remove(ArrayIndex As Integer)
        If Item Is Nothing Then Exit Sub
        If ArrayIndex < 0 Or ArrayIndex > Item.Length - 1 Then Exit Sub

        Dim NvItem As Integer = Item.Length - 1
        If ((NvItem) = 0 And ArrayIndex = 0) Then
            Item = Nothing : _Count = 0
            Exit Sub
        End If
        For i = ArrayIndex To NvItem - 1
            Item(i) = Item(i + 1)
        Next

        ReDim Preserve Item(0 To NvItem - 1)
        _Count = Item.Length + 1
    End Sub
    ''' <summary>
    ''' Inserts before an existing position only. Empty lists and index Item.Length are ignored.
    ''' </summary>
    Public Sub Insert(ArrayIndex As Integer, ByRef InsertItem As csDtoQueryOutputItem)
        If Item Is Nothing Then Exit Sub
        If ArrayIndex < 0 Or ArrayIndex > Item.Length - 1 Then Exit Sub

        ReDim Preserve Item(Item.Length)
        _Count = Item.Length + 1
        For i = Item.Length - 1 To ArrayIndex + 1 Step -1
            Item(i) = Item(i - 1)
        Next
        Item(ArrayIndex) = InsertItem
    End Sub

    Public Function Add() As csDtoQueryOutputItem

        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQueryOutputItem()
        Return Item(_Count - 1)

    End Function
    ''' <summary>
    ''' Defaults: no extract type, no format, Index 1, SortIndex 0, ascending order, no sign
    ''' reversal, no segment, and empty Tag, Alaise and Comment.
    ''' </summary>
    Public Sub Add(CodePath As String)
        _Add(CodePath, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, "", 1, 0, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING, False, 0, 0, "", "", "")
    End Sub
    Public Sub Add(CodePath As String, ExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
        _Add(CodePath, ExtractType, "", 1, 0, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING, False, 0, 0, "", "", "")
    End Sub
    Public Sub Add(CodePath As String, ExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE, DisplayFormat As String)
        _Add(CodePath, ExtractType, DisplayFormat, 1, 0, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING, False, 0, 0, "", "", "")
    End Sub
    ''' <summary>
    ''' Passing a String as the second argument selects this overload, which sets the format.
    ''' Passing an extract-type value selects the one above.
    ''' </summary>
    Public Sub Add(CodePath As String, DisplayFormat As String)
        _Add(CodePath, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE, DisplayFormat, 1, 0, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING, False, 0, 0, "", "", "")
    End Sub
    Public Sub Add(CodePath As String, ExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE, DisplayFormat As String, Index As Int16)
        _Add(CodePath, ExtractType, DisplayFormat, Index, 0, csDtoQuery.LS_QUERY_OUTPUT_SORT.IS_ASCENDING, False, 0, 0, "", "", "")
    End Sub
    Public Sub Add(CodePath As String, ExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE, DisplayFormat As String, Index As Int16, SortIndex As Int16, SortMode As csDtoQuery.LS_QUERY_OUTPUT_SORT)
        _Add(CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, False, 0, 0, "", "", "")
    End Sub
    Public Sub Add(CodePath As String, ExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE, DisplayFormat As String, Index As Int16, SortIndex As Int16, SortMode As csDtoQuery.LS_QUERY_OUTPUT_SORT, ReverseSign As Boolean)
        _Add(CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, ReverseSign, 0, 0, "", "", "")
    End Sub
    ''' <summary>
    ''' The last three arguments are in the order Tag, Alaise, Comment.
    ''' </summary>
    Public Sub Add(CodePath As String, ExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE, DisplayFormat As String, Index As Int16, SortIndex As Int16, SortMode As csDtoQuery.LS_QUERY_OUTPUT_SORT, ReverseSign As Boolean, SegmentOffset As Int16, SegmentLength As Int16, Tag As String, Alaise As String, Comment As String)
        _Add(CodePath, ExtractType, DisplayFormat, Index, SortIndex, SortMode, ReverseSign, SegmentOffset, SegmentLength, Tag, Alaise, Comment)
    End Sub
    ''' <summary>
    ''' ApplyFunction and both scaling fields are not set here and keep their defaults.
    ''' </summary>
    Private Sub _Add(CodePath As String, ExtractType As csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE, DisplayFormat As String, Index As Int16, SortIndex As Int16, SortMode As csDtoQuery.LS_QUERY_OUTPUT_SORT, ReverseSign As Boolean, SegmentOffset As Int16, SegmentLength As Int16, Optional Tag As String = "", Optional Alaise As String = "", Optional Comment As String = "")

        Dim NewItem As csDtoQueryOutputItem
        NewItem = Me.Add()
        With NewItem
            .CodePath = CodePath
            .Index = Index
            .ExtractType = ExtractType
            .SortIndex = SortIndex
            .SortMode = SortMode
            .Format = DisplayFormat
            .Tag = Tag
            .ReverseSign = ReverseSign
            .SegmentOffset = SegmentOffset
            .SegmentLength = SegmentLength
            .Alaise = Alaise
            .Comment = Comment
        End With

    End Sub
    ''' <summary>
    ''' Same as the filter list: throws a NullReferenceException when Item is Nothing.
    ''' </summary>
    Public ReadOnly Property ItemCount() As Integer
        Get
            Return Item.Length
        End Get
    End Property

End Class

<Serializable()> Friend Class csDtoQueryPageControl
    Public Active As Boolean
    ''' <summary>
    ''' System.Threading.Thread is not serializable, so serializing an instance while this field
    ''' holds a thread fails despite the Serializable attribute.
    ''' </summary>
    Public Thread As Thread
    Public FormatingPresent As Boolean
    Public MoreDataToFollow As Boolean

    ' Used to get sort index / dimension groups etc
    Public rsFirstPage As csDtoRecordSet
    Public rs As csDtoRecordSet
    Public Details As csQueryPageControlItem
    Public FeedBackList As csDtoQueryFeedBackList
End Class
