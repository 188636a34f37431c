Option Explicit On
Option Strict On
Imports Agora.Shared
Namespace Agora.WS.Fenteno
    ''' <summary>
    ''' Carries one filter condition as plain read/write properties with no logic of its own.
    ''' XmlSerializer maps each public read/write property to a child element named after the
    ''' property, inside the namespace set by XmlType, while Serializable lets binary formatters
    ''' copy the private fields directly. The implicit parameterless constructor has to stay,
    ''' because XmlSerializer creates instances through it when reading. DebuggerStepThrough makes
    ''' the debugger step over these accessors instead of into them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoQueryFilterItem
        Inherits Object

        ''' <summary>
        ''' Stays Nothing until set. XmlSerializer leaves out the element for a Nothing string, so
        ''' after a round trip a missing element and a Nothing value look the same. An empty string,
        ''' by contrast, is written as an empty element and read back as an empty string.
        ''' </summary>
        Private codePathField As String

        ''' <summary>
        ''' An array, so one filter item can carry several values. Nothing is the default, and code
        ''' that loops over Value with For Each must check for Nothing first or it raises
        ''' NullReferenceException.
        ''' </summary>
        Private valueField() As String

        ''' <summary>
        ''' Enum fields start at the underlying value 0. XmlSerializer writes an enum by member
        ''' name, so if the stored number matches no defined member, serialization fails with an
        ''' InvalidOperationException rather than writing the number.
        ''' </summary>
        Private actionField As LS_QUERY_FILTER_ACTION

        ''' <summary>
        ''' The same enum rule as for Action applies here. The two enum types differ, so under
        ''' Option Strict On a value of one cannot be assigned to the other without an explicit
        ''' conversion.
        ''' </summary>
        Private applyFunctionField As LS_QUERY_FILTER_FUNCTION

        ''' <summary>
        ''' Short fields default to 0 and, being value types, are always written by XmlSerializer. A
        ''' reader therefore cannot tell an unset BracketOpening from an explicit 0, and nothing
        ''' here checks openings against closings across several items.
        ''' </summary>
        Private bracketOpeningField As Short

        Private bracketClosingField As Short

        ''' <summary>
        ''' Index is stored as given. Nothing ties it to the item's position in any array or checks
        ''' it for duplicates among sibling items.
        ''' </summary>
        Private indexField As Short

        ''' <summary>
        ''' The property name becomes the XML element name, so renaming CodePath or any other public
        ''' property here changes the wire format, and the other side will no longer fill it.
        ''' Renaming a private field instead affects only binary-serialized data, which is keyed by
        ''' field name.
        ''' </summary>
        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set(value As String)
                ' Stores the string reference unchanged, with no trimming, case folding or
                ' validation, so any path format is up to the code that builds and reads it.
                Me.codePathField = value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the array itself rather than a read-only view, so callers can both replace the
        ''' whole array and edit its elements.
        ''' </summary>
        Public Property Value() As String()
            Get
                ' Returns the stored array, not a copy, so a caller that writes Value(0) = "x"
                ' changes this object's data as well.
                Return Me.valueField
            End Get
            Set(value As String())
                ' Keeps the caller's array reference, so later changes the caller makes to that
                ' array show through here. XmlSerializer relies on this setter when reading: it
                ' builds a fresh array and assigns it, so the property must stay read/write.
                Me.valueField = value
            End Set
        End Property

        ''' <summary>
        ''' A new item's Action is the enum member with value 0 until something assigns it.
        ''' </summary>
        Public Property Action() As LS_QUERY_FILTER_ACTION
            Get
                Return Me.actionField
            End Get
            Set(value As LS_QUERY_FILTER_ACTION)
                Me.actionField = value
            End Set
        End Property

        Public Property ApplyFunction() As LS_QUERY_FILTER_FUNCTION
            Get
                Return Me.applyFunctionField
            End Get
            Set(value As LS_QUERY_FILTER_FUNCTION)
                Me.applyFunctionField = value
            End Set
        End Property

        Public Property BracketOpening() As Short
            Get
                Return Me.bracketOpeningField
            End Get
            Set(value As Short)
                Me.bracketOpeningField = value
            End Set
        End Property

        Public Property BracketClosing() As Short
            Get
                Return Me.bracketClosingField
            End Get
            Set(value As Short)
                Me.bracketClosingField = value
            End Set
        End Property

        ''' <summary>
        ''' Index, BracketOpening and BracketClosing all accept negative values, because Short is
        ''' signed and no setter checks the range.
        ''' </summary>
        Public Property Index() As Short
            Get
                Return Me.indexField
            End Get
            Set(value As Short)
                Me.indexField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes the output side of a query in three parts: a UseFormats flag, an optional Totals
    ''' object and an array of output items. On a freshly created instance, Totals and Item are both
    ''' Nothing and neither is created on demand, so callers build and assign them before use.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoQueryOuputList
        Inherits Object

        ''' <summary>
        ''' Boolean defaults to False and is always written on serialization, even when it was never
        ''' set.
        ''' </summary>
        Private useFormatsField As Boolean

        ''' <summary>
        ''' Refers to a separate totals object. Reading Totals.ShowGrandTotal on a new instance
        ''' raises NullReferenceException until a csDtoQueryOutputTotalsList has been assigned.
        ''' While Totals is Nothing, XmlSerializer simply omits the Totals element.
        ''' </summary>
        Private totalsField As csDtoQueryOutputTotalsList

        ''' <summary>
        ''' Holds the output items in array order. Nothing here sorts them by SortIndex or Index, so
        ''' the order is whatever the caller assigned.
        ''' </summary>
        Private itemField() As csDtoQueryOutputItem

        Public Property UseFormats() As Boolean
            Get
                Return Me.useFormatsField
            End Get
            Set(value As Boolean)
                Me.useFormatsField = value
            End Set
        End Property

        ''' <summary>
        ''' Assigning Nothing detaches the totals. Because the getter returns the stored reference,
        ''' edits made through Totals change the same object that any other holder of that reference
        ''' sees.
        ''' </summary>
        Public Property Totals() As csDtoQueryOutputTotalsList
            Get
                Return Me.totalsField
            End Get
            Set(value As csDtoQueryOutputTotalsList)
                Me.totalsField = value
            End Set
        End Property

        ''' <summary>
        ''' Named Item but not marked Default, so it must be used by name. For example, list.Item(0)
        ''' indexes the returned array, while list(0) does not compile.
        ''' </summary>
        Public Property Item() As csDtoQueryOutputItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoQueryOutputItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Groups subtotal definitions with a ShowGrandTotal switch. The switch and the array are
    ''' independent, so ShowGrandTotal can be True while Item is Nothing, or the reverse.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoQueryOutputTotalsList
        Inherits Object

        Private showGrandTotalField As Boolean

        ''' <summary>
        ''' Nothing until assigned. An empty array of length 0 and Nothing both hold no subtotals,
        ''' but XmlSerializer writes an empty wrapper element for the first and nothing at all for
        ''' the second.
        ''' </summary>
        Private itemField() As csDtoQueryOutputSubTotals

        ''' <summary>
        ''' ShowGrandTotal is only a stored flag; no total is computed anywhere in this class.
        ''' </summary>
        Public Property ShowGrandTotal() As Boolean
            Get
                Return Me.showGrandTotalField
            End Get
            Set(value As Boolean)
                Me.showGrandTotalField = value
            End Set
        End Property

        Public Property Item() As csDtoQueryOutputSubTotals()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoQueryOutputSubTotals())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Wraps a single Short array. The values are stored as given, with no check against the Index
    ''' of any csDtoQueryOutputItem or against the length of any array.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoQueryOutputSubTotals
        Inherits Object

        ''' <summary>
        ''' Each entry is a Short, limited to -32768 through 32767. Converting an Integer such as
        ''' 40000 with CShort raises OverflowException before the value can reach this array, and
        ''' Option Strict On rejects the implicit conversion at compile time.
        ''' </summary>
        Private outputIndexField() As Short

        Public Property OutputIndex() As Short()
            Get
                Return Me.outputIndexField
            End Get
            Set(value As Short())
                Me.outputIndexField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes one output item through fifteen independent properties. None of them depends on
    ''' another in code, so, for example, setting SegmentLength without SegmentOffset is accepted as
    ''' is.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoQueryOutputItem
        Inherits Object

        Private codePathField As String

        Private extractTypeField As LS_QUERY_OUTPUT_EXTRACT_TYPE

        ''' <summary>
        ''' ReverseSign is only a stored flag; no value is negated in this class.
        ''' </summary>
        Private reverseSignField As Boolean

        Private sortModeField As LS_QUERY_OUTPUT_SORT

        ''' <summary>
        ''' SortIndex and SortMode are separate fields. Nothing enforces any pairing between them or
        ''' keeps SortIndex values unique across items.
        ''' </summary>
        Private sortIndexField As Short

        ''' <summary>
        ''' Format is held as an opaque string; no pattern in it is parsed or checked here.
        ''' </summary>
        Private formatField As String

        ''' <summary>
        ''' Offset and length are both Short, default to 0 and are always serialized. No check keeps
        ''' them non-negative or relates one to the other.
        ''' </summary>
        Private segmentOffsetField As Short

        Private segmentLengthField As Short

        Private applyFunctionField As LS_QUERY_OUTPUT_FUNCTION

        ''' <summary>
        ''' Backing field for the Alaise property, spelled the same way; see that property for why
        ''' the spelling matters.
        ''' </summary>
        Private alaiseField As String

        Private commentField As String

        Private tagField As String

        ''' <summary>
        ''' The two scaling settings are held as strings, not numbers, so any numeric parsing and
        ''' its culture rules happen in the code that reads them. The DTO accepts any text,
        ''' including an empty string.
        ''' </summary>
        Private scalingInsideAggregationsField As String

        Private scalingOutsideAggregationsField As String

        Private indexField As Short

        ''' <summary>
        ''' Follows the same rules as CodePath on the filter item: stored unchanged, and omitted
        ''' from the XML when Nothing.
        ''' </summary>
        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set(value As String)
                Me.codePathField = value
            End Set
        End Property

        ''' <summary>
        ''' ExtractType, SortMode and ApplyFunction use three different enum types, and each starts
        ''' at its member with value 0.
        ''' </summary>
        Public Property ExtractType() As LS_QUERY_OUTPUT_EXTRACT_TYPE
            Get
                Return Me.extractTypeField
            End Get
            Set(value As LS_QUERY_OUTPUT_EXTRACT_TYPE)
                Me.extractTypeField = value
            End Set
        End Property

        Public Property ReverseSign() As Boolean
            Get
                Return Me.reverseSignField
            End Get
            Set(value As Boolean)
                Me.reverseSignField = value
            End Set
        End Property

        Public Property SortMode() As LS_QUERY_OUTPUT_SORT
            Get
                Return Me.sortModeField
            End Get
            Set(value As LS_QUERY_OUTPUT_SORT)
                Me.sortModeField = value
            End Set
        End Property

        Public Property SortIndex() As Short
            Get
                Return Me.sortIndexField
            End Get
            Set(value As Short)
                Me.sortIndexField = value
            End Set
        End Property

        Public Property Format() As String
            Get
                Return Me.formatField
            End Get
            Set(value As String)
                Me.formatField = value
            End Set
        End Property

        Public Property SegmentOffset() As Short
            Get
                Return Me.segmentOffsetField
            End Get
            Set(value As Short)
                Me.segmentOffsetField = value
            End Set
        End Property

        Public Property SegmentLength() As Short
            Get
                Return Me.segmentLengthField
            End Get
            Set(value As Short)
                Me.segmentLengthField = value
            End Set
        End Property

        Public Property ApplyFunction() As LS_QUERY_OUTPUT_FUNCTION
            Get
                Return Me.applyFunctionField
            End Get
            Set(value As LS_QUERY_OUTPUT_FUNCTION)
                Me.applyFunctionField = value
            End Set
        End Property

        ''' <summary>
        ''' The wire element is named Alaise, exactly as the property is spelled. Changing the
        ''' spelling would change the XML element name, and values exchanged with the other side
        ''' would no longer be read.
        ''' </summary>
        Public Property Alaise() As String
            Get
                Return Me.alaiseField
            End Get
            Set(value As String)
                Me.alaiseField = value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set(value As String)
                Me.commentField = value
            End Set
        End Property

        Public Property Tag() As String
            Get
                Return Me.tagField
            End Get
            Set(value As String)
                Me.tagField = value
            End Set
        End Property

        ''' <summary>
        ''' Text such as "1000" stays text here; the DTO never converts it to a number.
        ''' </summary>
        Public Property ScalingInsideAggregations() As String
            Get
                Return Me.scalingInsideAggregationsField
            End Get
            Set(value As String)
                Me.scalingInsideAggregationsField = value
            End Set
        End Property

        Public Property ScalingOutsideAggregations() As String
            Get
                Return Me.scalingOutsideAggregationsField
            End Get
            Set(value As String)
                Me.scalingOutsideAggregationsField = value
            End Set
        End Property

        Public Property Index() As Short
            Get
                Return Me.indexField
            End Get
            Set(value As Short)
                Me.indexField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A single array wrapper for hierarchy items; the array is Nothing until assigned.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeHierarchyList
        Inherits Object

        Private itemField() As csDtoTreeHierarchyItem

        Public Property Item() As csDtoTreeHierarchyItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoTreeHierarchyItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes one hierarchy node as a flat record. NodeID and ParentID are plain integers, so
    ''' any tree has to be built by the caller, and nothing here detects duplicate IDs, a ParentID
    ''' that matches no NodeID, or cycles.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeHierarchyItem
        Inherits Object

        Private categoryField As Integer

        ''' <summary>
        ''' Integer fields default to 0 and are always serialized, so a node left unset reports
        ''' NodeID 0 and ParentID 0.
        ''' </summary>
        Private nodeIDField As Integer

        Private parentIDField As Integer

        ''' <summary>
        ''' NodeType and NodeSubType are raw Short codes rather than enums, and no set of allowed
        ''' values is enforced here.
        ''' </summary>
        Private nodeTypeField As Short

        Private nodeSubTypeField As Short

        Private codeField As String

        Private titleField As String

        Private commentsField As String

        Private link1IDField As Integer

        Private link2IDField As Integer

        Private otherField As Integer

        Private modifiedByField As String

        ''' <summary>
        ''' Date defaults to Date.MinValue and, being a value type, is always written by
        ''' XmlSerializer. An untouched Modified therefore travels as that minimum value rather than
        ''' being omitted.
        ''' </summary>
        Private modifiedField As Date

        ''' <summary>
        ''' Locked is a Short here but a Boolean in csDtoDictionaryItem. Under Option Strict On,
        ''' moving a value between them needs an explicit conversion, and CShort(True) yields -1,
        ''' not 1, while CBool of any nonzero Short yields True.
        ''' </summary>
        Private lockedField As Short

        ''' <summary>
        ''' Held as an ordinary String and serialized like every other string property whenever it
        ''' is not Nothing.
        ''' </summary>
        Private passwordField As String

        Private other2Field As Integer

        ''' <summary>
        ''' Only a stored flag; no checksum is computed or compared in this class.
        ''' </summary>
        Private invalidCRCField As Boolean

        Public Property Category() As Integer
            Get
                Return Me.categoryField
            End Get
            Set(value As Integer)
                Me.categoryField = value
            End Set
        End Property

        ''' <summary>
        ''' Integer covers -2147483648 to 2147483647. XML text outside that range fails
        ''' deserialization with an InvalidOperationException.
        ''' </summary>
        Public Property NodeID() As Integer
            Get
                Return Me.nodeIDField
            End Get
            Set(value As Integer)
                Me.nodeIDField = value
            End Set
        End Property

        Public Property ParentID() As Integer
            Get
                Return Me.parentIDField
            End Get
            Set(value As Integer)
                Me.parentIDField = value
            End Set
        End Property

        Public Property NodeType() As Short
            Get
                Return Me.nodeTypeField
            End Get
            Set(value As Short)
                Me.nodeTypeField = value
            End Set
        End Property

        Public Property NodeSubType() As Short
            Get
                Return Me.nodeSubTypeField
            End Get
            Set(value As Short)
                Me.nodeSubTypeField = value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set(value As String)
                Me.codeField = value
            End Set
        End Property

        Public Property Title() As String
            Get
                Return Me.titleField
            End Get
            Set(value As String)
                Me.titleField = value
            End Set
        End Property

        Public Property Comments() As String
            Get
                Return Me.commentsField
            End Get
            Set(value As String)
                Me.commentsField = value
            End Set
        End Property

        Public Property Link1ID() As Integer
            Get
                Return Me.link1IDField
            End Get
            Set(value As Integer)
                Me.link1IDField = value
            End Set
        End Property

        Public Property Link2ID() As Integer
            Get
                Return Me.link2IDField
            End Get
            Set(value As Integer)
                Me.link2IDField = value
            End Set
        End Property

        Public Property Other() As Integer
            Get
                Return Me.otherField
            End Get
            Set(value As Integer)
                Me.otherField = value
            End Set
        End Property

        Public Property ModifiedBy() As String
            Get
                Return Me.modifiedByField
            End Get
            Set(value As String)
                Me.modifiedByField = value
            End Set
        End Property

        Public Property Modified() As Date
            Get
                Return Me.modifiedField
            End Get
            Set(value As Date)
                Me.modifiedField = value
            End Set
        End Property

        Public Property Locked() As Short
            Get
                Return Me.lockedField
            End Get
            Set(value As Short)
                Me.lockedField = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set(value As String)
                Me.passwordField = value
            End Set
        End Property

        Public Property Other2() As Integer
            Get
                Return Me.other2Field
            End Get
            Set(value As Integer)
                Me.other2Field = value
            End Set
        End Property

        Public Property InvalidCRC() As Boolean
            Get
                Return Me.invalidCRCField
            End Get
            Set(value As Boolean)
                Me.invalidCRCField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes one dictionary entry with audit fields and a multi-value Description array.
    ''' Created and Updated are independent Date values, and nothing keeps Updated at or after
    ''' Created.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoDictionaryItem
        Inherits Object

        Private codeField As String

        Private commentField As String

        Private createdByField As String

        Private updatedByField As String

        ''' <summary>
        ''' Both dates default to Date.MinValue and are always written, so a consumer cannot tell a
        ''' never-set date from a real one without its own convention.
        ''' </summary>
        Private createdField As Date

        Private updatedField As Date

        Private lockedField As Boolean

        ''' <summary>
        ''' An array of strings rather than a single text. This class defines neither its length nor
        ''' what each position holds.
        ''' </summary>
        Private descriptionField() As String

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set(value As String)
                Me.codeField = value
            End Set
        End Property

        Public Property Comment() As String
            Get
                Return Me.commentField
            End Get
            Set(value As String)
                Me.commentField = value
            End Set
        End Property

        Public Property CreatedBy() As String
            Get
                Return Me.createdByField
            End Get
            Set(value As String)
                Me.createdByField = value
            End Set
        End Property

        Public Property UpdatedBy() As String
            Get
                Return Me.updatedByField
            End Get
            Set(value As String)
                Me.updatedByField = value
            End Set
        End Property

        Public Property Created() As Date
            Get
                Return Me.createdField
            End Get
            Set(value As Date)
                Me.createdField = value
            End Set
        End Property

        Public Property Updated() As Date
            Get
                Return Me.updatedField
            End Get
            Set(value As Date)
                Me.updatedField = value
            End Set
        End Property

        Public Property Locked() As Boolean
            Get
                Return Me.lockedField
            End Get
            Set(value As Boolean)
                Me.lockedField = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the stored array, so assigning Description(0) writes directly into this entry.
        ''' </summary>
        Public Property Description() As String()
            Get
                Return Me.descriptionField
            End Get
            Set(value As String())
                Me.descriptionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Array wrapper for dictionary entries. No lookup by Code is provided, so finding an entry
    ''' means scanning Item, and duplicate codes are not rejected.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoDictionaryList
        Inherits Object

        Private itemField() As csDtoDictionaryItem

        Public Property Item() As csDtoDictionaryItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoDictionaryItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Describes one language entry: an enum Id, display texts and font settings. All fields are
    ''' independent, and Index is not checked against the entry's position in
    ''' csDtoLanguageList.Item.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoLanguageItem
        Inherits Object

        Private indexField As Short

        ''' <summary>
        ''' Id uses the LS_LANGUAGE enum, so the enum rule applies: a number with no matching member
        ''' fails on XML serialization.
        ''' </summary>
        Private idField As LS_LANGUAGE

        Private descriptionField As String

        Private internalDescriptionField As String

        Private fontNameField As String

        Private fontNameFixedWidthField As String

        ''' <summary>
        ''' The alternatives array is Nothing by default, so a loop over it must guard against
        ''' Nothing.
        ''' </summary>
        Private fontNameAlternativesField() As String

        ''' <summary>
        ''' Stored as a raw Short; no mapping to any character-set type is done here.
        ''' </summary>
        Private fontCharSetField As Short

        ''' <summary>
        ''' Single holds about seven significant digits, so a value such as 0.1 is kept as the
        ''' nearest binary fraction, roughly 0.100000001. Compare it with a tolerance rather than
        ''' with =.
        ''' </summary>
        Private fontSizeMinField As Single

        ''' <summary>
        ''' Boolean flag that is False on a new instance and always serialized.
        ''' </summary>
        Private shortCutsAreInBracketsField As Boolean

        Public Property Index() As Short
            Get
                Return Me.indexField
            End Get
            Set(value As Short)
                Me.indexField = value
            End Set
        End Property

        Public Property Id() As LS_LANGUAGE
            Get
                Return Me.idField
            End Get
            Set(value As LS_LANGUAGE)
                Me.idField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property InternalDescription() As String
            Get
                Return Me.internalDescriptionField
            End Get
            Set(value As String)
                Me.internalDescriptionField = value
            End Set
        End Property

        Public Property FontName() As String
            Get
                Return Me.fontNameField
            End Get
            Set(value As String)
                Me.fontNameField = value
            End Set
        End Property

        Public Property FontNameFixedWidth() As String
            Get
                Return Me.fontNameFixedWidthField
            End Get
            Set(value As String)
                Me.fontNameFixedWidthField = value
            End Set
        End Property

        Public Property FontNameAlternatives() As String()
            Get
                Return Me.fontNameAlternativesField
            End Get
            Set(value As String())
                Me.fontNameAlternativesField = value
            End Set
        End Property

        Public Property FontCharSet() As Short
            Get
                Return Me.fontCharSetField
            End Get
            Set(value As Short)
                Me.fontCharSetField = value
            End Set
        End Property

        Public Property FontSizeMin() As Single
            Get
                Return Me.fontSizeMinField
            End Get
            Set(value As Single)
                Me.fontSizeMinField = value
            End Set
        End Property

        Public Property ShortCutsAreInBrackets() As Boolean
            Get
                Return Me.shortCutsAreInBracketsField
            End Get
            Set(value As Boolean)
                Me.shortCutsAreInBracketsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Pairs a default language Id with the array of language entries. Nothing checks that
    ''' IdDefault equals the Id of any entry. An unset IdDefault serializes as the enum member with
    ''' value 0, or fails if there is no such member.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoLanguageList
        Inherits Object

        Private idDefaultField As LS_LANGUAGE

        Private itemField() As csDtoLanguageItem

        Public Property IdDefault() As LS_LANGUAGE
            Get
                Return Me.idDefaultField
            End Get
            Set(value As LS_LANGUAGE)
                Me.idDefaultField = value
            End Set
        End Property

        ''' <summary>
        ''' Array order is the caller's; nothing here sorts the entries by Index or Id.
        ''' </summary>
        Public Property Item() As csDtoLanguageItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoLanguageItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Wraps one string so that parameters can travel as an array of elements. A Nothing Value is
    ''' omitted from the XML, which leaves an empty element for that parameter.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTranslationParms
        Inherits Object

        Private valueField As String

        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set(value As String)
                Me.valueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One translation entry: a code, its description, an optional parameter array and a shortcut
    ''' string. Parms holds csDtoTranslationParms objects rather than plain strings, so each array
    ''' slot must be given its own object before its Value is set.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTranslationItem
        Inherits Object

        Private codeField As String

        Private descriptionField As String

        ''' <summary>
        ''' A Nothing slot inside Parms is a separate case from Parms itself being Nothing, and code
        ''' walking the parameters has to handle both.
        ''' </summary>
        Private parmsField() As csDtoTranslationParms

        Private shortCutsField As String

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set(value As String)
                Me.codeField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property Parms() As csDtoTranslationParms()
            Get
                Return Me.parmsField
            End Get
            Set(value As csDtoTranslationParms())
                Me.parmsField = value
            End Set
        End Property

        Public Property ShortCuts() As String
            Get
                Return Me.shortCutsField
            End Get
            Set(value As String)
                Me.shortCutsField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Pairs a language Id with translation entries. csDtoTranslationItem has no language field, so
    ''' LangaugeId at list level is the only language marker for all of its entries.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTranslateList
        Inherits Object

        Private langaugeIdField As LS_LANGUAGE

        Private itemField() As csDtoTranslationItem

        ''' <summary>
        ''' The property name LangaugeId is used as the XML element name exactly as spelled, so its
        ''' spelling is part of the wire format and cannot change on one side alone.
        ''' </summary>
        Public Property LangaugeId() As LS_LANGUAGE
            Get
                Return Me.langaugeIdField
            End Get
            Set(value As LS_LANGUAGE)
                Me.langaugeIdField = value
            End Set
        End Property

        Public Property Item() As csDtoTranslationItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoTranslationItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Groups child items under a table code. Together with csDtoTreeRecursiveItem.Item it forms a
    ''' recursive chain of item, branch, items, branch and so on, which ends wherever an item's Item
    ''' is Nothing.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeRecursiveBranch
        Inherits Object

        Private tableCodeField As String

        Private itemField() As csDtoTreeRecursiveItem

        Public Property TableCode() As String
            Get
                Return Me.tableCodeField
            End Get
            Set(value As String)
                Me.tableCodeField = value
            End Set
        End Property

        Public Property Item() As csDtoTreeRecursiveItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoTreeRecursiveItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One node of the recursive tree. Its Item property points to a csDtoTreeRecursiveBranch that
    ''' may hold further nodes, so depth is limited only by the data. XmlSerializer walks the
    ''' structure recursively and throws InvalidOperationException if an object appears inside
    ''' itself, so the graph must stay a true tree.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeRecursiveItem
        Inherits Object

        Private codePathField As String

        Private descriptionField As String

        Private descriptionWithPathField As String

        Private categoryField As LS_TREE_NODE_CATEGORY

        Private isMeasureField As Boolean

        Private isSpecialField As Boolean

        Private isJoinField As Boolean

        Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE

        ''' <summary>
        ''' Nothing marks a leaf. A non-Nothing branch whose Item is Nothing or an empty array also
        ''' has no children, so a walker looking for leaves must test all three cases.
        ''' </summary>
        Private itemField As csDtoTreeRecursiveBranch

        ''' <summary>
        ''' Length is a Single, not an integer, so it can hold fractional values; it defaults to 0.
        ''' </summary>
        Private lengthField As Single

        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set(value As String)
                Me.codePathField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property DescriptionWithPath() As String
            Get
                Return Me.descriptionWithPathField
            End Get
            Set(value As String)
                Me.descriptionWithPathField = value
            End Set
        End Property

        Public Property Category() As LS_TREE_NODE_CATEGORY
            Get
                Return Me.categoryField
            End Get
            Set(value As LS_TREE_NODE_CATEGORY)
                Me.categoryField = value
            End Set
        End Property

        Public Property IsMeasure() As Boolean
            Get
                Return Me.isMeasureField
            End Get
            Set(value As Boolean)
                Me.isMeasureField = value
            End Set
        End Property

        Public Property IsSpecial() As Boolean
            Get
                Return Me.isSpecialField
            End Get
            Set(value As Boolean)
                Me.isSpecialField = value
            End Set
        End Property

        Public Property IsJoin() As Boolean
            Get
                Return Me.isJoinField
            End Get
            Set(value As Boolean)
                Me.isJoinField = value
            End Set
        End Property

        Public Property DataType() As LS_ALCHEMY_FIELD_VARTYPE
            Get
                Return Me.dataTypeField
            End Get
            Set(value As LS_ALCHEMY_FIELD_VARTYPE)
                Me.dataTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' Passes the branch reference straight through. One branch object assigned to two items is
        ''' shared by both and written twice by XmlSerializer, which does not track references.
        ''' </summary>
        Public Property Item() As csDtoTreeRecursiveBranch
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoTreeRecursiveBranch)
                Me.itemField = value
            End Set
        End Property

        Public Property Length() As Single
            Get
                Return Me.lengthField
            End Get
            Set(value As Single)
                Me.lengthField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Top of a recursive tree: table and product identification plus the root items, each of which
    ''' may nest further through csDtoTreeRecursiveItem.Item.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeRecursiveList
        Inherits Object

        Private productCodeField As String

        Private tableCodeField As String

        Private tableUserCodeField As String

        Private tableDescriptionField As String

        Private tableVisibleField As Boolean

        Private queryModeField As LS_QUERY_MODE

        ''' <summary>
        ''' DepthLimit and NodeCount are stored values only. Nothing here computes them from Item,
        ''' so they can disagree with the actual tree; for example, NodeCount may say 10 while there
        ''' are three root items and no branches.
        ''' </summary>
        Private depthLimitField As Short

        Private nodeCountField As Integer

        ''' <summary>
        ''' Root nodes of the tree; nested nodes hang off each item's Item branch.
        ''' </summary>
        Private itemField() As csDtoTreeRecursiveItem

        Public Property ProductCode() As String
            Get
                Return Me.productCodeField
            End Get
            Set(value As String)
                Me.productCodeField = value
            End Set
        End Property

        Public Property TableCode() As String
            Get
                Return Me.tableCodeField
            End Get
            Set(value As String)
                Me.tableCodeField = value
            End Set
        End Property

        Public Property TableUserCode() As String
            Get
                Return Me.tableUserCodeField
            End Get
            Set(value As String)
                Me.tableUserCodeField = value
            End Set
        End Property

        Public Property TableDescription() As String
            Get
                Return Me.tableDescriptionField
            End Get
            Set(value As String)
                Me.tableDescriptionField = value
            End Set
        End Property

        Public Property TableVisible() As Boolean
            Get
                Return Me.tableVisibleField
            End Get
            Set(value As Boolean)
                Me.tableVisibleField = value
            End Set
        End Property

        Public Property QueryMode() As LS_QUERY_MODE
            Get
                Return Me.queryModeField
            End Get
            Set(value As LS_QUERY_MODE)
                Me.queryModeField = value
            End Set
        End Property

        Public Property DepthLimit() As Short
            Get
                Return Me.depthLimitField
            End Get
            Set(value As Short)
                Me.depthLimitField = value
            End Set
        End Property

        Public Property NodeCount() As Integer
            Get
                Return Me.nodeCountField
            End Get
            Set(value As Integer)
                Me.nodeCountField = value
            End Set
        End Property

        Public Property Item() As csDtoTreeRecursiveItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoTreeRecursiveItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Three-string table description attached to a tree item. It is a separate type from
    ''' csDtoTreeListTableDetails even though the first three properties match, so values must be
    ''' copied between the two property by property.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeItemTableDetails
        Inherits Object

        Private codeField As String

        Private userCodeField As String

        Private descriptionField As String

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set(value As String)
                Me.codeField = value
            End Set
        End Property

        Public Property UserCode() As String
            Get
                Return Me.userCodeField
            End Get
            Set(value As String)
                Me.userCodeField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One node of a flat tree list. CodePath and CodePathParent are plain strings with no object
    ''' link between items, so any hierarchy has to be rebuilt by the caller from those strings, and
    ''' nothing here checks that a matching item exists.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeItem
        Inherits Object

        Private codePathParentField As String

        Private codePathField As String

        Private descriptionField As String

        Private descriptionWithPathField As String

        Private categoryField As LS_TREE_NODE_CATEGORY

        ''' <summary>
        ''' Table is Nothing on a new item, so check or assign it before reading Table.Code.
        ''' </summary>
        Private tableField As csDtoTreeItemTableDetails

        ''' <summary>
        ''' Depth is a stored Short; it is not computed from CodePath or CodePathParent.
        ''' </summary>
        Private depthField As Short

        Private isMeasureField As Boolean

        Private isSpecialField As Boolean

        Private isJoinField As Boolean

        Private isHeaderField As Boolean

        Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE

        Private lengthField As Single

        ''' <summary>
        ''' Another enum field: the member with value 0 is the default, and an undefined value fails
        ''' XML serialization.
        ''' </summary>
        Private lookupCategoryField As LS_LOOKUP_CATEGORY

        Public Property CodePathParent() As String
            Get
                Return Me.codePathParentField
            End Get
            Set(value As String)
                Me.codePathParentField = value
            End Set
        End Property

        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set(value As String)
                Me.codePathField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property DescriptionWithPath() As String
            Get
                Return Me.descriptionWithPathField
            End Get
            Set(value As String)
                Me.descriptionWithPathField = value
            End Set
        End Property

        Public Property Category() As LS_TREE_NODE_CATEGORY
            Get
                Return Me.categoryField
            End Get
            Set(value As LS_TREE_NODE_CATEGORY)
                Me.categoryField = value
            End Set
        End Property

        Public Property Table() As csDtoTreeItemTableDetails
            Get
                Return Me.tableField
            End Get
            Set(value As csDtoTreeItemTableDetails)
                Me.tableField = value
            End Set
        End Property

        Public Property Depth() As Short
            Get
                Return Me.depthField
            End Get
            Set(value As Short)
                Me.depthField = value
            End Set
        End Property

        Public Property IsMeasure() As Boolean
            Get
                Return Me.isMeasureField
            End Get
            Set(value As Boolean)
                Me.isMeasureField = value
            End Set
        End Property

        Public Property IsSpecial() As Boolean
            Get
                Return Me.isSpecialField
            End Get
            Set(value As Boolean)
                Me.isSpecialField = value
            End Set
        End Property

        Public Property IsJoin() As Boolean
            Get
                Return Me.isJoinField
            End Get
            Set(value As Boolean)
                Me.isJoinField = value
            End Set
        End Property

        Public Property IsHeader() As Boolean
            Get
                Return Me.isHeaderField
            End Get
            Set(value As Boolean)
                Me.isHeaderField = value
            End Set
        End Property

        Public Property DataType() As LS_ALCHEMY_FIELD_VARTYPE
            Get
                Return Me.dataTypeField
            End Get
            Set(value As LS_ALCHEMY_FIELD_VARTYPE)
                Me.dataTypeField = value
            End Set
        End Property

        Public Property Length() As Single
            Get
                Return Me.lengthField
            End Get
            Set(value As Single)
                Me.lengthField = value
            End Set
        End Property

        Public Property LookupCategory() As LS_LOOKUP_CATEGORY
            Get
                Return Me.lookupCategoryField
            End Get
            Set(value As LS_LOOKUP_CATEGORY)
                Me.lookupCategoryField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Four-string table description used by csDtoTreeList. It adds DescriptionExtended to the
    ''' fields of csDtoTreeItemTableDetails, but there is no inheritance between the two types.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeListTableDetails
        Inherits Object

        Private codeField As String

        Private userCodeField As String

        Private descriptionField As String

        Private descriptionExtendedField As String

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set(value As String)
                Me.codeField = value
            End Set
        End Property

        Public Property UserCode() As String
            Get
                Return Me.userCodeField
            End Get
            Set(value As String)
                Me.userCodeField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property

        Public Property DescriptionExtended() As String
            Get
                Return Me.descriptionExtendedField
            End Get
            Set(value As String)
                Me.descriptionExtendedField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Four independent code and description strings identifying a product; no relation between the
    ''' codes is kept or checked.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeListProductDetails
        Inherits Object

        Private codeField As String

        Private fentenoCodeField As String

        Private alriVikubCodeField As String

        Private descriptionField As String

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set(value As String)
                Me.codeField = value
            End Set
        End Property

        Public Property FentenoCode() As String
            Get
                Return Me.fentenoCodeField
            End Get
            Set(value As String)
                Me.fentenoCodeField = value
            End Set
        End Property

        Public Property AlriVikubCode() As String
            Get
                Return Me.alriVikubCodeField
            End Get
            Set(value As String)
                Me.alriVikubCodeField = value
            End Set
        End Property

        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set(value As String)
                Me.descriptionField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Root of the flat tree: Product and Table describe the context once for the whole list, and
    ''' Item holds the nodes. Product and Table are Nothing on a new instance and are not created
    ''' automatically.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTreeList
        Inherits Object

        Private productField As csDtoTreeListProductDetails

        Private tableField As csDtoTreeListTableDetails

        ''' <summary>
        ''' Uses the same enum type as QueryMode on csDtoTreeRecursiveList, so the value can be
        ''' copied between the two directly.
        ''' </summary>
        Private queryModeField As LS_QUERY_MODE

        Private itemField() As csDtoTreeItem

        Public Property Product() As csDtoTreeListProductDetails
            Get
                Return Me.productField
            End Get
            Set(value As csDtoTreeListProductDetails)
                Me.productField = value
            End Set
        End Property

        Public Property Table() As csDtoTreeListTableDetails
            Get
                Return Me.tableField
            End Get
            Set(value As csDtoTreeListTableDetails)
                Me.tableField = value
            End Set
        End Property

        Public Property QueryMode() As LS_QUERY_MODE
            Get
                Return Me.queryModeField
            End Get
            Set(value As LS_QUERY_MODE)
                Me.queryModeField = value
            End Set
        End Property

        Public Property Item() As csDtoTreeItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoTreeItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Nine independent permission flags. A new instance has every flag False, and because Booleans
    ''' are always serialized, a freshly created object sent unchanged carries False for all nine.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTablePermissions
        Inherits Object

        Private summaryReportField As Boolean

        Private summaryLinkField As Boolean

        Private detailReportField As Boolean

        Private dataLinkField As Boolean

        Private tasksField As Boolean

        Private allowInsertField As Boolean

        Private allowDeleteField As Boolean

        Private allowUpdateField As Boolean

        ''' <summary>
        ''' Hidden is stored alongside the other flags but not tied to them; setting it to True does
        ''' not clear any other flag.
        ''' </summary>
        Private hiddenField As Boolean

        Public Property SummaryReport() As Boolean
            Get
                Return Me.summaryReportField
            End Get
            Set(value As Boolean)
                Me.summaryReportField = value
            End Set
        End Property

        Public Property SummaryLink() As Boolean
            Get
                Return Me.summaryLinkField
            End Get
            Set(value As Boolean)
                Me.summaryLinkField = value
            End Set
        End Property

        Public Property DetailReport() As Boolean
            Get
                Return Me.detailReportField
            End Get
            Set(value As Boolean)
                Me.detailReportField = value
            End Set
        End Property

        Public Property DataLink() As Boolean
            Get
                Return Me.dataLinkField
            End Get
            Set(value As Boolean)
                Me.dataLinkField = value
            End Set
        End Property

        Public Property Tasks() As Boolean
            Get
                Return Me.tasksField
            End Get
            Set(value As Boolean)
                Me.tasksField = value
            End Set
        End Property

        Public Property AllowInsert() As Boolean
            Get
                Return Me.allowInsertField
            End Get
            Set(value As Boolean)
                Me.allowInsertField = value
            End Set
        End Property

        Public Property AllowDelete() As Boolean
            Get
                Return Me.allowDeleteField
            End Get
            Set(value As Boolean)
                Me.allowDeleteField = value
            End Set
        End Property

        Public Property AllowUpdate() As Boolean
            Get
                Return Me.allowUpdateField
            End Get
            Set(value As Boolean)
                Me.allowUpdateField = value
            End Set
        End Property

        Public Property Hidden() As Boolean
            Get
                Return Me.hiddenField
            End Get
            Set(value As Boolean)
                ' Like every setter in these classes, it stores the value without raising any
                ' change notification, so bound UI will not refresh on its own.
                Me.hiddenField = value
            End Set
        End Property
    End Class
End Namespace
