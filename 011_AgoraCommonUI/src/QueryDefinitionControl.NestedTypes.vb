' Nested types that support the query definition control. Colours writes its colour scheme to a
' "Colours" XML element and reads it back, using the same element names in both directions.
' qdFilterItem is one filter row: its query constructor fills it from a query's filter entry and
' the engine's field details, and it turns its raw values and references into display text.
' qdOutputItem is one output column: it reads sort text such as "(2)" through ResolveSort and
' orders itself by sort index. The enums name drag panes, filter categories and grid column
' positions.
Imports Agora.Common.Base.CommonBase
Imports Agora.Common.Base
Imports Agora.Engine

Partial Public Class QueryDefinitionControl
    Inherits System.Windows.Forms.UserControl

#Region "   Class Declarations"

    ' Application Colours 
    Partial Private Class Colours
        ' Cell Backcolours
        ' Node Backcolours
        ' Normal selection when dragging icons

        Public Property NodeOutput() As Color
            Get
                Return _nodeOutput
            End Get
            Set(ByVal value As Color)
                _nodeOutput = value
            End Set
        End Property
        ' Normal selection when dragging icons
        Public Property SelectionDrag() As Color
            Get
                Return _selectionDrag
            End Get
            Set(ByVal value As Color)
                _selectionDrag = value
            End Set
        End Property

        Public Property NodeSpecial() As Color
            Get
                Return _nodeSpecial
            End Get
            Set(ByVal value As Color)
                _nodeSpecial = value
            End Set
        End Property

        ''' <summary>
        ''' Writes the colour scheme as one "Colours" element with version "1" and one child element
        ''' per colour, each turned into text by ConvertColourToString. The child names must match
        ''' the names Restore looks for, or that colour is skipped on load without any error. The
        ''' writer must already be positioned where the element belongs, because this method opens
        ''' and closes only its own element.
        ''' </summary>
        Public Sub Persist(ByVal w As System.Xml.XmlTextWriter)
            w.WriteStartElement("Colours")
            ' The version attribute is written, but Restore never reads it, so any change of
            ' format has to be handled in Restore itself.
            w.WriteAttributeString("version", "1")

            w.WriteElementString("CellReadOnly", ConvertColourToString(_cellReadOnly))
            w.WriteElementString("CellNormal", ConvertColourToString(_cellNormal))
            w.WriteElementString("CellReference", ConvertColourToString(_cellReference))

            w.WriteElementString("NodeJoinLookup", ConvertColourToString(_nodeJoinLookup))
            w.WriteElementString("NodeMeasure", ConvertColourToString(_nodeMeasure))
            w.WriteElementString("NodeSpecial", ConvertColourToString(_nodeSpecial))
            w.WriteElementString("NodeHierarchy", ConvertColourToString(_nodeHierarchy))
            w.WriteElementString("NodeOutput", ConvertColourToString(_nodeOutput))
            w.WriteElementString("NodeNormal", ConvertColourToString(_nodeNormal))

            w.WriteElementString("SelectionDrag", ConvertColourToString(_selectionDrag))

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Reads forward from the reader's current position. Each child element it recognises has
        ''' its text turned into a colour by ConvertStringToColour, and the method returns at the
        ''' closing "Colours" tag. The order of the children does not matter. A colour missing from
        ''' the XML keeps its current value, and unknown element names are ignored. If the stream
        ''' ends before the closing tag, the loop stops when Read returns False.
        ''' </summary>
        Public Sub Restore(ByVal r As System.Xml.XmlTextReader)
            ' Loop through the XML
            Do While (r.Read())
                Select Case r.NodeType
                    ' The node is an Element.
                    Case System.Xml.XmlNodeType.Element
                        Select Case r.Name
                            Case "Colours"
                                ' The opening "Colours" tag holds no colour of its own, so the
                                ' loop just moves on to the next node.
                                Continue Do
                            Case "CellReadOnly"
                                _cellReadOnly = ConvertStringToColour(r.ReadString())
                            Case "CellNormal"
                                _cellNormal = ConvertStringToColour(r.ReadString())
                            Case "CellReference"
                                _cellReference = ConvertStringToColour(r.ReadString())

                            Case "NodeJoinLookup"
                                _nodeJoinLookup = ConvertStringToColour(r.ReadString())
                            Case "NodeMeasure"
                                _nodeMeasure = ConvertStringToColour(r.ReadString())
                            Case "NodeSpecial"
                                _nodeSpecial = ConvertStringToColour(r.ReadString())
                            Case "NodeHierarchy"
                                _nodeHierarchy = ConvertStringToColour(r.ReadString())
                            Case "NodeOutput"
                                _nodeOutput = ConvertStringToColour(r.ReadString())
                            Case "NodeNormal"
                                _nodeNormal = ConvertStringToColour(r.ReadString())

                            Case "SelectionDrag"
                                _selectionDrag = ConvertStringToColour(r.ReadString())
                        End Select

                        ' Get out of XmlElement.EndElement here.
                    Case System.Xml.XmlNodeType.EndElement
                        ' Only the closing "Colours" tag ends the method; closing tags of the
                        ' colour children fall through this inner Select.
                        Select Case r.Name
                            Case "Colours" : Exit Sub
                        End Select
                End Select
            Loop
        End Sub
    End Class

    ' Drag and drop class
    Private Class qdDragDropItem
        ''' <summary>
        ''' Holds one drag-and-drop operation: the grid cell range involved, the pane the drag
        ''' started in, the pane it is dropped on, and the field being moved. It has no behaviour of
        ''' its own.
        ''' </summary>
        Public Property CellRange() As Common.UI.Controls.CommonDataGridViewCellRange
        Public Property Destination() As DragDropSource
        Public Property Source() As DragDropSource
        Public Property FieldItem() As csDtoFieldItem
    End Class

    ' Filter item class
    Private Class qdFilterItem
        ''' <summary>
        ''' Row model for one filter condition. Value, ResolvedValue and Reference are parallel
        ''' two-slot arrays: slot 0 is the first value and slot 1 the second, the range end.
        ''' ResolveValues and GetResolvedValue read both slots, so any array assigned through these
        ''' properties needs at least two elements. Category starts as None and becomes Normal only
        ''' when the query constructor succeeds.
        ''' </summary>
        Private _category As FilterItemStyle = FilterItemStyle.None
        Private _description As String = "" ' this is the combined name (for root (product, table or superfield), use the RootName instead)
        Private _codePath As String = ""
        Private _value() As String = {"", ""}
        Private _resolvedValue() As String = {"", ""}
        Private _bracketOpening As Integer = 0
        Private _bracketClosing As Integer = 0
        Private _applyFunction As csDtoQuery.LS_QUERY_FILTER_FUNCTION = 0
        Private _action As csDtoQuery.LS_QUERY_FILTER_ACTION = 0
        Private _isSingleValue As Boolean
        Private _locked As Boolean = False
        Private _icon As System.Drawing.Icon
        Private _comments As String = ""
        ''' <summary>
        ''' Starts as a new empty field DTO, so the item always has a field object, and it is the
        ''' target passed to the engine lookup in the query constructor.
        ''' </summary>
        Private _fieldItem As New csDtoFieldItem
        ''' <summary>
        ''' Tells apart repeated filters on the same code path; 1 is the first occurrence, and both
        ''' DisplayName and GetUniqueCode use it.
        ''' </summary>
        Private _multipleNumber As Integer = 1
        Private _reference() As CommonUIReference = {Nothing, Nothing}

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds the item from entry filterIndex of the query's FilterList. The engine first fills
        ''' _fieldItem with the field details for that entry's code path. If CheckFeedback reports a
        ''' problem the constructor stops there, leaving Category as None and the other fields at
        ''' their defaults. Otherwise description, code path, comments and single-value mode come
        ''' from the field details. Values, multiple number, brackets, function and action come from
        ''' the filter entry itself.
        ''' </summary>
        Public Sub New(ByVal query As csDtoQueryItem, ByVal filterIndex As Integer)
            ' Get the DTO field item

            If CheckFeedback(oAgora.Fenteno.Query.FieldDetailsGet(query, query.FilterList.Item(filterIndex).CodePath, _fieldItem)) Then Exit Sub

            ' Now set fields from Dto item
            _category = FilterItemStyle.Normal
            ' The text shown to the user is the translated, path-qualified description, not the
            ' raw code path.
            _description = Translate(_fieldItem.DescriptionWithPath)
            _codePath = _fieldItem.CodePath

            ' Values
            _value = query.FilterList.Item(filterIndex).Value
            ' True only when the field's filter mode rule is the single mode; IsSingleValue can
            ' still override this depending on the action.
            _isSingleValue = _fieldItem.Rules.FilterMode = csDtoFieldItem.LS_FIELD_FILTER_MODE.LSFFM_Single

            _comments = _fieldItem.Comments
            ' The filter entry's Index becomes the multiple number, so repeated filters on one
            ' field keep distinct unique codes.
            _multipleNumber = query.FilterList.Item(filterIndex).Index
            _bracketOpening = query.FilterList.Item(filterIndex).BracketOpening
            _bracketClosing = query.FilterList.Item(filterIndex).BracketClosing
            _applyFunction = query.FilterList.Item(filterIndex).ApplyFunction
            _action = query.FilterList.Item(filterIndex).Action
        End Sub

        Public Property Action() As Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION
            Get
                Return _action
            End Get
            Set(ByVal value As Agora.Engine.csDtoQuery.LS_QUERY_FILTER_ACTION)
                _action = value
            End Set
        End Property
        Public Property ApplyFunction() As Agora.Engine.csDtoQuery.LS_QUERY_FILTER_FUNCTION
            Get
                Return _applyFunction
            End Get
            Set(ByVal value As Agora.Engine.csDtoQuery.LS_QUERY_FILTER_FUNCTION)
                _applyFunction = value
            End Set
        End Property
        Public Property BracketClosing() As Integer
            Get
                Return _bracketClosing
            End Get
            Set(ByVal value As Integer)
                _bracketClosing = value
            End Set
        End Property
        Public Property BracketOpening() As Integer
            Get
                Return _bracketOpening
            End Get
            Set(ByVal value As Integer)
                _bracketOpening = value
            End Set
        End Property
        Public Property Category() As FilterItemStyle
            Get
                Return _category
            End Get
            Set(ByVal value As FilterItemStyle)
                _category = value
            End Set
        End Property
        Public Property CodePath() As String
            Get
                Return _codePath
            End Get
            Set(ByVal value As String)
                _codePath = value
            End Set
        End Property
        Public Property Comments() As String
            Get
                Return _comments
            End Get
            Set(ByVal value As String)
                _comments = value
            End Set
        End Property
        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property
        Public Property FieldItem() As csDtoFieldItem
            Get
                Return _fieldItem
            End Get
            Set(ByVal value As csDtoFieldItem)
                _fieldItem = value
            End Set
        End Property
        Public Property Value() As String()
            Get
                Return _value
            End Get
            Set(ByVal value As String())
                _value = value
            End Set
        End Property
        Public Property Icon() As System.Drawing.Icon
            Get
                Return _icon
            End Get
            Set(ByVal value As System.Drawing.Icon)
                _icon = value
            End Set
        End Property
        ''' <summary>
        ''' Slot by slot, True wherever a reference object is assigned for that value, whatever its
        ''' name.
        ''' </summary>
        Public ReadOnly Property IsReference() As Boolean()
            Get
                ' Return flag for whether value is a reference to a lookup or to another filed item
                Return {(_reference(0) Is Nothing) = False, (_reference(1) Is Nothing) = False}
            End Get
        End Property

        ''' <summary>
        ''' Like IsReference, except that a reference whose Name starts with an apostrophe counts as
        ''' False. For example, references named "Region" and "'2020" give {True, False}.
        ''' </summary>
        Public ReadOnly Property IsReferenceWithoutValueIndicator() As Boolean()
            Get
                ' Return flag for whether a value is a reference to a lookup or another filed item
                ' Make sure those with "'" prefix (value reference) is excluded
                Dim ReturnValue(1) As Boolean

                ReturnValue(0) = False : ReturnValue(1) = False

                If _reference(0) Is Nothing = False Then
                    If _reference(0).Name.StartsWith("'") = False Then
                        ReturnValue(0) = True
                    End If
                End If
                If _reference(1) Is Nothing = False Then
                    If _reference(1).Name.StartsWith("'") = False Then
                        ReturnValue(1) = True
                    End If
                End If

                Return ReturnValue

            End Get
        End Property
        Public Property IsSingleValueField() As Boolean
            Get
                Return _isSingleValue
            End Get
            Set(ByVal value As Boolean)
                _isSingleValue = value
            End Set
        End Property
        ''' <summary>
        ''' The setter writes the same field as IsSingleValueField. The getter overrides it by
        ''' action: member and range-in selections honour the field setting, the exclude and range
        ''' actions always give False, top members always gives True, and any other action falls
        ''' back to the field setting.
        ''' </summary>
        Public Property IsSingleValue() As Boolean
            Get
                ' Infer from action
                Select Case _action
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.SELECTMEMBERS, _
                         csDtoQuery.LS_QUERY_FILTER_ACTION.SELECTMEMBERSTEMP, _
                         csDtoQuery.LS_QUERY_FILTER_ACTION.SELECTRANGESIN
                        ' Honour setting for field specific condition (whether single value is allowed)
                        Return _isSingleValue
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.EXCLUDEMEMBERS, _
                         csDtoQuery.LS_QUERY_FILTER_ACTION.EXCLUDEMEMBERSTEMP, _
                         csDtoQuery.LS_QUERY_FILTER_ACTION.EXCLUDERANGESIN, _
                         csDtoQuery.LS_QUERY_FILTER_ACTION.SELECTRANGE, _
                         csDtoQuery.LS_QUERY_FILTER_ACTION.EXCLUDERANGE, _
                         csDtoQuery.LS_QUERY_FILTER_ACTION.SELECTDATERANGE, _
                         csDtoQuery.LS_QUERY_FILTER_ACTION.EXCLUDEDATERANGE
                        Return False
                    Case csDtoQuery.LS_QUERY_FILTER_ACTION.SELECTTOPMEMBERS
                        ' You can only select a single top x%/n value 
                        Return True
                    Case Else
                        Return _isSingleValue
                End Select
            End Get
            Set(ByVal value As Boolean)
                _isSingleValue = value
            End Set
        End Property
        Public Property Locked() As Boolean
            Get
                Return _locked
            End Get
            Set(ByVal value As Boolean)
                _locked = value
            End Set
        End Property
        Public Property MultipleNumber() As Integer
            Get
                Return _multipleNumber
            End Get
            Set(ByVal value As Integer)
                _multipleNumber = value
            End Set
        End Property
        Public Property Reference() As CommonUIReference()
            Get
                Return _reference
            End Get
            Set(ByVal value As CommonUIReference())
                _reference = value
            End Set
        End Property
        ''' <summary>
        ''' Every read first recomputes the resolved values from Value and Reference. A value stored
        ''' through the setter therefore survives a read only where ResolveValues leaves a slot
        ''' untouched: slot 0 of a Table item whose second raw value is empty.
        ''' </summary>
        Public Property ResolvedValue() As String()
            Get
                ResolveValues()
                Return _resolvedValue
            End Get
            Set(ByVal value As String())
                ' Stores a copy of the array made with Clone, so later changes to the caller's
                ' array do not reach this item.
                _resolvedValue = CType(value.Clone, String())
            End Set
        End Property

        ''' <summary>
        ''' Appends " #n" when the multiple number is not 1, so repeated filters on one field can be
        ''' told apart. Description "Region" with MultipleNumber 2 gives "Region #2"; with 1 it
        ''' gives just "Region".
        ''' </summary>
        Public ReadOnly Property DisplayName() As String
            Get
                If _multipleNumber = 1 Then
                    Return _description
                Else
                    Return _description & " #" & _multipleNumber.ToString
                End If
            End Get
        End Property

        ''' <summary>
        ''' Refreshes the resolved values, then returns a single text. It gives the first value
        ''' alone when IsSingleValue holds, when both values are equal, or when the second value is
        ''' empty. Otherwise it joins both with "..". Examples: "1" and "10" give "1..10", "5" and
        ''' "5" give "5", and "A" and "" give "A". Two empty values give "".
        ''' </summary>
        Public Function GetResolvedValue() As String
            ' Return resolved value in a user friendly format as a string
            '
            ' Note: Value item 2 is for range values
            '       You can only select a single top x% / top N value
            ResolveValues()

            If IsSingleValue Then
                Return _resolvedValue(0)
            Else
                If _resolvedValue(0) = _resolvedValue(1) Then
                    ' If both values match return single value only (e.g., "select date range = today" like behaviour)
                    Return _resolvedValue(0)
                Else
                    If _resolvedValue(1) = "" Then
                        Return _resolvedValue(0)
                    Else
                        ' Data series of items
                        Return _resolvedValue(0) & ".." & _resolvedValue(1)
                    End If
                End If
            End If
        End Function

        ''' <summary>
        ''' Fills _resolvedValue from the raw values. Table items take their own path. Every other
        ''' category resolves each slot separately, so one filter may combine a typed first value
        ''' with a referenced second one.
        ''' </summary>
        Private Sub ResolveValues()
            If _category = FilterItemStyle.Table Then
                ' Specialised for needs of table filtering
                If _value(1) <> "" Then
                    ' The first display value is the trimmed second slash-separated part of the
                    ' second raw value: "T01 / Sales" gives "Sales". The second raw value must
                    ' contain a slash for index 1 of the split to exist. When that value is empty,
                    ' slot 0 keeps whatever it held before.
                    _resolvedValue(0) = Trim(_value(1).Split("/"c)(1))
                End If

                ' Clear second value
                _resolvedValue(1) = ""
            Else
                ' Normal
                ' Values (resolve lookups)
                For valueIndex As Integer = 0 To 1
                    ' With no reference the raw value is shown as typed; a reference replaces it
                    ' with the text of the reference's Value.
                    If _reference(valueIndex) Is Nothing Then
                        _resolvedValue(valueIndex) = _value(valueIndex)
                    Else
                        ' Lookup Name 
                        _resolvedValue(valueIndex) = CStr(_reference(valueIndex).Value)
                    End If
                Next
            End If
        End Sub


        ' Return unique code to quickly query if element exists
        ' This code is unique 
        Public Function GetUniqueCode() As String
            ' Joins the code path and multiple number with "{#}", so path "A.B" with number 2
            ' gives "A.B{#}2". Two items share a code only when both parts match.
            Return GetUniqueCode(_codePath, _multipleNumber)
        End Function
        ''' <summary>
        ''' Shared so callers can build the key for a path and number without creating an item; it
        ''' produces exactly what the instance overload does.
        ''' </summary>
        Public Shared Function GetUniqueCode(ByVal codePath As String, ByVal multipleNumber As Integer) As String
            Return codePath & "{#}" & multipleNumber.ToString
        End Function
    End Class

    ' Sort item class
    Private Class qdSortItem
        ''' <summary>
        ''' Sort position and direction for one output column. Index 0, the default, is also what
        ''' ResolveSort leaves for any text that is not a positive integer. Mode defaults to
        ''' ascending.
        ''' </summary>
        Private _index As Integer
        Private _mode As Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT = Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT.SORT_ASC

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Copies index and mode from a grid sort value; GetSortData in qdOutputItem does the
        ''' reverse conversion.
        ''' </summary>
        Public Sub New(ByVal sort As Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortValue)
            _index = sort.Index
            _mode = sort.Mode
        End Sub

        Public Property Index() As Integer
            Get
                Return _index
            End Get
            Set(ByVal value As Integer)
                _index = value
            End Set
        End Property
        Public Property Mode() As Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT
            Get
                Return _mode
            End Get
            Set(ByVal value As Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT)
                _mode = value
            End Set
        End Property
    End Class

    ' Output item
    Private Class qdOutputItem
        Implements System.IComparable(Of qdOutputItem)

        ''' <summary>
        ''' Row model for one output column. _sort is created along with the item, so Sort is not
        ''' Nothing unless a caller sets it. _fieldItem and _scaling start as Nothing until
        ''' assigned.
        ''' </summary>
        Private _extractType As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE
        Private _description As String = ""
        Private _codePath As String = ""
        Private _comment As String = ""
        Private _displayName As String = ""
        Private _sort As New qdSortItem
        Private _reverseSign As Boolean
        Private _numberFormat As String = ""
        Private _segmentOffset As Short = 0
        Private _segmentLength As Short = 0
        Private _applyFunction As csDtoQuery.LS_QUERY_OUTPUT_FUNCTION = 0
        Private _tag As String = ""
        Private _icon As System.Drawing.Icon
        Private _fieldItem As csDtoFieldItem
        Private _scaling As String
        ''' <summary>
        ''' Maps text keys to the extract types offered for this output; it stays Nothing until a
        ''' caller supplies a dictionary.
        ''' </summary>
        Private _availableExtractTypes As Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)

        Public Sub New()
        End Sub

        Public Property AvailableExtractTypes As Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)
            Get
                Return _availableExtractTypes
            End Get
            Set(value As Dictionary(Of String, csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE))
                _availableExtractTypes = value
            End Set
        End Property

        Public Property ExtractType() As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE
            Get
                Return _extractType
            End Get
            Set(ByVal value As csAlchemyConstants.LS_ALCHEMY_EXTRACT_MODE)
                _extractType = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return _description
            End Get
            Set(ByVal value As String)
                _description = value
            End Set
        End Property
        Public Property CodePath() As String
            Get
                Return _codePath
            End Get
            Set(ByVal value As String)
                _codePath = value
            End Set
        End Property
        Public Property Comment() As String
            Get
                Return _comment
            End Get
            Set(ByVal value As String)
                _comment = value
            End Set
        End Property
        Public Property DisplayName() As String
            Get
                Return _displayName
            End Get
            Set(ByVal value As String)
                _displayName = value
            End Set
        End Property
        Public Property FieldItem() As csDtoFieldItem
            Get
                Return _fieldItem
            End Get
            Set(ByVal value As csDtoFieldItem)
                _fieldItem = value
            End Set
        End Property
        Public Property Icon() As System.Drawing.Icon
            Get
                Return _icon
            End Get
            Set(ByVal value As System.Drawing.Icon)
                _icon = value
            End Set
        End Property
        Public Property Scaling() As String
            Get
                Return _scaling
            End Get
            Set(ByVal value As String)
                _scaling = value
            End Set
        End Property
        Public Property Tag() As String
            Get
                Return _tag
            End Get
            Set(ByVal value As String)
                _tag = value
            End Set
        End Property

        Public Property ApplyFunction() As Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_FUNCTION
            Get
                Return _applyFunction
            End Get
            Set(ByVal value As Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_FUNCTION)
                _applyFunction = value
            End Set
        End Property
        Public Property SegmentLength() As Short
            Get
                Return _segmentLength
            End Get
            Set(ByVal value As Short)
                _segmentLength = value
            End Set
        End Property
        Public Property SegmentOffset() As Short
            Get
                Return _segmentOffset
            End Get
            Set(ByVal value As Short)
                _segmentOffset = value
            End Set
        End Property
        Public Property NumberFormat() As String
            Get
                Return _numberFormat
            End Get
            Set(ByVal value As String)
                _numberFormat = value
            End Set
        End Property
        Public Property ReverseSign() As Boolean
            Get
                Return _reverseSign
            End Get
            Set(ByVal value As Boolean)
                _reverseSign = value
            End Set
        End Property
        Public Property Sort() As qdSortItem
            Get
                Return _sort
            End Get
            Set(ByVal value As qdSortItem)
                _sort = value
            End Set
        End Property


        ''' <summary>
        ''' Builds a new grid sort value from the current sort index and mode on each call, so
        ''' changes to the returned object do not alter this item.
        ''' </summary>
        Public Function GetSortData() As Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortValue
            Return New Common.UI.Controls.CommonDataGridViewMain.CommonDataGridViewSortValue(_sort.Index, _sort.Mode)
        End Function

        ''' <summary>
        ''' Parses sort text into a new qdSortItem and leaves this item's own Sort unchanged. Text
        ''' wrapped in parentheses means descending, and the brackets are removed. What remains must
        ''' parse as an integer above zero to be kept. Examples: "3" gives index 3 ascending and
        ''' "(3)" gives index 3 descending. "0", "-2", "()" and "x" all give index 0 ascending.
        ''' </summary>
        Public Function ResolveSort(ByVal value As String) As qdSortItem
            Dim ReturnValue As New qdSortItem
            Dim m As Integer
            Dim s As Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT

            ' Default is ascending
            s = Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT.SORT_ASC

            ' Parenthesis are tolerated
            Try
                ' "And" evaluates both character lookups. Empty or Nothing text makes them throw;
                ' the exception is swallowed here, and the parse below then fails, giving the
                ' default item.
                If CStr(value(0)) = "(" And CStr(value(value.Length - 1)) = ")" Then
                    s = Agora.Engine.csDtoQuery.LS_QUERY_OUTPUT_SORT.SORT_DESC
                    value = value.Substring(1, value.Length - 2)
                End If
            Catch
                ' Cannot be - ignored
            End Try

            ' Enforce that the value is a positive integer value
            If Integer.TryParse(value, m) Then
                ' When the number is not positive, the descending flag found above is dropped
                ' along with it, and the new item keeps its defaults.
                If m > 0 Then
                    ReturnValue.Index = m
                    ReturnValue.Mode = s
                End If
            End If

            Return ReturnValue
        End Function

        ''' <summary>
        ''' Orders items by sort index alone, ascending, so a sort by this comparison puts index 0
        ''' items first, then 1, 2 and so on. Equal indices compare as 0, which leaves their
        ''' relative order undefined.
        ''' </summary>
        Public Function CompareTo(ByVal other As qdOutputItem) As Integer Implements System.IComparable(Of qdOutputItem).CompareTo
            ' Compare by sort order only (note that may be null)
            If _sort.Index = other.Sort.Index Then
                Return 0
            Else
                If _sort.Index < other.Sort.Index Then
                    Return -1
                Else
                    Return 1
                End If
            End If
        End Function
    End Class

    ' Drag and drop source / destination
    Private Enum DragDropSource As Integer
        ''' <summary>
        ''' Names the three panes a drag can start in or end on; qdDragDropItem holds one of these
        ''' for each end.
        ''' </summary>
        Selection = 0
        Filter = 1
        Output = 2
    End Enum

    ' Filter item styles
    Private Enum FilterItemStyle As Integer
        ''' <summary>
        ''' Category of a filter row. The query constructor sets Normal, items built any other way
        ''' start as None, and Table sends ResolveValues down its slash-splitting path.
        ''' </summary>
        None = 0
        QueryMode = 1
        Product = 2
        Superfield = 3
        Table = 4
        TableModifier = 5
        Mandatory = 6
        Normal = 7
    End Enum

    ' Filter window columns
    Private Enum FilterWindowColumnIndex As Integer
        ''' <summary>
        ''' Zero-based positions of the filter grid columns from left to right; each value must
        ''' match the column order of the grid it indexes.
        ''' </summary>
        Icon = 0
        Description = 1
        Value1 = 2
        Value2 = 3
        Lookup = 4
        Resolved = 5
    End Enum

    ' Output window columns
    Private Enum OutputWindowColumnIndex As Integer
        ''' <summary>
        ''' Zero-based positions of the output grid columns; each value must stay unique and match
        ''' that grid's column order.
        ''' </summary>
        Icon = 0
        Description = 1
        ExtractionType = 2
        Sort = 3
        NumberFormat = 4
        ReverseSign = 5
        Scaling = 6
        DisplayName = 7
    End Enum

#End Region

End Class
