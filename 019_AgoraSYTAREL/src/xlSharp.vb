' Helpers over the XLSharp workbook types. FindWorkbook loads a file with all content populated,
' logging a warning and returning Nothing on failure. FindWorksheetDetails maps each sheet's code
' name to its tab name, optionally for visible sheets only, and returns an empty list for a
' Nothing workbook.
Imports Agora.Common.XLSharp

Module XlSharp

    Public Function FindWorksheetDetails(ByVal wb As XLWorkbook, ByVal IsVisibleOnly As Boolean) As SortedList(Of String, String)
        Dim sl As New SortedList(Of String, String)
        If wb Is Nothing Then Return sl
        Dim IsVisible As Boolean = True
        For i = 0 To wb.WorkSheets.Count - 1
            If IsVisibleOnly Then
                IsVisible = (wb.WorkSheets(i).Settings.Visibility = XLVisibilityFlags.Visible)
            End If
            If IsVisible Then
                ' Add throws if two sheets share a code name, so such a workbook raises an
                ' exception instead of returning a list.
                sl.Add(wb.WorkSheets(i).Settings.CodeName, wb.WorkSheets(i).Name)
            End If
        Next
        Return sl
    End Function

    Public Function FindWorkbook(ByVal FileName As String) As XLWorkbook
        Dim wb As XLWorkbook = Nothing
        Try
            wb = XLWorkbook.FromFile(FileName, XLPopulateModes.All)
        Catch ex As Exception
            SytarelMain.oAgora.Debug.Warning(ex.Message)
        End Try
        Return wb
    End Function

End Module
