''' <summary>
''' Lets a DataGridView edit a date cell with a DateTimePicker by implementing the grid's
''' editing-control contract. The grid gives the control its owning grid and row through the
''' interface properties, reads the edited value back as a short-date string and resets the changed
''' flag itself. Every value change sets that flag and marks the current cell dirty through the
''' grid, so EditingControlDataGridView must be assigned before the value first changes.
''' </summary>
Class CalendarEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl


    ''' <summary>
    ''' Owning grid, assigned by the grid through EditingControlDataGridView and needed by
    ''' OnValueChanged.
    ''' </summary>
    Private dataGridViewControl As DataGridView
    Private valueIsChanged As Boolean = False
    Private rowIndexNum As Integer

    Public Sub New()
        ' Short format keeps the picker's own text in step with the ToShortDateString result the
        ' grid reads back.
        Format = DateTimePickerFormat.[Short]
    End Sub

    Public Property [EditingControlFormattedValue]() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Value.ToShortDateString()
        End Get
        Set(ByVal value As Object)
            ' Values that are not strings are ignored, and a string that is not a date makes
            ' DateTime.Parse throw.
            If TypeOf value Is String Then
                Me.Value = DateTime.Parse(CStr(value))
            End If
        End Set
    End Property

    Public Function [GetEditingControlFormattedValue](ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Value.ToShortDateString()
    End Function

    Public Sub [ApplyCellStyleToEditingControl](ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Font = dataGridViewCellStyle.Font
        CalendarForeColor = dataGridViewCellStyle.ForeColor
        CalendarMonthBackground = dataGridViewCellStyle.BackColor
    End Sub

    Public Property [EditingControlRowIndex]() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value
        End Set
    End Property

    Public Function [EditingControlWantsInputKey](ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        ' Let the DateTimePicker handle the keys listed.
        Select Case key And Keys.KeyCode
            ' Masking with KeyCode strips modifier bits, so Shift+Left or Ctrl+End also stay with
            ' the picker, while Enter, Tab and Escape fall through to the grid.
            Case Keys.Left, Keys.Up, Keys.Down, Keys.Right, Keys.Home, Keys.[End], _
             Keys.PageDown, Keys.PageUp
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Nothing to prepare; selectAll is ignored because the picker has no text selection to set.
    ''' </summary>
    Public Sub [PrepareEditingControlForEdit](ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub

    ' No repositioning is needed, since the control's location doesn't change when the edited cell's value does.
    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property

    Public Property [EditingControlDataGridView]() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return dataGridViewControl
        End Get
        Set(ByVal value As DataGridView)
            dataGridViewControl = value
        End Set
    End Property

    Public Property [EditingControlValueChanged]() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get
        Set(ByVal value As Boolean)
            valueIsChanged = value
        End Set
    End Property

    Public ReadOnly Property [EditingPanelCursor]() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    Protected Overloads Overrides Sub OnValueChanged(ByVal eventargs As EventArgs)


        ' Notify the DataGridView that the contents of the cell
        ' have changed.
        valueIsChanged = True
        ' Marking the cell dirty makes the grid treat the cell as edited, so the new date is
        ' committed when the edit ends.
        EditingControlDataGridView.NotifyCurrentCellDirty(True)
        MyBase.OnValueChanged(eventargs)
    End Sub

End Class
