''' <summary>
''' Holds the enums and small value classes a grid uses to describe sorting, cell tooltips, cell
''' borders and item drags. CommonDataGridViewSortValue pairs a sort position with a mode and
''' renders it as plain or bracketed text. CommonDataGridViewCellCommentValue converts between
''' header, text and icon fields and one tokenised string, and its string constructor reads the
''' format that its ToString writes, so a tooltip can be kept as a single string and rebuilt later.
''' The event-argument classes carry indexes, a location, a mouse button and flags to handlers, with
''' no check on their values.
''' </summary>
Public Module CommonDataGridViewMain

    ''' <summary>
    ''' Values start at 1, so 0 names no member; the sort value class starts its mode at Ascending
    ''' instead of relying on the zero default.
    ''' </summary>
    Public Enum CommonDataGridViewSortMode As Integer
        ''' <summary>
        ''' Ascending
        ''' </summary>
        Ascending = 1
        ''' <summary>
        ''' Descending is the only mode that FormattedText wraps in brackets.
        ''' </summary>
        Descending = 2
    End Enum

    Public Enum CommonDataGridViewSortCellMouseOverGlyphStyle As Integer
        None = 0
        CheckBox = 1
        Image = 2
        Text = 3
    End Enum

    ' ========================================================================
    ' CLASS CommonDataGridViewSortValue
    ' ------------------------------------------------------------------------
    ' Class to store sort value and mode
    ' ========================================================================
    Public Class CommonDataGridViewSortValue

        ''' <summary>
        ''' Sort position shown by FormattedText; any integer is accepted.
        ''' </summary>
        Dim _index As Integer
        ''' <summary>
        ''' Starting at Ascending means a value built with the parameterless constructor prints as a
        ''' bare number.
        ''' </summary>
        Dim _mode As CommonDataGridViewMain.CommonDataGridViewSortMode = CommonDataGridViewMain.CommonDataGridViewSortMode.Ascending

#Region "Properties"    '--------------------------------------------------------
        Public Property Mode() As CommonDataGridViewMain.CommonDataGridViewSortMode
            Get
                Return _mode
            End Get
            Set(Value As CommonDataGridViewMain.CommonDataGridViewSortMode)
                _mode = Value
            End Set
        End Property

        Public Property Index As Integer
            Get
                Return _index
            End Get
            Set(value As Integer)
                _index = value
            End Set
        End Property

        ''' <summary>
        ''' Used to report on ascending or descending etc
        ''' </summary>
        Public ReadOnly Property FormattedText() As String
            Get
                ' Example: index 2 with Descending gives "(2)", while the same index with
                ' Ascending gives "2".
                If Me._mode = CommonDataGridViewMain.CommonDataGridViewSortMode.Descending Then
                    Return "(" + Me._index.ToString + ")"
                Else
                    Return Me._index.ToString
                End If
            End Get
        End Property
#End Region

#Region "Constructors"  '--------------------------------------------------------
        ' CONSTRUCTOR 1
        Public Sub New()
        End Sub

        ' CONSTRUCTOR
        Public Sub New(ByVal index As Integer, ByVal mode As CommonDataGridViewMain.CommonDataGridViewSortMode)
            _index = index
            _mode = mode
        End Sub

        ' CONSTRUCTOR 2
        Public Sub New(source As CommonDataGridViewSortValue)
            ' Copies both fields, so later changes to the source do not reach the copy; a source
            ' of Nothing throws NullReferenceException when its Index is read.
            _index = source.Index
            _mode = source.Mode
        End Sub
#End Region

    End Class

    ' ========================================================================
    ' CLASS CommonDataGridViewSortEventArgs
    ' ------------------------------------------------------------------------
    ' Args to be passed to the sort event handlers
    ' ========================================================================
    Public Class CommonDataGridViewSortEventArgs

#Region "Properties"    '--------------------------------------------------------
        Dim _columnIndex As Integer
        Public Property ColumnIndex() As Integer
            Get
                Return _columnIndex
            End Get
            Set(Value As Integer)
                _columnIndex = Value
            End Set
        End Property

        Dim _rowIndex As Integer
        Public Property RowIndex() As Integer
            Get
                Return Me._rowIndex
            End Get
            Set(Value As Integer)
                Me._rowIndex = Value
            End Set
        End Property
#End Region

#Region "Constructors"  '--------------------------------------------------------
        ' CONSTRUCTOR 1
        Public Sub New()
        End Sub

        ' CONSTRUCTOR
        Public Sub New(ByVal columnIndex As Integer, ByVal rowIndex As Integer)
            ' Indexes are stored as given, with no range check.
            _columnIndex = columnIndex
            _rowIndex = rowIndex
        End Sub
#End Region

    End Class

    ' ========================================================================
    ' CLASS CommonDataGridViewCellToolTipEventArgs
    ' ------------------------------------------------------------------------
    ' Args to be passed to the CellToolTipNeeded event handlers
    ' ========================================================================
    Public Class CommonDataGridViewCellToolTipEventArgs

        ''' <summary>
        ''' Location starts at the origin until a handler or the grid sets it.
        ''' </summary>
        Dim _location As Point = New Point(0, 0)
        ''' <summary>
        ''' Both indexes start at -1, which is outside any valid grid index, until they are set.
        ''' </summary>
        Dim _columnIndex As Integer = -1
        Dim _rowIndex As Integer = -1
        ''' <summary>
        ''' Starts False, so a tooltip counts as shown only when something sets IsShow.
        ''' </summary>
        Dim _isShow As Boolean = False

#Region "Properties"    '--------------------------------------------------------
        Public Property ColumnIndex() As Integer
            Get
                Return _columnIndex
            End Get
            Set(Value As Integer)
                _columnIndex = Value
            End Set
        End Property

        Public Property Location() As Point
            Get
                Return _location
            End Get
            Set(Value As Point)
                _location = Value
            End Set
        End Property

        Public Property RowIndex() As Integer
            Get
                Return _rowIndex
            End Get
            Set(Value As Integer)
                _rowIndex = Value
            End Set
        End Property

        Public Property IsShow() As Boolean
            Get
                Return _isShow
            End Get
            Set(Value As Boolean)
                _isShow = Value
            End Set
        End Property
#End Region

    End Class

    ' ========================================================================
    ' CLASS CommonDataGridViewCellCommentValue
    ' ------------------------------------------------------------------------
    ' class to manage comment text to show as balloon tooltip
    ' ========================================================================
    Public Class CommonDataGridViewCellCommentValue

        Dim _headerText As String = ""
        Dim _text As String = ""
        Dim _icon As ToolTipIcon = ToolTipIcon.None
        ''' <summary>
        ''' Separator written between header, text and icon number by ToString and split on by the
        ''' string constructor.
        ''' </summary>
        Private Const _tokenSeparator As String = "{#}"

#Region "Properties"    '--------------------------------------------------------


        Public Property Icon As ToolTipIcon
            Get
                Return _icon
            End Get
            Set(value As ToolTipIcon)
                _icon = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value
            End Set
        End Property

        Public Property HeaderText As String
            Get
                Return _headerText
            End Get
            Set(value As String)
                _headerText = value
            End Set
        End Property
#End Region

#Region "Constructors"  '--------------------------------------------------------
        ' CONSTRUCTOR 1
        Public Sub New()
        End Sub

        ' CONSTRUCTOR
        Public Sub New(ByVal headerText As String, ByVal text As String, ByVal icon As ToolTipIcon)
            ' An empty text leaves all three fields at their defaults, so header and icon are
            ' dropped as well; for example ("Note", "", Info) yields a value whose ToString is "".
            ' In VB a text of Nothing also compares equal to "" here.
            If text = "" Then
                Exit Sub
            End If
            _headerText = headerText
            _text = text
            _icon = icon
        End Sub

        ' CONSTRUCTOR
        Public Sub New(ByVal toolTipText As String)
            ' either null or ""
            If toolTipText = String.Empty Then
                ' Exiting here also covers Nothing, since VB string comparison treats Nothing as
                ' empty, and it comes before the Trim call that would throw on Nothing.
                Exit Sub
            End If

            ' return "" for spaces
            If toolTipText.Trim = "" Then
                Exit Sub
            End If

            ' plain text for no token
            If toolTipText.IndexOf(_tokenSeparator) = -1 Then
                ' Text with no separator becomes the body alone, with an empty header and icon
                ' None.
                _text = toolTipText
                Exit Sub
            End If

            Try
                ' Splits on the whole separator, not on its characters, so header and text must
                ' not contain the separator itself. Example: "Warning{#}Disk
                ' low{#}2{#}" gives header Warning, text Disk low and icon Warning.
                Dim parts() As String = toolTipText.Split(New String() {_tokenSeparator}, StringSplitOptions.RemoveEmptyEntries)
                ' RemoveEmptyEntries drops the empty piece after the trailing separator; the
                ' single space ToString writes for an empty header keeps that piece from being
                ' dropped, and Trim then turns it back into "".
                _headerText = parts(0).Trim
                _text = parts(1).Trim
                ' Fewer than three parts or a non-numeric third part throws into the catch; for
                ' example "Title{#}Body" has two parts, so parts(2) fails.
                _icon = CType(CInt(parts(2)), ToolTipIcon)
            Catch ex As Exception
                ' All three fields are reset so a partial parse, with header and text already set,
                ' does not survive the failure.
                _headerText = ""
                _text = ""
                _icon = ToolTipIcon.None
            End Try

        End Sub

#End Region

#Region "Methods"   '--------------------------------------------------------
        ''' <summary>
        ''' sets tooltip properties
        ''' </summary>
        ''' <param name="t"></param>
        Public Sub ApplyToTooltip(t As ToolTip)
            ' Only title and icon are applied; the body text is not set on the ToolTip here.
            t.ToolTipTitle = _headerText
            t.ToolTipIcon = _icon
        End Sub

        ''' <summary>
        ''' Builds the tokenised text holding header, text and icon
        ''' </summary>
        Public Shadows Function ToString() As String
            ' An empty text gives "", which the string constructor turns back into an all-default
            ' value.
            If _text = "" Then
                Return ""
            End If
            Dim bdr As New System.Text.StringBuilder
            If _headerText = "" Then
                ' A space instead of nothing keeps the header slot from being removed by
                ' RemoveEmptyEntries when the string is parsed, which would shift the text into
                ' the header.
                bdr.Append(" ")
            Else
                bdr.Append(_headerText)
            End If
            bdr.Append(_tokenSeparator)
            If _text = "" Then
                bdr.Append(" ")
            Else
                bdr.Append(_text)
            End If
            bdr.Append(_tokenSeparator)
            ' Icon is stored as its integer; for example header "Note", text "Saved" and icon Info
            ' produce "Note{#}Saved{#}1{#}".
            bdr.Append(CInt(_icon).ToString)
            bdr.Append(_tokenSeparator)
            Return bdr.ToString
        End Function
#End Region

    End Class

    ' ========================================================================
    ' ENUM CommonDataGridViewCellBorder
    ' ========================================================================
    Public Enum CommonDataGridViewCellBorder
        ''' <summary>
        ''' Starts at None, then names the corners and sides clockwise from TopLeft, giving values 0
        ''' to 8.
        ''' </summary>
        None
        TopLeft
        Top
        TopRight
        Right
        BottomRight
        Bottom
        BottomLeft
        Left
    End Enum

    ' ========================================================================
    ' CLASS CommonDataGridViewItemDragEventArgs
    ' ------------------------------------------------------------------------
    ' Args to be passed to the event handlers
    ' ========================================================================
    Public Class CommonDataGridViewItemDragEventArgs

        Dim _button As MouseButtons
        Dim _item As Object
        ''' <summary>
        ''' Not a constructor parameter, so it starts False until a handler sets it.
        ''' </summary>
        Dim _cancelSelect As Boolean

        ''' <summary>
        ''' Constructor
        ''' </summary>
        ''' <param name="button"></param>
        ''' <param name="item"></param>
        Public Sub New(button As MouseButtons, item As Object)
            _button = button
            _item = item
        End Sub

        ''' <summary>
        ''' Button used
        ''' </summary>
        Public Property Button() As MouseButtons
            Get
                Return _button
            End Get
            Set(value As MouseButtons)
                _button = value
            End Set
        End Property

        ''' <summary>
        ''' Selected item
        ''' </summary>
        Public Property Item() As Object
            Get
                Return _item
            End Get
            Set(value As Object)
                _item = value
            End Set
        End Property

        ''' <summary>
        ''' Whether the event should also cancel the background single row selection
        ''' that comes with clicking
        ''' </summary>
        Public Property CancelSelect() As Boolean
            Get
                Return _cancelSelect
            End Get
            Set(value As Boolean)
                _cancelSelect = value
            End Set
        End Property

    End Class

End Module
