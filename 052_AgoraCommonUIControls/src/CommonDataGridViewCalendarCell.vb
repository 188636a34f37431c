Public Class CommonDataGridViewCalendarCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
        ' "d" is the short date pattern, matching the ToShortDateString text that
        ' CalendarEditingControl hands back.
        Me.Style.Format = "d"
    End Sub

    Public Overloads Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        Dim calendar As CalendarEditingControl = CType(DataGridView.EditingControl, CalendarEditingControl)
        ' Parse throws on text that is not a date. A DateTimePicker rejects values below MinDate,
        ' so earlier dates start the edit at MinDate.
        ' An empty cell starts the edit at the current date, as a new row does.
        If String.IsNullOrEmpty(CStr(initialFormattedValue)) Then
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            calendar.Value = DateTime.Now
        ElseIf DateTime.Parse(CStr(initialFormattedValue)) < calendar.MinDate Then
            MyBase.InitializeEditingControl(rowIndex, calendar.MinDate.ToString(), dataGridViewCellStyle)
            calendar.Value = calendar.MinDate
        Else
            MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            calendar.Value = CDate(Me.Value)
        End If
    End Sub

    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            Return GetType(CalendarEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As System.Type
        Get
            Return GetType(DateTime)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            ' Includes the current time of day, though the "d" format shows only the date.
            Return DateTime.Now
        End Get
    End Property

End Class
