Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Implementation of DataGridView column classes
''' supporting multiple header rows
''' </summary>


'=======================================================================
' Class CommonDataGridViewColumn
'-----------------------------------------------------------------------
' This class extends the DataGridView column and implmements the multi row header functionality
'=======================================================================
Public Class CommonDataGridViewColumn
    Inherits DataGridViewColumn
    Implements IMultipleRowColumnHeader

    ' Member variables for the properties
    Private _headerText As String = ""
    ''' <summary>
    ''' One entry per header row. _headerText holds the same rows joined by two line feeds.
    ''' </summary>
    Private _headerTextByRow As New List(Of String)
    ''' <summary>
    ''' Set only by Initialise; until then GetPreferredWidth, both HeaderText setters and
    ''' HeaderTextUpdate fail.
    ''' </summary>
    Private _dgv As CommonDataGridView

    Public Sub New()
        MyBase.New(New DataGridViewTextBoxCell())
    End Sub

    ''' <summary>
    ''' Overrides from DataGridViewColumn
    ''' implements enhanced functionality to
    ''' get preferred width
    ''' </summary>
    Public Overrides Function GetPreferredWidth(ByVal autoSizeColumnMode As System.Windows.Forms.DataGridViewAutoSizeColumnMode, ByVal fixedHeight As Boolean) As Integer
        ' The result is the widest header row plus 10 pixels, or the widest cell if larger: an
        ' 83.6-pixel header row gives 93. Every row is scanned, and both arguments are ignored.
        Dim columnWidth As Integer = 0
        Dim g As Graphics = _dgv.CreateGraphics
        Dim headerTextRowSize As SizeF
        For i As Integer = 0 To _headerTextByRow.Count - 1
            headerTextRowSize = g.MeasureString(_headerTextByRow.Item(i), ColumnFont(_dgv.Columns.Item(Me.Index)))
            If headerTextRowSize.Width + 10 > columnWidth Then
                columnWidth = CInt(headerTextRowSize.Width) + 10
            End If
        Next
        For j As Integer = 0 To _dgv.RowCount - 1
            Dim cellPreferredSize As Size = _dgv.Item(Me.Index, j).PreferredSize
            If cellPreferredSize.Width > columnWidth Then
                columnWidth = _dgv.Item(Me.Index, j).PreferredSize.Width
            End If
        Next

        Return columnWidth
    End Function

#Region "Properties"
    ''' <summary>
    ''' Property HeaderText
    ''' except updates the string to be returned to the base DataGridView
    ''' class to be a sufficient number of line feed characters
    ''' there should be one line feed character for each row in the header
    ''' in this way the column width automatically is extended to fit
    ''' 
    ''' </summary>
    Public Shadows Property HeaderText() As String Implements IMultipleRowColumnHeader.HeaderText
        Get
            Return _headerText
        End Get
        Set(value As String)
            ' Throws until Initialise has set _dgv, whatever grid the column is in.
            _headerText = HeaderTextUpdate(value)
            If Not TypeOf Me.DataGridView Is CommonDataGridView Then
                MyBase.HeaderText = _headerText
                Exit Property
            End If
            Dim xdgv As CommonDataGridView = DirectCast(Me.DataGridView, CommonDataGridView)
            ' The base header gets only line feeds, one per header row, e.g. three for
            ' ColumnHeaderRowCount 3; the row texts stay in _headerText.
            MyBase.HeaderText = New String(CChar(vbLf), xdgv.ColumnHeaderRowCount)
        End Set
    End Property

    ''' <summary>
    ''' Implements IMultipleRowColumnHeader
    ''' 
    ''' when getting or setting the header text of a single row, read from the collection of strings
    ''' 
    ''' </summary>
    Public Shadows Property HeaderText(row As Integer) As String Implements IMultipleRowColumnHeader.HeaderText
        Get
            If _headerTextByRow Is Nothing Then
                ThrowException("property")
            End If
            ' Negative rows and rows above ColumnHeaderRowCount read as empty.
            If row < 0 Or row > _dgv.ColumnHeaderRowCount Then
                Return ""
            End If
            Return _headerTextByRow(row)
        End Get
        Set(value As String)
            If _headerTextByRow Is Nothing Then
                ThrowException("property")
            End If
            ' Out-of-range rows are ignored without error.
            If row < 0 Or row > _dgv.ColumnHeaderRowCount Then
                Exit Property
            End If
            ' if can set, update list
            _headerTextByRow(row) = value
            ' and complete text
            SynchroniseHeaderTextListFromString()

            ' Row index -1 is the column header cell, so only the header repaints.
            _dgv.InvalidateCell(Me.Index, -1)
        End Set
    End Property

#End Region


    ''' <summary>
    ''' sets _headertext ensuring that the number of line feeds is adequate
    ''' to match the dgv headerrowcount
    ''' 
    ''' only set if dgv exists
    ''' </summary>
    Private Function HeaderTextUpdate(ByVal value As String) As String
        If (_dgv Is Nothing) Then
            ThrowException("Function")
        End If

        ' compress two line feed characters into one
        ' so that a snapshot solves this too!

        Dim valueUpdate As String = value.Replace(vbLf & vbLf, vbLf)

        ' Example: A and B joined by two line feeds collapse to one and split back into A and B.
        Dim valueRows As String() = valueUpdate.Split(CChar(vbLf))
        Dim valueList As New List(Of String)
        Dim valueText As String = ""

        ' maintain number of header rows in dgv
        ' if there are enough rows in the value string array, and enter excess text
        ' into last row
        If valueRows.Length <= _dgv.ColumnHeaderRowCount Then
            valueList.AddRange(valueRows)
            ' just in case not enough row info provided - do not check for this - just add blank
            If valueList.Count < _dgv.ColumnHeaderRowCount Then
                ' Short text is padded with empty rows at the top, so it fills the lowest header
                ' rows: A, B with three header rows stores an empty row, then A and B.
                Dim spacer(_dgv.ColumnHeaderRowCount - valueList.Count - 1) As String
                valueList.InsertRange(0, spacer)
            End If
            valueText = String.Join(vbLf & vbLf, valueList.ToArray)
        Else
            ' else add excess on end
            Dim endText As New System.Text.StringBuilder
            For i As Integer = 0 To valueRows.Length - 1
                ' Rows past ColumnHeaderRowCount fold into the last row: A, B, C, D with two
                ' header rows stores A and "B - C - D".
                If (i < _dgv.ColumnHeaderRowCount) Then
                    valueList.Add(valueRows(i))
                Else
                    endText.Append(" - ")
                    endText.Append(valueRows(i))
                End If
            Next
            valueText = String.Join(vbLf & vbLf, valueList.ToArray) + endText.ToString
        End If


        ' sync text and list construstions
        _headerText = valueText
        SynchroniseHeaderTextStringFromList()

        Return valueText

    End Function

    ''' <summary>
    ''' Only sets _dgv object, may be passing from designer
    ''' </summary>
    Friend Sub Initialise()
        ' Must run once the column is in a CommonDataGridView and before any header text is set;
        ' any other grid throws.
        If (TypeOf Me.DataGridView Is CommonDataGridView) Then
            _dgv = DirectCast(Me.DataGridView, CommonDataGridView)
        Else
            ThrowException("Method")
        End If
        ' Re-applying the stored text reformats it for this grid's header row count.
        Me.HeaderText = _headerText
    End Sub

    ''' <summary>
    ''' in case of change of HeaderRowCount in datagridview, call for refreshed header after
    ''' rowheadercount has stabilised
    ''' </summary>
    Public Sub RefreshHeaderText() Implements IMultipleRowColumnHeader.RefreshHeaderText
        ' Re-running the setter pads or folds the rows to the current ColumnHeaderRowCount.
        Me.HeaderText = _headerText
    End Sub

    ''' <summary>
    ''' 
    ''' Update header text list from string, when called dgv size is known
    ''' </summary>
    Private Sub SynchroniseHeaderTextStringFromList()
        ' A and B joined by two line feeds become the list A, B.
        _headerTextByRow = New List(Of String)(_headerText.Replace(vbLf & vbLf, vbLf).Split(CChar(vbLf)))
    End Sub

    ''' <summary>
    ''' 
    ''' Update header text string from list, when called dgv size is known
    ''' </summary>
    Private Sub SynchroniseHeaderTextListFromString()
        ' The list A, B becomes A and B joined by two line feeds. This and the split above undo
        ' each other while no row text contains a line feed.
        _headerText = String.Join(vbLf & vbLf, _headerTextByRow.ToArray)
    End Sub

    ''' <summary>
    ''' throw exception
    ''' </summary>
    ''' <param name="callerType"></param>
    Private Sub ThrowException(callerType As String)
        Throw New Exception("column must be attached to a ucCommonDataGridView before using this " + callerType)
    End Sub

    ''' <summary>
    ''' Implement IMultipleRowColumnHeader
    ''' exposes internal strings for inspection
    ''' </summary>
    Public ReadOnly Property InternalHeaderText As String Implements IMultipleRowColumnHeader.InternalHeaderText
        Get
            Return _headerText
        End Get
    End Property

    ''' <summary>
    ''' Implement IMultipleRowColumnHeader
    ''' exposes internal strings for inspection 
    ''' </summary>
    Public ReadOnly Property InternalHeaderList As List(Of String) Implements IMultipleRowColumnHeader.InternalHeaderList
        Get
            ' Returns the live list itself, so changes made through it skip the header repaint.
            Return _headerTextByRow
        End Get
    End Property


End Class
