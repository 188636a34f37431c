' Collects SQL statement text in a serializable list whose array grows by one slot per Add.
Imports System.Data.SqlClient
Imports Agora.Engine.csDtoQuery

<System.Serializable()> Public Class csDtoQuerySqlItem
    Public SQLstatement As String
End Class

<System.Serializable()> Public Class csDtoQuerySqlList
    Friend _Count As Short
    Public AbortOnErrors As Boolean

    Public Item() As csDtoQuerySqlItem

    Public Sub Clear()
        _Count = 0
        Item = Nothing
    End Sub

    ''' <summary>
    ''' Appends an item that already holds the given statement and returns it. The size is taken
    ''' from the array length, so after Clear the first Add gives one item.
    ''' </summary>
    Public Function Add(ByVal SqlStatement As String) As csDtoQuerySqlItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQuerySqlItem()
        Item(_Count - 1).SQLstatement = SqlStatement
        Return Item(_Count - 1)
    End Function

    ''' <summary>
    ''' Appends an item whose SQLstatement stays Nothing until the caller sets it.
    ''' </summary>
    Public Function Add() As csDtoQuerySqlItem
        If Item Is Nothing Then
            _Count = 1
        Else
            _Count = Item.Length + 1
        End If
        ReDim Preserve Item(_Count - 1)
        Item(_Count - 1) = New csDtoQuerySqlItem()
        Return Item(_Count - 1)
    End Function
End Class
