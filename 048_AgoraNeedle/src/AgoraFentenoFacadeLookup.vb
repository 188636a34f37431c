Imports Agora.Engine

Partial Public Class AgoraFentenoFacade

	''' <summary>
	''' The engine's lookup (a fixed, dynamic or hierarchy list) as the rows and columns of the list
	''' picker. OtherData gives the window's look (text, icon, metrics, help key, buttons); the
	''' lookup's title is the caption when OtherData has none. The row whose first value is
	''' SelectedText starts selected.
	''' </summary>
	Private Function ConvertDtoLookupToLookupDetailBasic(ByVal Data As csDtoLookup, ByVal SelectedText As String, ByVal OtherData As Needle.Lookup.DetailBasic) As Needle.Lookup.DetailBasic
		Dim Result As Needle.Lookup.DetailBasic = OtherData
		Dim Columns As csDtoLookupColumnList = Nothing
		Dim Rows As New List(Of String())

		If Result.Text = "" Then Result.Text = Data.Title
		If TypeOf Data.Details Is csDtoLookupFixedList Then
			Dim List As csDtoLookupFixedList = DirectCast(Data.Details, csDtoLookupFixedList)
			Columns = List.Columns
			If List.Item IsNot Nothing Then
				For Each Item As csDtoLookupFixedListItem In List.Item
					Rows.Add(Item.Value)
				Next
			End If
		ElseIf TypeOf Data.Details Is csDtoLookupDynamicList Then
			Dim List As csDtoLookupDynamicList = DirectCast(Data.Details, csDtoLookupDynamicList)
			Columns = List.Columns
			If List.Item IsNot Nothing Then
				For Each Item As csDtoLookupDynamicListItem In List.Item
					Rows.Add(Item.Value)
				Next
			End If
		ElseIf TypeOf Data.Details Is csDtoLookupHierarchyList Then
			Dim List As csDtoLookupHierarchyList = DirectCast(Data.Details, csDtoLookupHierarchyList)
			Columns = List.Columns
			If List.Item IsNot Nothing Then
				For Each Item As csDtoLookupHierarchyListItem In List.Item
					Rows.Add(Item.Value)
				Next
			End If
		End If

		Dim Headers As New List(Of Needle.Lookup.ColumnItem)
		If Columns IsNot Nothing AndAlso Columns.Item IsNot Nothing Then
			For Each Column As csDtoLookupColumnItem In Columns.Item
				Headers.Add(New Needle.Lookup.ColumnItem With {.Text = Column.Description, .Width = Column.Width})
			Next
		End If
		If Headers.Count = 0 Then Headers.Add(New Needle.Lookup.ColumnItem With {.Text = Data.Title})
		Result.ColumnHeader = Headers.ToArray
		Result.IsShowHeaders = True

		Dim Items As New List(Of Needle.Lookup.DataItem)
		For Each Values As String() In Rows
			If Values Is Nothing OrElse Values.Length = 0 Then Continue For
			Dim Item As New Needle.Lookup.DataItem
			Item.Value = Values
			Item.ImageIndex = -1
			Item.IsSelected = (Values(0) = SelectedText)
			Items.Add(Item)
		Next
		Result.Item = Items.ToArray
		Return Result
	End Function

End Class
