' Compares two ListView rows by the text in column ColumnIndex, for use as a ListView item sorter;
' the caller sets ColumnIndex and Sorting before each sort.
Imports System.Collections

Namespace Lookup
Public Class ColumnSorter
    Implements IComparer

    Public ColumnIndex As Integer = 0
    Public Sorting As SortOrder

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare

        Dim lvi1 As ListViewItem
        Dim lvi2 As ListViewItem
        Dim Result As Integer

        lvi1 = x
        lvi2 = y

        If ColumnIndex = 0 Then
            Result = String.Compare(lvi1.Text, lvi2.Text)
        Else
            ' Both rows need a subitem at ColumnIndex, or the indexing throws.
            Result = String.Compare(lvi1.SubItems(ColumnIndex).Text, lvi2.SubItems(ColumnIndex).Text)
        End If

        If Sorting = SortOrder.Ascending Then
            Return (-Result)
        Else
            Return (Result)
        End If

    End Function

End Class
End Namespace
