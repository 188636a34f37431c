''' <summary>
''' A class to represent a range of cells
''' </summary>
Public Class CommonDataGridViewCellRange

    ' Member variables for the properties

    Private _isColumnSelection As Boolean
    Private _isRowSelection As Boolean
    Private _fromRowIndex As Integer
    Private _fromColumnIndex As Integer
    Private _toRowIndex As Integer
    Private _toColumnIndex As Integer

    ''' <summary>
    ''' Until a setter or the four-index constructor runs, every getter returns 0 or False. Setting
    ''' any one property marks the whole range initialised, leaving the other indices at 0.
    ''' </summary>
    Private _isInitialised As Boolean


#Region "Constructor"

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Constructor used to facilitate initialisation of all member properties in one call
    ''' </summary>
    ''' <param name="fromColumnIndex">The index of the column starting the range</param>
    ''' <param name="fromRowIndex">The index of the row starting the range</param>
    ''' <param name="toColumnIndex">The index of the column ending the range</param>
    ''' <param name="toRowIndex">The index of the row ending the range</param>
    Public Sub New(ByVal fromColumnIndex As Integer, ByVal fromRowIndex As Integer, ByVal toColumnIndex As Integer, ByVal toRowIndex As Integer)
        ' No ordering check: to-indices below the from-indices give zero or negative counts.
        _fromColumnIndex = fromColumnIndex
        _fromRowIndex = fromRowIndex
        _toColumnIndex = toColumnIndex
        _toRowIndex = toRowIndex

        _isInitialised = True
    End Sub

#End Region

#Region "Properties"


    ''' <summary>
    ''' The count of ALL the cells covered by the range
    ''' </summary>
    Public ReadOnly Property CellCount() As Integer
        Get
            If Not _isInitialised Then Return 0

            ' Example: rows 2 to 4 and columns 1 to 4 give 3 × 4 = 12 cells.
            Dim rowCount As Integer = Me.RowCount
            Dim colCount As Integer = Me.ColumnCount


            ' if the range is purely row or column then cellCount is equal to the non-zero 
            ' rowCount or columnCount.  Otherwise it is rowCount multiplied by columnCount
            If rowCount = 0 Then
                ' RowCount is 0 only when ToRowIndex is one less than FromRowIndex.
                Return colCount
            ElseIf colCount = 0 Then
                Return rowCount
            Else
                Return rowCount * colCount
            End If
        End Get
    End Property

    ''' <summary>
    ''' The count of ALL the columns covered by the range
    ''' </summary>
    Public ReadOnly Property ColumnCount() As Integer
        Get
            If Not _isInitialised Then Return 0
            ' Indices are inclusive: columns 2 to 5 give 4.
            Return _toColumnIndex - _fromColumnIndex + 1
        End Get
    End Property


    ''' <summary>
    ''' The column index starting the range
    ''' </summary>
    Public Property FromColumnIndex() As Integer
        Get
            If Not _isInitialised Then Return 0
            Return _fromColumnIndex
        End Get
        Set(value As Integer)
            _fromColumnIndex = value
            _isInitialised = True
        End Set
    End Property

    ''' <summary>
    ''' The row index starting the range
    ''' </summary>
    Public Property FromRowIndex() As Integer
        Get
            If Not _isInitialised Then Return 0
            Return _fromRowIndex
        End Get
        Set(value As Integer)
            _fromRowIndex = value
            _isInitialised = True
        End Set
    End Property

    ''' <summary>
    ''' Indicates if the cell range is for a column selection
    ''' </summary>
    Public Property IsColumnSelection() As Boolean
        Get
            If Not _isInitialised Then Return False
            Return _isColumnSelection
        End Get
        Set(value As Boolean)
            _isColumnSelection = value
            _isInitialised = True
        End Set
    End Property

    ''' <summary>
    ''' Indicates if the cell range is for a row selection
    ''' </summary>
    Public Property IsRowSelection() As Boolean
        Get
            If Not _isInitialised Then Return False
            Return _isRowSelection
        End Get
        Set(value As Boolean)
            _isRowSelection = value
            _isInitialised = True
        End Set
    End Property

    ''' <summary>
    ''' The count of ALL the rows covered by the range
    ''' </summary>
    Public ReadOnly Property RowCount() As Integer
        Get
            If Not _isInitialised Then Return 0
            ' Inclusive, as in ColumnCount: rows 0 to 0 give 1.
            Return _toRowIndex - _fromRowIndex + 1
        End Get
    End Property

    ''' <summary>
    ''' The row index ending the range
    ''' </summary>
    Public Property ToRowIndex() As Integer
        Get
            If Not _isInitialised Then Return 0
            Return _toRowIndex
        End Get
        Set(value As Integer)
            _toRowIndex = value
            _isInitialised = True
        End Set
    End Property

    ''' <summary>
    ''' The column index ending the range
    ''' </summary>
    Public Property ToColumnIndex() As Integer
        Get
            If Not _isInitialised Then Return 0
            Return _toColumnIndex
        End Get
        Set(value As Integer)
            _toColumnIndex = value
            _isInitialised = True
        End Set
    End Property

#End Region ' Properties

    ''' <summary>
    ''' Builds a printable string summarising the range
    ''' </summary>
    Public Overrides Function ToString() As String
        ' Reads the fields directly rather than the guarded properties.
        Dim rangeBuilder As New System.Text.StringBuilder()
        rangeBuilder.Append("{")

        ' Column selection wins when both flags are set.
        If _isColumnSelection Then
            rangeBuilder.Append("Columns ")
            rangeBuilder.Append(_fromColumnIndex.ToString())
            rangeBuilder.Append(" to ")
            rangeBuilder.Append(_toColumnIndex.ToString())

        ElseIf _isRowSelection Then
            rangeBuilder.Append("Rows ")
            rangeBuilder.Append(_fromRowIndex.ToString())
            rangeBuilder.Append(" to ")
            rangeBuilder.Append(_toRowIndex.ToString())

        Else
            rangeBuilder.Append("(")
            rangeBuilder.Append("Column:")
            rangeBuilder.Append(_fromColumnIndex.ToString())
            rangeBuilder.Append(", Row:")
            rangeBuilder.Append(_fromRowIndex.ToString())
            rangeBuilder.Append(")")

            ' Only a multi-cell range prints the second pair; a single cell prints just
            ' "{(Column:2, Row:5)}".
            If (_fromColumnIndex <> _toColumnIndex) Or (_fromRowIndex <> _toRowIndex) Then
                rangeBuilder.Append(" to (")
                rangeBuilder.Append("Column:")
                rangeBuilder.Append(_toColumnIndex.ToString())
                rangeBuilder.Append(", Row:")
                rangeBuilder.Append(_toRowIndex.ToString())
                rangeBuilder.Append(")")
            End If
        End If

        rangeBuilder.Append("}")

        Return rangeBuilder.ToString()
    End Function

End Class
