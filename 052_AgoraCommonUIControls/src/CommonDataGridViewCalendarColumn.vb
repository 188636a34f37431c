''' <summary>
''' Column whose cells edit dates with CalendarEditingControl.
''' </summary>
Public Class CommonDataGridViewCalendarColumn
    Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New(New CommonDataGridViewCalendarCell())
    End Sub

    Public Overrides Property [CellTemplate]() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' Ensure that the cell used for the template is a CalendarCell.
            If value IsNot Nothing AndAlso Not GetType(CommonDataGridViewCalendarCell).IsAssignableFrom(value.[GetType]()) Then
                ' Reached only for a non-Nothing value that is not a
                ' CommonDataGridViewCalendarCell; Nothing is stored unchecked.
                Throw New InvalidCastException("Must be a CalendarCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

End Class
