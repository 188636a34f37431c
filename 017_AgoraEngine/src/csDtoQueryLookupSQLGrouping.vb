' Holds grouping entries for lookup SQL as serializable data. Each item describes one field by
' code path, group, data type and query mode, with two-slot filter values and tags. The list
' either preallocates a set number of items or grows by one at a time.
Imports Agora.Engine.csAlchemyConstants

<System.Serializable()> Public Class csDtoQueryLookupSQLGroupingItem
    Public GroupID As Integer = 0
    Public CodePath As String = ""
    Public IsRange As Boolean
    Public IsManditory As Boolean

    Public DataType As LS_ALCHEMY_FIELD_VARTYPE
    Public QueryMode As LS_ALCHEMY_QUERY_MODE
    Public IsSuperField As Boolean

    Public IsToValue As Boolean = False

    'moved from the group - these may get pushed into dto_lookup
    Public FilterValue() As String = {"", ""}
    ''' <summary>
    ''' Like FilterValue, this starts as two empty strings created for each instance, so no two
    ''' items share these arrays.
    ''' </summary>
    Public Tag() As String = {"", ""}

    Public ErrorOccured As Boolean
    Public ErrorMessage As String = ""
End Class

<System.Serializable()> Public Class csDtoQueryLookupSQLGroupingList
    Friend _Count As Short
    Public ErrorsDetected As Boolean = False
    Public NumberOfGroups As Integer = 0

    Public Item() As csDtoQueryLookupSQLGroupingItem

    ''' <summary>
    ''' Discards the existing items and, when Count is above zero, creates that many fresh ones. A
    ''' Count of 0 or less leaves Item as Nothing. For example, Clear(3) gives items 0 to 2, and a
    ''' later Add makes a fourth.
    ''' </summary>
    Public Sub Clear(ByVal Count As Integer)
        _Count = 0
        Item = Nothing
        If Count > 0 Then
            _Count = Count
            ReDim Item(_Count - 1)
            For i = 0 To _Count - 1
                Item(i) = New csDtoQueryLookupSQLGroupingItem
            Next
        End If
    End Sub

    Public Function Add() As csDtoQueryLookupSQLGroupingItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQueryLookupSQLGroupingItem()
        Return Item(_Count - 1)
    End Function
End Class
