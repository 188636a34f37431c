Public Class CommonDataGridViewComboBoxCell
    Inherits DataGridViewComboBoxCell

    ''' <summary>
    ''' Only stored here; nothing in this class reads it, so it does not alter the base cell's
    ''' editing.
    ''' </summary>
    Private _isEditable As Boolean

#Region "Constructor - "
    ''' <summary>
    ''' Constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Properties - "

    ''' <summary>
    ''' Gets/sets if the cell is editable
    ''' </summary>
    Public Property IsEditable() As Boolean
        Get
            Return _isEditable
        End Get
        Set(ByVal value As Boolean)
            _isEditable = value
        End Set
    End Property
#End Region

End Class
