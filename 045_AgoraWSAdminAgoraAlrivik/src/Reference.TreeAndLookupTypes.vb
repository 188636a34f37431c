' Holds plain data classes that the XmlSerializer maps to and from elements in one fixed XML
' namespace, covering tree nodes in a nested shape and a flat shape, plus lookup entries. Each
' class pairs one private backing field with one public read/write property, and the serializer
' writes those properties as child elements in the order they are declared, so reordering
' properties changes the XML layout. No member holds logic: setters store values unchecked and
' getters return the stored reference, so an array obtained from a getter is the object's own
' state. The list classes own arrays of item objects, csDtoTreeList nests product and table detail
' objects, and csDtoLookupList is an abstract root whose XmlInclude list names the concrete lookup
' types the serializer accepts in its place.
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization
Namespace Agora.Alrivik


''' <summary>
''' Tree node in the nested shape: where csDtoTreeItem records its position through CodePathParent
''' and Depth, this class instead carries a single nested object in Item. The XmlType attribute
''' places the element in the service namespace, so XML from any other namespace will not bind to
''' it.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeRecursiveItem
    
    ''' <summary>
    ''' Reference-type fields such as this stay Nothing until set; the XmlSerializer leaves out
    ''' elements for Nothing strings when writing, and leaves the field Nothing when the element is
    ''' absent on read.
    ''' </summary>
    Private codePathField As String
    
    Private descriptionField As String
    
    Private descriptionWithPathField As String
    
    ''' <summary>
    ''' Enum values are written and read by member name, so an unknown name in incoming XML makes
    ''' deserialization fail instead of falling back to a default.
    ''' </summary>
    Private categoryField As LS_TREE_NODE_CATEGORY
    
    ''' <summary>
    ''' Boolean, enum and numeric fields are value types, so they are always written, and a missing
    ''' element on read leaves them at False or zero.
    ''' </summary>
    Private isMeasureField As Boolean
    
    Private isSpecialField As Boolean
    
    Private isJoinField As Boolean
    
    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
    
    ''' <summary>
    ''' Holds one csDtoTreeRecursiveBranch object rather than an array; when it is Nothing the Item
    ''' element is omitted entirely.
    ''' </summary>
    Private itemField As csDtoTreeRecursiveBranch
    
    ''' <summary>
    ''' Stored as Single, so it is written as an xs:float, and it may carry a fractional value.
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
    
    ''' <summary>
    ''' The setter replaces the whole reference and keeps no copy, so a change made to the assigned
    ''' object afterwards shows through this property.
    ''' </summary>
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
''' Top-level container for the nested tree shape, with product and table identity held as flat
''' fields instead of the detail objects that csDtoTreeList uses.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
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
    
    ''' <summary>
    ''' Shares its enum type with csDtoTreeList.QueryMode, so both list shapes carry the same set of
    ''' modes.
    ''' </summary>
    Private queryModeField As LS_QUERY_MODE
    
    ''' <summary>
    ''' Short, so the value is limited to -32768 through 32767; nothing in this class checks it
    ''' against how deeply the items actually nest.
    ''' </summary>
    Private depthLimitField As Short
    
    ''' <summary>
    ''' Kept independently of the Item array: assigning either one never updates the other, so
    ''' anything that fills Item must also set NodeCount for the two to agree.
    ''' </summary>
    Private nodeCountField As Integer
    
    ''' <summary>
    ''' Arrays without an XmlElement attribute are written as an Item wrapper element with one child
    ''' per entry, each child named after csDtoTreeRecursiveItem; when the array is Nothing the
    ''' wrapper is not written.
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
    
    ''' <summary>
    ''' Returns the stored array itself, so writing into an element of the result changes this list;
    ''' assign a new array to resize it.
    ''' </summary>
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
''' Table identity attached to each flat csDtoTreeItem; it lacks the DescriptionExtended member that
''' csDtoTreeListTableDetails carries.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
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
''' Tree node in the flat shape: CodePathParent and Depth record where the node sits, so a full tree
''' travels as a single array in csDtoTreeList.Item rather than through nesting.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeItem
    
    ''' <summary>
    ''' A Nothing value is omitted from the XML, so on read an absent parent path comes back as
    ''' Nothing and not as an empty string.
    ''' </summary>
    Private codePathParentField As String
    
    Private codePathField As String
    
    Private descriptionField As String
    
    Private descriptionWithPathField As String
    
    Private categoryField As LS_TREE_NODE_CATEGORY
    
    ''' <summary>
    ''' Each flat item can carry its own table details object; when it is Nothing the Table element
    ''' is omitted.
    ''' </summary>
    Private tableField As csDtoTreeItemTableDetails
    
    ''' <summary>
    ''' Short, like DepthLimit on the recursive list, and defaults to 0 when the element is missing.
    ''' </summary>
    Private depthField As Short
    
    Private isMeasureField As Boolean
    
    Private isSpecialField As Boolean
    
    Private isJoinField As Boolean
    
    ''' <summary>
    ''' Present only on the flat item; the recursive item has no matching member.
    ''' </summary>
    Private isHeaderField As Boolean
    
    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
    
    Private lengthField As Single
    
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
End Class

''' <summary>
''' Table identity for a whole flat list, adding an extended description to the code, user code and
''' description that csDtoTreeItemTableDetails has.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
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
''' Product identity for a flat list: a main Code alongside two further code strings, each stored
''' and written independently.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeListProductDetails
    
    Private codeField As String
    
    ''' <summary>
    ''' Null strings here are omitted from the XML like every other string member, so any of the
    ''' three codes may be absent on its own.
    ''' </summary>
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
''' Container for the flat tree shape: product and table detail objects, the query mode, and an
''' array of items that each locate themselves by parent path and depth.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoTreeList
    
    Private productField As csDtoTreeListProductDetails
    
    Private tableField As csDtoTreeListTableDetails
    
    Private queryModeField As LS_QUERY_MODE
    
    ''' <summary>
    ''' Written as an Item wrapper holding one csDtoTreeItem element per entry; the order of the
    ''' array is the order of the elements.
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
    
    ''' <summary>
    ''' The setter keeps the caller's array reference, so later changes to that array are visible
    ''' through this list.
    ''' </summary>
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
''' Pairs a numeric period with its text form; nothing in the class ties the two, so both must be
''' set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLookupPeriodValueItem
    
    ''' <summary>
    ''' Integer, so it defaults to 0 and is always written, even when never assigned.
    ''' </summary>
    Private periodField As Integer
    
    Private periodDisplayField As String
    
    Public Property Period() As Integer
        Get
            Return Me.periodField
        End Get
        Set
            Me.periodField = value
        End Set
    End Property
    
    Public Property PeriodDisplay() As String
        Get
            Return Me.periodDisplayField
        End Get
        Set
            Me.periodDisplayField = value
        End Set
    End Property
End Class

''' <summary>
''' Lookup entry pairing a code with a current period, held both as a number and as display text.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLookupPeriodReportingCodeItem
    
    Private codeField As String
    
    ''' <summary>
    ''' Value type, so a missing element on read leaves it at 0, not Nothing.
    ''' </summary>
    Private currentPeriodField As Integer
    
    Private currentPeriodDisplayField As String
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property CurrentPeriod() As Integer
        Get
            Return Me.currentPeriodField
        End Get
        Set
            Me.currentPeriodField = value
        End Set
    End Property
    
    Public Property CurrentPeriodDisplay() As String
        Get
            Return Me.currentPeriodDisplayField
        End Get
        Set
            Me.currentPeriodDisplayField = value
        End Set
    End Property
End Class





''' <summary>
''' Lookup entry made of a filter code, an optional icon and an array of strings.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLookupFixedListItem
    
    Private filterCodeField As String
    
    ''' <summary>
    ''' Raw icon bytes; Nothing means no Icon element is written.
    ''' </summary>
    Private iconField() As Byte
    
    Private valueField() As String
    
    Public Property FilterCode() As String
        Get
            Return Me.filterCodeField
        End Get
        Set
            Me.filterCodeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The base64Binary data type makes the serializer write the bytes as base64 text and decode
    ''' them back into a byte array on read.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
    Public Property Icon() As Byte()
        Get
            Return Me.iconField
        End Get
        Set
            Me.iconField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written as a Value wrapper with one child element per string; an empty array yields an empty
    ''' wrapper, while Nothing yields no element.
    ''' </summary>
    Public Property Value() As String()
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' Same layout as csDtoLookupFixedListItem but with no Icon member.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLookupDynamicListItem
    
    Private filterCodeField As String
    
    Private valueField() As String
    
    Public Property FilterCode() As String
        Get
            Return Me.filterCodeField
        End Get
        Set
            Me.filterCodeField = value
        End Set
    End Property
    
    Public Property Value() As String()
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' Column entry made of a description and a Short width.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLookupColumnItem
    
    Private descriptionField As String
    
    ''' <summary>
    ''' Short, so widths above 32767 cannot be stored; it defaults to 0 when not supplied.
    ''' </summary>
    Private widthField As Short
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property Width() As Short
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = value
        End Set
    End Property
End Class


''' <summary>
''' Abstract root for lookup lists: MustInherit blocks direct construction, and the five XmlInclude
''' attributes register the derived types so that an element declared as this type can be written
''' with an xsi:type naming one of them and read back as that subtype. A subtype not named here
''' makes serialization through this base fail.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupDynamicList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupFixedList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupPeriodList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupPeriodValueList)),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupHierarchyList))>  _
Public MustInherit Class csDtoLookupList
    
    ''' <summary>
    ''' The only member of the root class; the serializer writes base-class members before those of
    ''' the subclass, so Dummy is the first element of every derived lookup list.
    ''' </summary>
    Private dummyField As Integer
    
    ''' <summary>
    ''' Integer, so the element is always written with the value 0 unless a caller assigns something
    ''' else.
    ''' </summary>
    Public Property Dummy() As Integer
        Get
            Return Me.dummyField
        End Get
        Set
            Me.dummyField = value
        End Set
    End Property
End Class





End Namespace
