''' <summary>
''' Column header whose text can be read as a whole or row by row, with a refresh call.
''' </summary>
Public Interface IMultipleRowColumnHeader
    Property HeaderText() As String
    Property HeaderText(ByVal row As Int32) As String
    ReadOnly Property InternalHeaderText() As String
    ReadOnly Property InternalHeaderList() As List(Of String)
    Sub RefreshHeaderText()
End Interface
