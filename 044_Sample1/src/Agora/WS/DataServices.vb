' Plain data classes that hold query output settings, tree listings, dictionary and translation
' entries, language settings and table descriptions so they can be written to and read from XML.
' No class has any behaviour: each public property just reads or writes the private field beside
' it, with no checks, defaults or conversions. Objects link to one another by reference. List
' classes hold an Item array of the matching item class, and the recursive tree nests branches
' inside items. There is no shared state and no required call order. A caller builds or receives a
' graph and reads its properties in any order.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sample1.Agora.WS

''' <summary>
''' Top of the query output graph: a formatting flag, an optional Totals object and the array of
''' output items. XmlTypeAttribute gives no TypeName, so the class name itself becomes the XML type
''' name in the namespace the attribute sets. Renaming the class therefore changes the type name the
''' serializer reads and writes. Serializable lets formatters that store private fields persist the
''' backing fields. DebuggerStepThrough makes the debugger step over every accessor in the class.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryOuputList
    
    ''' <summary>
    ''' Because this is a value type, the serializer writes it out whether True or False. A message
    ''' that omits the element leaves it False, so a receiver cannot tell "False" from "absent".
    ''' </summary>
    Private useFormatsField As Boolean
    
    ''' <summary>
    ''' Nothing until a caller assigns an instance; the class never creates one, so readers must
    ''' test for Nothing before using Totals.
    ''' </summary>
    Private totalsField As csDtoQueryOutputTotalsList
    
    Private itemField() As csDtoQueryOutputItem
    
    Public Property UseFormats() As Boolean
        Get
            Return Me.useFormatsField
        End Get
        Set
            Me.useFormatsField = value
        End Set
    End Property
    
    Public Property Totals() As csDtoQueryOutputTotalsList
        Get
            Return Me.totalsField
        End Get
        Set
            Me.totalsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' With the serializer's default mapping, an array property becomes a wrapper element named
    ''' after the property, with one child per entry named after the element type. For example, two
    ''' entries serialize as an Item element holding two csDtoQueryOutputItem elements. A Nothing
    ''' array writes no element and an empty array writes an empty wrapper.
    ''' </summary>
    Public Property Item() As csDtoQueryOutputItem()
        Get
            ' Returns the stored array itself rather than a copy, so a caller that changes an
            ' element of the returned array changes this object too.
            Return Me.itemField
        End Get
        Set
            ' Keeps the caller's array reference, so later edits the caller makes to that same
            ' array show up here as well.
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Holds the subtotal settings for a query output: one flag and an array of subtotal groups. Like
''' the other classes, it relies on the implicit public parameterless constructor that XML
''' serialization needs. Adding only a constructor with parameters would stop the serializer from
''' creating it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryOutputTotalsList
    
    ''' <summary>
    ''' Defaults to False, both on a new instance and when a received message lacks the element.
    ''' </summary>
    Private showGrandTotalField As Boolean
    
    ''' <summary>
    ''' Order is kept exactly as assigned or as read from the XML; nothing sorts or removes
    ''' duplicates.
    ''' </summary>
    Private itemField() As csDtoQueryOutputSubTotals
    
    Public Property ShowGrandTotal() As Boolean
        Get
            Return Me.showGrandTotalField
        End Get
        Set
            Me.showGrandTotalField = value
        End Set
    End Property
    
    Public Property Item() As csDtoQueryOutputSubTotals()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Wraps a single array of Short values as one subtotal group. The class adds no meaning of its
''' own, and nothing here checks the numbers against any other object.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryOutputSubTotals
    
    Private outputIndexField() As Short
    
    ''' <summary>
    ''' Short arrays serialize with primitive child names. For example, the values 3 and 5 become an
    ''' OutputIndex element containing two short elements with texts 3 and 5. Each value must fit in
    ''' −32768 to 32767, or reading the XML fails.
    ''' </summary>
    Public Property OutputIndex() As Short()
        Get
            Return Me.outputIndexField
        End Get
        Set
            Me.outputIndexField = value
        End Set
    End Property
End Class

''' <summary>
''' Describes one output column of a query: its path, enum-typed choices for extraction, sorting and
''' function, and text settings. The attributes are listed in a different order than on the other
''' classes, which has no effect on how they apply.
''' </summary>
<System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryOutputItem
    
    ''' <summary>
    ''' A Nothing string is left out of the serialized XML. On reading, an absent element leaves the
    ''' property Nothing, while an empty element yields an empty string.
    ''' </summary>
    Private codePathField As String
    
    ''' <summary>
    ''' Enum-typed properties serialize as the enum member's name. Incoming XML with a name that is
    ''' not a member makes deserialization throw, so the enum definition and the data must stay in
    ''' step.
    ''' </summary>
    Private extractTypeField As LS_QUERY_OUTPUT_EXTRACT_TYPE
    
    Private reverseSignField As Boolean
    
    Private sortModeField As LS_QUERY_OUTPUT_SORT
    
    ''' <summary>
    ''' Stored as given; nothing compares it with the sort mode or with other items' indexes, so
    ''' duplicate or negative values pass through unchanged.
    ''' </summary>
    Private sortIndexField As Short
    
    Private formatField As String
    
    ''' <summary>
    ''' The offset and length are independent Shorts with no range or consistency check. A negative
    ''' length or an offset past any string end is kept as it is.
    ''' </summary>
    Private segmentOffsetField As Short
    
    Private segmentLengthField As Short
    
    Private applyFunctionField As LS_QUERY_OUTPUT_FUNCTION
    
    ''' <summary>
    ''' The property name is also the XML element name, so renaming it changes which element the
    ''' serializer reads and writes and breaks exchange with existing data.
    ''' </summary>
    Private alaiseField As String
    
    Private commentField As String
    
    Private tagField As String
    
    ''' <summary>
    ''' Both scaling settings are held as raw text; nothing in this class parses or validates them.
    ''' </summary>
    Private scalingInsideAggregationsField As String
    
    Private scalingOutsideAggregationsField As String
    
    ''' <summary>
    ''' Defaults to 0 on a new instance and when the element is absent.
    ''' </summary>
    Private indexField As Short
    
    Public Property CodePath() As String
        Get
            Return Me.codePathField
        End Get
        Set
            Me.codePathField = value
        End Set
    End Property
    
    Public Property ExtractType() As LS_QUERY_OUTPUT_EXTRACT_TYPE
        Get
            Return Me.extractTypeField
        End Get
        Set
            Me.extractTypeField = value
        End Set
    End Property
    
    Public Property ReverseSign() As Boolean
        Get
            Return Me.reverseSignField
        End Get
        Set
            Me.reverseSignField = value
        End Set
    End Property
    
    Public Property SortMode() As LS_QUERY_OUTPUT_SORT
        Get
            Return Me.sortModeField
        End Get
        Set
            Me.sortModeField = value
        End Set
    End Property
    
    Public Property SortIndex() As Short
        Get
            Return Me.sortIndexField
        End Get
        Set
            Me.sortIndexField = value
        End Set
    End Property
    
    Public Property Format() As String
        Get
            Return Me.formatField
        End Get
        Set
            Me.formatField = value
        End Set
    End Property
    
    Public Property SegmentOffset() As Short
        Get
            Return Me.segmentOffsetField
        End Get
        Set
            Me.segmentOffsetField = value
        End Set
    End Property
    
    Public Property SegmentLength() As Short
        Get
            Return Me.segmentLengthField
        End Get
        Set
            Me.segmentLengthField = value
        End Set
    End Property
    
    Public Property ApplyFunction() As LS_QUERY_OUTPUT_FUNCTION
        Get
            Return Me.applyFunctionField
        End Get
        Set
            Me.applyFunctionField = value
        End Set
    End Property
    
    Public Property Alaise() As String
        Get
            Return Me.alaiseField
        End Get
        Set
            Me.alaiseField = value
        End Set
    End Property
    
    Public Property Comment() As String
        Get
            Return Me.commentField
        End Get
        Set
            Me.commentField = value
        End Set
    End Property
    
    Public Property Tag() As String
        Get
            Return Me.tagField
        End Get
        Set
            Me.tagField = value
        End Set
    End Property
    
    Public Property ScalingInsideAggregations() As String
        Get
            Return Me.scalingInsideAggregationsField
        End Get
        Set
            Me.scalingInsideAggregationsField = value
        End Set
    End Property
    
    Public Property ScalingOutsideAggregations() As String
        Get
            Return Me.scalingOutsideAggregationsField
        End Get
        Set
            Me.scalingOutsideAggregationsField = value
        End Set
    End Property
    
    Public Property Index() As Short
        Get
            Return Me.indexField
        End Get
        Set
            Me.indexField = value
        End Set
    End Property
End Class

''' <summary>
''' Flat container for tree nodes: an array of items with no nesting, unlike the recursive classes
''' further down.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeHierarchyList
    
    Private itemField() As csDtoTreeHierarchyItem
    
    Public Property Item() As csDtoTreeHierarchyItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeHierarchyItem
    
    Private categoryField As Integer
    
    ''' <summary>
    ''' Nodes link by these integer IDs rather than by object references. Any parent-child shape has
    ''' to be rebuilt by the caller from the flat array, and nothing here checks that the IDs match
    ''' up or are unique.
    ''' </summary>
    Private nodeIDField As Integer
    
    Private parentIDField As Integer
    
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
    ''' A Date is a value type, so when unset or absent in the XML it holds Date.MinValue rather
    ''' than Nothing. It serializes as an XML dateTime.
    ''' </summary>
    Private modifiedField As Date
    
    ''' <summary>
    ''' This Locked is a Short, while csDtoDictionaryItem.Locked is a Boolean. Copying between the
    ''' two involves a numeric-to-Boolean conversion.
    ''' </summary>
    Private lockedField As Short
    
    Private passwordField As String
    
    Private other2Field As Integer
    
    ''' <summary>
    ''' Stored as received; no checksum is computed or verified anywhere in this class.
    ''' </summary>
    Private invalidCRCField As Boolean
    
    Public Property Category() As Integer
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property
    
    Public Property NodeID() As Integer
        Get
            Return Me.nodeIDField
        End Get
        Set
            Me.nodeIDField = value
        End Set
    End Property
    
    Public Property ParentID() As Integer
        Get
            Return Me.parentIDField
        End Get
        Set
            Me.parentIDField = value
        End Set
    End Property
    
    Public Property NodeType() As Short
        Get
            Return Me.nodeTypeField
        End Get
        Set
            Me.nodeTypeField = value
        End Set
    End Property
    
    Public Property NodeSubType() As Short
        Get
            Return Me.nodeSubTypeField
        End Get
        Set
            Me.nodeSubTypeField = value
        End Set
    End Property
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property Title() As String
        Get
            Return Me.titleField
        End Get
        Set
            Me.titleField = value
        End Set
    End Property
    
    Public Property Comments() As String
        Get
            Return Me.commentsField
        End Get
        Set
            Me.commentsField = value
        End Set
    End Property
    
    Public Property Link1ID() As Integer
        Get
            Return Me.link1IDField
        End Get
        Set
            Me.link1IDField = value
        End Set
    End Property
    
    Public Property Link2ID() As Integer
        Get
            Return Me.link2IDField
        End Get
        Set
            Me.link2IDField = value
        End Set
    End Property
    
    Public Property Other() As Integer
        Get
            Return Me.otherField
        End Get
        Set
            Me.otherField = value
        End Set
    End Property
    
    Public Property ModifiedBy() As String
        Get
            Return Me.modifiedByField
        End Get
        Set
            Me.modifiedByField = value
        End Set
    End Property
    
    Public Property Modified() As Date
        Get
            Return Me.modifiedField
        End Get
        Set
            Me.modifiedField = value
        End Set
    End Property
    
    Public Property Locked() As Short
        Get
            Return Me.lockedField
        End Get
        Set
            Me.lockedField = value
        End Set
    End Property
    
    Public Property Password() As String
        Get
            Return Me.passwordField
        End Get
        Set
            Me.passwordField = value
        End Set
    End Property
    
    Public Property Other2() As Integer
        Get
            Return Me.other2Field
        End Get
        Set
            Me.other2Field = value
        End Set
    End Property
    
    Public Property InvalidCRC() As Boolean
        Get
            Return Me.invalidCRCField
        End Get
        Set
            Me.invalidCRCField = value
        End Set
    End Property
End Class

''' <summary>
''' One dictionary entry: a code, audit names and dates, a lock flag and a list of description
''' strings.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoDictionaryItem
    
    Private codeField As String
    
    Private commentField As String
    
    Private createdByField As String
    
    Private updatedByField As String
    
    ''' <summary>
    ''' Created and Updated are separate values with no ordering check. An Updated earlier than
    ''' Created is kept as is.
    ''' </summary>
    Private createdField As Date
    
    Private updatedField As Date
    
    Private lockedField As Boolean
    
    ''' <summary>
    ''' String arrays serialize with string child elements. For example, descriptions "A" and "B"
    ''' become a Description element containing two string elements. A Nothing entry in the array is
    ''' written as an empty nillable element.
    ''' </summary>
    Private descriptionField() As String
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property Comment() As String
        Get
            Return Me.commentField
        End Get
        Set
            Me.commentField = value
        End Set
    End Property
    
    Public Property CreatedBy() As String
        Get
            Return Me.createdByField
        End Get
        Set
            Me.createdByField = value
        End Set
    End Property
    
    Public Property UpdatedBy() As String
        Get
            Return Me.updatedByField
        End Get
        Set
            Me.updatedByField = value
        End Set
    End Property
    
    Public Property Created() As Date
        Get
            Return Me.createdField
        End Get
        Set
            Me.createdField = value
        End Set
    End Property
    
    Public Property Updated() As Date
        Get
            Return Me.updatedField
        End Get
        Set
            Me.updatedField = value
        End Set
    End Property
    
    Public Property Locked() As Boolean
        Get
            Return Me.lockedField
        End Get
        Set
            Me.lockedField = value
        End Set
    End Property
    
    Public Property Description() As String()
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
End Class

''' <summary>
''' Container of dictionary entries; the order of the Item array is kept and duplicate codes are not
''' detected.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoDictionaryList
    
    Private itemField() As csDtoDictionaryItem
    
    Public Property Item() As csDtoDictionaryItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' One language setting: an index, an enum identifier, descriptions and font settings used with
''' that language.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLanguageItem
    
    Private indexField As Short
    
    ''' <summary>
    ''' Enum-typed like the other LS_ fields, so the same rule on unknown member names applies when
    ''' reading XML.
    ''' </summary>
    Private idField As LS_LANGUAGE
    
    Private descriptionField As String
    
    Private internalDescriptionField As String
    
    Private fontNameField As String
    
    Private fontNameFixedWidthField As String
    
    ''' <summary>
    ''' The alternatives keep their array order; Nothing and an empty array serialize differently,
    ''' as the element being absent versus an empty wrapper.
    ''' </summary>
    Private fontNameAlternativesField() As String
    
    ''' <summary>
    ''' Held as a plain Short; nothing checks it against any list of character sets.
    ''' </summary>
    Private fontCharSetField As Short
    
    ''' <summary>
    ''' A Single serializes as an XML float. The value 0 is indistinguishable from an absent
    ''' element.
    ''' </summary>
    Private fontSizeMinField As Single
    
    Private shortCutsAreInBracketsField As Boolean
    
    Public Property Index() As Short
        Get
            Return Me.indexField
        End Get
        Set
            Me.indexField = value
        End Set
    End Property
    
    Public Property Id() As LS_LANGUAGE
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property InternalDescription() As String
        Get
            Return Me.internalDescriptionField
        End Get
        Set
            Me.internalDescriptionField = value
        End Set
    End Property
    
    Public Property FontName() As String
        Get
            Return Me.fontNameField
        End Get
        Set
            Me.fontNameField = value
        End Set
    End Property
    
    Public Property FontNameFixedWidth() As String
        Get
            Return Me.fontNameFixedWidthField
        End Get
        Set
            Me.fontNameFixedWidthField = value
        End Set
    End Property
    
    Public Property FontNameAlternatives() As String()
        Get
            Return Me.fontNameAlternativesField
        End Get
        Set
            Me.fontNameAlternativesField = value
        End Set
    End Property
    
    Public Property FontCharSet() As Short
        Get
            Return Me.fontCharSetField
        End Get
        Set
            Me.fontCharSetField = value
        End Set
    End Property
    
    Public Property FontSizeMin() As Single
        Get
            Return Me.fontSizeMinField
        End Get
        Set
            Me.fontSizeMinField = value
        End Set
    End Property
    
    Public Property ShortCutsAreInBrackets() As Boolean
        Get
            Return Me.shortCutsAreInBracketsField
        End Get
        Set
            Me.shortCutsAreInBracketsField = value
        End Set
    End Property
End Class

''' <summary>
''' List of language settings plus a default identifier. Nothing checks that IdDefault equals the Id
''' of any entry in Item.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLanguageList
    
    ''' <summary>
    ''' Defaults to the enum's zero value when unset or absent, whether or not that value is a
    ''' defined member.
    ''' </summary>
    Private idDefaultField As LS_LANGUAGE
    
    Private itemField() As csDtoLanguageItem
    
    Public Property IdDefault() As LS_LANGUAGE
        Get
            Return Me.idDefaultField
        End Get
        Set
            Me.idDefaultField = value
        End Set
    End Property
    
    Public Property Item() As csDtoLanguageItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Wraps a single string so that each parameter becomes its own element with a Value child, rather
''' than a bare string.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTranslationParms
    
    Private valueField As String
    
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' One translation entry: a code, a description, ordered parameters and a shortcut string.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTranslationItem
    
    Private codeField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' Parameter order is kept exactly as assigned or read, so position is the only thing that
    ''' tells parameters apart.
    ''' </summary>
    Private parmsField() As csDtoTranslationParms
    
    Private shortCutsField As String
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property Parms() As csDtoTranslationParms()
        Get
            Return Me.parmsField
        End Get
        Set
            Me.parmsField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Held as one string; nothing here splits or checks it.
    ''' </summary>
    Public Property ShortCuts() As String
        Get
            Return Me.shortCutsField
        End Get
        Set
            Me.shortCutsField = value
        End Set
    End Property
End Class

''' <summary>
''' Translation entries for one language identifier.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTranslateList
    
    ''' <summary>
    ''' The property name is also the XML element name, so it must stay as written to match existing
    ''' data.
    ''' </summary>
    Private langaugeIdField As LS_LANGUAGE
    
    Private itemField() As csDtoTranslationItem
    
    Public Property LangaugeId() As LS_LANGUAGE
        Get
            Return Me.langaugeIdField
        End Get
        Set
            Me.langaugeIdField = value
        End Set
    End Property
    
    Public Property Item() As csDtoTranslationItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' One nesting level of the recursive tree: a table code plus the items at that level. Each item
''' can hold another branch, so branches and items alternate down the tree.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeRecursiveBranch
    
    Private tableCodeField As String
    
    ''' <summary>
    ''' Nothing ends the recursion at this level; an empty array gives a branch with no items.
    ''' </summary>
    Private itemField() As csDtoTreeRecursiveItem
    
    Public Property TableCode() As String
        Get
            Return Me.tableCodeField
        End Get
        Set
            Me.tableCodeField = value
        End Set
    End Property
    
    Public Property Item() As csDtoTreeRecursiveItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' One node of the recursive tree. Its Item property points to a child branch, or Nothing for a
''' leaf.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeRecursiveItem
    
    Private codePathField As String
    
    Private descriptionField As String
    
    Private descriptionWithPathField As String
    
    ''' <summary>
    ''' The same enum type appears on csDtoTreeItem.Category, so both tree shapes share its member
    ''' names in XML.
    ''' </summary>
    Private categoryField As LS_TREE_NODE_CATEGORY
    
    Private isMeasureField As Boolean
    
    Private isSpecialField As Boolean
    
    Private isJoinField As Boolean
    
    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
    
    ''' <summary>
    ''' A single branch reference, not an array. Nesting depth in the XML equals the depth of these
    ''' references. A graph whose branch leads back to an item above it makes XML serialization
    ''' throw on the circular reference instead of looping.
    ''' </summary>
    Private itemField As csDtoTreeRecursiveBranch
    
    ''' <summary>
    ''' Single-precision, so large or fractional values may not round-trip exactly through a
    ''' conversion to other numeric types.
    ''' </summary>
    Private lengthField As Single
    
    Public Property CodePath() As String
        Get
            Return Me.codePathField
        End Get
        Set
            Me.codePathField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property DescriptionWithPath() As String
        Get
            Return Me.descriptionWithPathField
        End Get
        Set
            Me.descriptionWithPathField = value
        End Set
    End Property
    
    Public Property Category() As LS_TREE_NODE_CATEGORY
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property
    
    Public Property IsMeasure() As Boolean
        Get
            Return Me.isMeasureField
        End Get
        Set
            Me.isMeasureField = value
        End Set
    End Property
    
    Public Property IsSpecial() As Boolean
        Get
            Return Me.isSpecialField
        End Get
        Set
            Me.isSpecialField = value
        End Set
    End Property
    
    Public Property IsJoin() As Boolean
        Get
            Return Me.isJoinField
        End Get
        Set
            Me.isJoinField = value
        End Set
    End Property
    
    Public Property DataType() As LS_ALCHEMY_FIELD_VARTYPE
        Get
            Return Me.dataTypeField
        End Get
        Set
            Me.dataTypeField = value
        End Set
    End Property
    
    Public Property Item() As csDtoTreeRecursiveBranch
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    
    Public Property Length() As Single
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = value
        End Set
    End Property
End Class

''' <summary>
''' Root of the recursive tree: table and product details, mode settings and the top-level items.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeRecursiveList
    
    Private productCodeField As String
    
    Private tableCodeField As String
    
    Private tableUserCodeField As String
    
    Private tableDescriptionField As String
    
    Private tableVisibleField As Boolean
    
    Private queryModeField As LS_QUERY_MODE
    
    ''' <summary>
    ''' A stored value only; the class does not limit or measure the depth of the Item tree it
    ''' holds.
    ''' </summary>
    Private depthLimitField As Short
    
    ''' <summary>
    ''' Also a stored value. It is not computed from Item, so it can differ from the number of nodes
    ''' actually present.
    ''' </summary>
    Private nodeCountField As Integer
    
    ''' <summary>
    ''' Top-level items only; deeper items are reached through each item's Item branch.
    ''' </summary>
    Private itemField() As csDtoTreeRecursiveItem
    
    Public Property ProductCode() As String
        Get
            Return Me.productCodeField
        End Get
        Set
            Me.productCodeField = value
        End Set
    End Property
    
    Public Property TableCode() As String
        Get
            Return Me.tableCodeField
        End Get
        Set
            Me.tableCodeField = value
        End Set
    End Property
    
    Public Property TableUserCode() As String
        Get
            Return Me.tableUserCodeField
        End Get
        Set
            Me.tableUserCodeField = value
        End Set
    End Property
    
    Public Property TableDescription() As String
        Get
            Return Me.tableDescriptionField
        End Get
        Set
            Me.tableDescriptionField = value
        End Set
    End Property
    
    Public Property TableVisible() As Boolean
        Get
            Return Me.tableVisibleField
        End Get
        Set
            Me.tableVisibleField = value
        End Set
    End Property
    
    Public Property QueryMode() As LS_QUERY_MODE
        Get
            Return Me.queryModeField
        End Get
        Set
            Me.queryModeField = value
        End Set
    End Property
    
    Public Property DepthLimit() As Short
        Get
            Return Me.depthLimitField
        End Get
        Set
            Me.depthLimitField = value
        End Set
    End Property
    
    Public Property NodeCount() As Integer
        Get
            Return Me.nodeCountField
        End Get
        Set
            Me.nodeCountField = value
        End Set
    End Property
    
    Public Property Item() As csDtoTreeRecursiveItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Table identification attached to a single tree item: three strings with no checks.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeItemTableDetails
    
    Private codeField As String
    
    Private userCodeField As String
    
    Private descriptionField As String
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property UserCode() As String
        Get
            Return Me.userCodeField
        End Get
        Set
            Me.userCodeField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
End Class

''' <summary>
''' One row of the flat tree listing. It places itself through CodePathParent and Depth instead of
''' nested references, so the whole tree can travel as one array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeItem
    
    ''' <summary>
    ''' Links to the parent by its code path string. Nothing checks that another item in the same
    ''' list has that CodePath.
    ''' </summary>
    Private codePathParentField As String
    
    Private codePathField As String
    
    Private descriptionField As String
    
    Private descriptionWithPathField As String
    
    Private categoryField As LS_TREE_NODE_CATEGORY
    
    ''' <summary>
    ''' Nothing unless assigned, so each item may or may not carry its own table details.
    ''' </summary>
    Private tableField As csDtoTreeItemTableDetails
    
    ''' <summary>
    ''' Stored as given and not derived from CodePathParent, so the two can disagree.
    ''' </summary>
    Private depthField As Short
    
    Private isMeasureField As Boolean
    
    Private isSpecialField As Boolean
    
    Private isJoinField As Boolean
    
    Private isHeaderField As Boolean
    
    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
    
    Private lengthField As Single
    
    ''' <summary>
    ''' Another enum-typed property, under the same XML name rule as the others.
    ''' </summary>
    Private lookupCategoryField As LS_LOOKUP_CATEGORY
    
    Public Property CodePathParent() As String
        Get
            Return Me.codePathParentField
        End Get
        Set
            Me.codePathParentField = value
        End Set
    End Property
    
    Public Property CodePath() As String
        Get
            Return Me.codePathField
        End Get
        Set
            Me.codePathField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property DescriptionWithPath() As String
        Get
            Return Me.descriptionWithPathField
        End Get
        Set
            Me.descriptionWithPathField = value
        End Set
    End Property
    
    Public Property Category() As LS_TREE_NODE_CATEGORY
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property
    
    Public Property Table() As csDtoTreeItemTableDetails
        Get
            Return Me.tableField
        End Get
        Set
            Me.tableField = value
        End Set
    End Property
    
    Public Property Depth() As Short
        Get
            Return Me.depthField
        End Get
        Set
            Me.depthField = value
        End Set
    End Property
    
    Public Property IsMeasure() As Boolean
        Get
            Return Me.isMeasureField
        End Get
        Set
            Me.isMeasureField = value
        End Set
    End Property
    
    Public Property IsSpecial() As Boolean
        Get
            Return Me.isSpecialField
        End Get
        Set
            Me.isSpecialField = value
        End Set
    End Property
    
    Public Property IsJoin() As Boolean
        Get
            Return Me.isJoinField
        End Get
        Set
            Me.isJoinField = value
        End Set
    End Property
    
    Public Property IsHeader() As Boolean
        Get
            Return Me.isHeaderField
        End Get
        Set
            Me.isHeaderField = value
        End Set
    End Property
    
    Public Property DataType() As LS_ALCHEMY_FIELD_VARTYPE
        Get
            Return Me.dataTypeField
        End Get
        Set
            Me.dataTypeField = value
        End Set
    End Property
    
    Public Property Length() As Single
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = value
        End Set
    End Property
    
    Public Property LookupCategory() As LS_LOOKUP_CATEGORY
        Get
            Return Me.lookupCategoryField
        End Get
        Set
            Me.lookupCategoryField = value
        End Set
    End Property
End Class

''' <summary>
''' Table details for a whole tree listing. It has the same fields as csDtoTreeItemTableDetails plus
''' DescriptionExtended, but as a separate type it cannot be assigned where the other is expected.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeListTableDetails
    
    Private codeField As String
    
    Private userCodeField As String
    
    Private descriptionField As String
    
    Private descriptionExtendedField As String
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property UserCode() As String
        Get
            Return Me.userCodeField
        End Get
        Set
            Me.userCodeField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property DescriptionExtended() As String
        Get
            Return Me.descriptionExtendedField
        End Get
        Set
            Me.descriptionExtendedField = value
        End Set
    End Property
End Class

''' <summary>
''' Product identification for a tree listing: four independent strings.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeListProductDetails
    
    Private codeField As String
    
    Private fentenoCodeField As String
    
    Private alriVikubCodeField As String
    
    Private descriptionField As String
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property FentenoCode() As String
        Get
            Return Me.fentenoCodeField
        End Get
        Set
            Me.fentenoCodeField = value
        End Set
    End Property
    
    Public Property AlriVikubCode() As String
        Get
            Return Me.alriVikubCodeField
        End Get
        Set
            Me.alriVikubCodeField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
End Class

''' <summary>
''' Root of the flat tree listing: product and table details, a mode and the item rows in order.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeList
    
    Private productField As csDtoTreeListProductDetails
    
    Private tableField As csDtoTreeListTableDetails
    
    Private queryModeField As LS_QUERY_MODE
    
    ''' <summary>
    ''' Row order is kept as assigned; nothing sorts it by Depth or code path.
    ''' </summary>
    Private itemField() As csDtoTreeItem
    
    Public Property Product() As csDtoTreeListProductDetails
        Get
            Return Me.productField
        End Get
        Set
            Me.productField = value
        End Set
    End Property
    
    Public Property Table() As csDtoTreeListTableDetails
        Get
            Return Me.tableField
        End Get
        Set
            Me.tableField = value
        End Set
    End Property
    
    Public Property QueryMode() As LS_QUERY_MODE
        Get
            Return Me.queryModeField
        End Get
        Set
            Me.queryModeField = value
        End Set
    End Property
    
    Public Property Item() As csDtoTreeItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Nine independent Boolean flags for one table. Every flag starts False, and a received message
''' that omits one leaves it False.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTablePermissions
    
    Private summaryReportField As Boolean
    
    Private summaryLinkField As Boolean
    
    Private detailReportField As Boolean
    
    Private dataLinkField As Boolean
    
    Private tasksField As Boolean
    
    ''' <summary>
    ''' Insert, delete and update are separate flags; nothing enforces any combination among them.
    ''' </summary>
    Private allowInsertField As Boolean
    
    Private allowDeleteField As Boolean
    
    Private allowUpdateField As Boolean
    
    ''' <summary>
    ''' Independent of csDtoTableItem.Visible; the two are stored separately and never compared.
    ''' </summary>
    Private hiddenField As Boolean
    
    Public Property SummaryReport() As Boolean
        Get
            Return Me.summaryReportField
        End Get
        Set
            Me.summaryReportField = value
        End Set
    End Property
    
    Public Property SummaryLink() As Boolean
        Get
            Return Me.summaryLinkField
        End Get
        Set
            Me.summaryLinkField = value
        End Set
    End Property
    
    Public Property DetailReport() As Boolean
        Get
            Return Me.detailReportField
        End Get
        Set
            Me.detailReportField = value
        End Set
    End Property
    
    Public Property DataLink() As Boolean
        Get
            Return Me.dataLinkField
        End Get
        Set
            Me.dataLinkField = value
        End Set
    End Property
    
    Public Property Tasks() As Boolean
        Get
            Return Me.tasksField
        End Get
        Set
            Me.tasksField = value
        End Set
    End Property
    
    Public Property AllowInsert() As Boolean
        Get
            Return Me.allowInsertField
        End Get
        Set
            Me.allowInsertField = value
        End Set
    End Property
    
    Public Property AllowDelete() As Boolean
        Get
            Return Me.allowDeleteField
        End Get
        Set
            Me.allowDeleteField = value
        End Set
    End Property
    
    Public Property AllowUpdate() As Boolean
        Get
            Return Me.allowUpdateField
        End Get
        Set
            Me.allowUpdateField = value
        End Set
    End Property
    
    Public Property Hidden() As Boolean
        Get
            Return Me.hiddenField
        End Get
        Set
            Me.hiddenField = value
        End Set
    End Property
End Class

''' <summary>
''' Full description of one table: codes, descriptions, visibility, a storage table name,
''' permissions and classification settings.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTableItem
    
    Private codeInternalField As String
    
    Private codeEndUserField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' The property name is also the XML element name, so keep it as written to stay compatible
    ''' with the data exchanged.
    ''' </summary>
    Private decriptionExtendedField As String
    
    Private visibleField As Boolean
    
    ''' <summary>
    ''' Held as plain text; this class does not use it to build any statement.
    ''' </summary>
    Private sqlTableNameField As String
    
    ''' <summary>
    ''' Nothing unless assigned. Callers must test it before reading any flag.
    ''' </summary>
    Private permissionsField As csDtoTablePermissions
    
    Private filterGroupField As String
    
    ''' <summary>
    ''' Fact and dimension are separate flags, so both, either or neither may be True.
    ''' </summary>
    Private isFactField As Boolean
    
    Private isDimensionField As Boolean
    
    Private factCategoryField As String
    
    Private dimensionCategoryField As String
    
    Public Property CodeInternal() As String
        Get
            Return Me.codeInternalField
        End Get
        Set
            Me.codeInternalField = value
        End Set
    End Property
    
    Public Property CodeEndUser() As String
        Get
            Return Me.codeEndUserField
        End Get
        Set
            Me.codeEndUserField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property DecriptionExtended() As String
        Get
            Return Me.decriptionExtendedField
        End Get
        Set
            Me.decriptionExtendedField = value
        End Set
    End Property
    
    Public Property Visible() As Boolean
        Get
            Return Me.visibleField
        End Get
        Set
            Me.visibleField = value
        End Set
    End Property
    
    Public Property SqlTableName() As String
        Get
            Return Me.sqlTableNameField
        End Get
        Set
            Me.sqlTableNameField = value
        End Set
    End Property
    
    Public Property Permissions() As csDtoTablePermissions
        Get
            Return Me.permissionsField
        End Get
        Set
            Me.permissionsField = value
        End Set
    End Property
    
    Public Property FilterGroup() As String
        Get
            Return Me.filterGroupField
        End Get
        Set
            Me.filterGroupField = value
        End Set
    End Property
    
    Public Property IsFact() As Boolean
        Get
            Return Me.isFactField
        End Get
        Set
            Me.isFactField = value
        End Set
    End Property
    
    Public Property IsDimension() As Boolean
        Get
            Return Me.isDimensionField
        End Get
        Set
            Me.isDimensionField = value
        End Set
    End Property
    
    Public Property FactCategory() As String
        Get
            Return Me.factCategoryField
        End Get
        Set
            Me.factCategoryField = value
        End Set
    End Property
    
    Public Property DimensionCategory() As String
        Get
            Return Me.dimensionCategoryField
        End Get
        Set
            Me.dimensionCategoryField = value
        End Set
    End Property
End Class

''' <summary>
''' Container of table descriptions; order is kept and duplicate codes are not detected.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTableList
    
    Private itemField() As csDtoTableItem
    
    ''' <summary>
    ''' Like the other array properties, the getter hands back the stored array and the setter keeps
    ''' the caller's reference.
    ''' </summary>
    Public Property Item() As csDtoTableItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class
End Namespace
