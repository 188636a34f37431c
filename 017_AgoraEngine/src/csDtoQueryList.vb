' Holds query requests as serializable data objects. Each csDtoQueryItem carries a query mode,
' product and table codes, and its own filter and output lists. csDtoQueryList gathers these items
' in an array that grows by one slot per Add. Lookups on the filter and output lists first check
' that the list and its Item array exist, then match entries by CodePath and return the first
' matching position or -1. Counts report 0 rather than failing when a list is absent, so callers
' can loop over them without null checks.
Imports Agora.Engine.csDtoQuery

<System.Serializable()> Public Class csDtoQueryItem
    Public QueryMode As LS_QUERY_MODE = LS_QUERY_MODE.IS_NONE
    Public ProductCode As String = ""
    Public TableCode As String = ""

    Public Tag As String

    Public FilterList As New csDtoQueryFilterList
    Public OutputList As New csDtoQueryOuputList

    Public DebugMode As Boolean

    ''' <summary>
    ''' Resets the mode and both codes to their defaults, while Tag and DebugMode keep their values.
    ''' Each list is swapped for a fresh instance only when its Item array holds something, so a
    ''' list with no Item array is kept as it is.
    ''' </summary>
    Public Sub Clear()
        QueryMode = LS_QUERY_MODE.IS_NONE
        ProductCode = ""
        TableCode = ""

        ' A new list object is assigned rather than the old one being emptied, so this method
        ' leaves the previous list's entries untouched for any other holder of it.
        If FilterList.Item IsNot Nothing Then FilterList = New csDtoQueryFilterList
        If OutputList.Item IsNot Nothing Then OutputList = New csDtoQueryOuputList
    End Sub


    ''' <summary>
    ''' Leaves every field at its declared default: IS_NONE mode, empty codes and freshly created
    ''' filter and output lists.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal QueryMode As LS_QUERY_MODE)
        Me.QueryMode = QueryMode
        Me.ProductCode = ""
        Me.TableCode = ""
    End Sub

    Public Sub New(ByVal QueryMode As LS_QUERY_MODE, ByVal ProductCode As String)
        Me.QueryMode = QueryMode
        Me.ProductCode = ProductCode
        Me.TableCode = TableCode
    End Sub


    Public Sub New(ByVal QueryMode As LS_QUERY_MODE, ByVal ProductCode As String, ByVal TableCode As String)
        Me.QueryMode = QueryMode
        Me.ProductCode = ProductCode
        Me.TableCode = TableCode
    End Sub

    '===================================================================================================================================================
    'query output list
    '===================================================================================================================================================
    Public ReadOnly Property IsOutputListDefined() As Boolean
        Get
            ' Both checks are needed: OutputList is a public field that can be set to Nothing, and
            ' a list object may exist with no Item array yet.
            If OutputList Is Nothing Then Return False
            If OutputList.Item Is Nothing Then Return False
            Return True
        End Get
    End Property

    ''' <summary>
    ''' Linear search by exact string match on CodePath. Returns the first matching index, or -1
    ''' when nothing matches or no list exists.
    ''' </summary>
    Public Function FindOutputItem(ByVal codepath As String) As Integer
        If IsOutputListDefined() = False Then Return -1

        For i = 0 To OutputList.Item.Length - 1
            If OutputList.Item(i).CodePath = codepath Then Return i
        Next

        Return -1
    End Function

    Public ReadOnly Property OutputListCount() As Integer
        Get
            If IsOutputListDefined() = False Then Return 0
            Return OutputList.ItemCount
        End Get
    End Property

    ''' <summary>
    ''' Returns the largest SortIndex among the output items, never below 0. For example, sort
    ''' indexes 3, 7 and 5 give 7, and an absent or empty list gives 0.
    ''' </summary>
    Public Function FindSortMaximum() As Integer
        ' The function name doubles as the result variable, so the value last assigned to it is
        ' what gets returned.
        FindSortMaximum = 0

        For i = 0 To OutputListCount() - 1
            If OutputList.Item(i).SortIndex > FindSortMaximum Then
                FindSortMaximum = OutputList.Item(i).SortIndex
            End If
        Next
    End Function


    '===================================================================================================================================================
    'query filter list
    '===================================================================================================================================================

    Public Function FindFilterItem(ByVal codepath As String) As Integer
        If IsFilterListDefined() = False Then Return -1

        For i = 0 To FilterList.Item.Length - 1
            If FilterList.Item(i).CodePath = codepath Then Return i
        Next

        Return -1
    End Function

    ''' <summary>
    ''' The entry must also match on Index, so several filter entries can share one CodePath and
    ''' still be told apart.
    ''' </summary>
    Public Function FindFilterItem(ByVal codepath As String, ByVal index As Integer) As Integer
        If IsFilterListDefined() = False Then Return -1

        For i = 0 To FilterList.Item.Length - 1
            If FilterList.Item(i).CodePath = codepath AndAlso FilterList.Item(i).Index = index Then Return i
        Next

        Return -1
    End Function

    Public ReadOnly Property IsFilterListDefined() As Boolean
        Get
            If FilterList Is Nothing Then Return False
            If FilterList.Item Is Nothing Then Return False
            Return True
        End Get
    End Property

    Public ReadOnly Property FilterListCount() As Integer
        Get
            If IsFilterListDefined() = False Then Return 0
            Return FilterList.ItemCount
        End Get
    End Property

    ''' <summary>
    ''' Removes the first filter entry whose CodePath matches and every entry after it, and does
    ''' nothing when no entry matches. For example, with five entries and the first match at index
    ''' 2, entries 4, 3 and 2 are removed and two remain.
    ''' </summary>
    Public Sub FilterCleardown(ByVal codePath As String)
        Dim j As Integer, i As Integer

        i = FindFilterItem(codePath)
        If i = -1 Then Exit Sub

        ' Runs from the end downwards, so each Remove takes the current last entry and the indexes
        ' still to be visited are not shifted.
        For j = FilterListCount() - 1 To i Step -1
            FilterList.Remove(j)
        Next
    End Sub
End Class

<System.Serializable()> Public Class csDtoQueryList
    ''' <summary>
    ''' Set to the array length by each Add and reset by Clear.
    ''' </summary>
    Friend _Count As Short
    Public AbortOnErrors As Boolean

    Public Item() As csDtoQueryItem

    Public Sub Clear()
        _Count = 0
        Item = Nothing
    End Sub

    ''' <summary>
    ''' Appends a new empty query item and returns it for the caller to fill in. The new size comes
    ''' from Item.Length, so after Clear the first Add gives exactly one item.
    ''' </summary>
    Public Function Add() As csDtoQueryItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQueryItem()
        Return Item(_Count - 1)
    End Function
End Class
