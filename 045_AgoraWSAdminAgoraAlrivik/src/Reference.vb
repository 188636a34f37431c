' Defines data-transfer classes that carry values to and from the web service as XML, in a single
' XML namespace shared by every class. No member computes anything: each public property reads or
' writes one private backing field, and XmlSerializer builds or fills each object through those
' public read/write properties. Larger messages are built by nesting. A record set holds column,
' page, debug and row objects, a field item holds rules, attributes, product and table details,
' and each list class wraps an array of items. Nothing here checks values, so counts, ranges and
' links between objects are whatever the sender supplies.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Namespace Agora.Alrivik


''' <summary>
''' Carries two version strings as text. Nothing parses or compares them, so any format the service
''' sends is kept as it arrives. The XmlType namespace must match the one in the service's schema,
''' or XmlSerializer will not map incoming elements onto this class. Serializable lets the runtime
''' formatters copy the private fields, while XmlSerializer ignores it and uses only the public
''' properties.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoSystemAssembly
    
    ''' <summary>
    ''' Starts as Nothing, and XmlSerializer leaves the element out while it is Nothing.
    ''' </summary>
    Private versionField As String
    
    Private versionBuildField As String
    
    ''' <summary>
    ''' The property name is also the XML element name, so renaming any property here changes the
    ''' wire format and stops values from round-tripping with the service.
    ''' </summary>
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            ' XmlSerializer calls this setter during deserialization, so any validation or
            ' trimming added here would also run on every incoming message.
            Me.versionField = value
        End Set
    End Property
    
    Public Property VersionBuild() As String
        Get
            Return Me.versionBuildField
        End Get
        Set
            ' Stored independently of Version; setting one never changes the other.
            Me.versionBuildField = value
        End Set
    End Property
End Class

''' <summary>
''' One code and description pair, held in an array by csDtoQuerySuperFieldValueList. The two
''' strings are independent, so a pair may carry a code with no description, or the reverse.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoQuerySuperFieldValueItem
    
    Private codeField As String
    
    Private descriptionField As String
    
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
End Class

''' <summary>
''' Wraps an array of value items so the list travels as its own XML type. Item has no XmlElement or
''' XmlArray attribute, so XmlSerializer applies its default array mapping, named after the
''' property.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoQuerySuperFieldValueList
    
    ''' <summary>
    ''' The setter stores the caller's array reference without copying it, so changing that array
    ''' after assignment also changes what this object will serialize.
    ''' </summary>
    Private itemField() As csDtoQuerySuperFieldValueItem
    
    ''' <summary>
    ''' Item stays Nothing when the element is absent from incoming XML and becomes an empty array
    ''' when the element is present with no children, so loops over it must check for Nothing first.
    ''' </summary>
    Public Property Item() As csDtoQuerySuperFieldValueItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Wraps the array of field descriptions. Each item carries its own rules, attributes, product and
''' table details, so one list can describe fields from several tables or products.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoFieldList
    
    Private itemField() As csDtoFieldItem
    
    Public Property Item() As csDtoFieldItem()
        Get
            Return Me.itemField
        End Get
        Set
            ' Stores the reference as given; a Nothing or empty array is accepted.
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Describes one field as a small tree of objects. Text and enum members sit on the item itself,
''' while rule flags, display attributes, product details and table details sit in four nested
''' objects that stay Nothing until set. Reading item.Rules.AllowOutput when Rules was never sent
''' raises NullReferenceException, so test each nested object first.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoFieldItem
    
    ''' <summary>
    ''' A free-text key with no format or uniqueness check. The same kind of string appears as
    ''' csDtoRecordSetColumnItem.CodePath and csDtoFieldRules.DependsOnTableModifierCodePath, but no
    ''' code here links them.
    ''' </summary>
    Private codePathField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' A separately stored string, not built from Description and CodePath, so updating either of
    ''' those leaves this one unchanged.
    ''' </summary>
    Private descriptionWithPathField As String
    
    ''' <summary>
    ''' An enum field starts at the enum's zero value and has no Specified companion, so
    ''' XmlSerializer always writes it. An unset DataType therefore goes out as that zero value, and
    ''' writing a value the enum does not define makes serialization fail.
    ''' </summary>
    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
    
    Private categoryField As LS_FIELD_CATEGORY
    
    Private commentsField As String
    
    ''' <summary>
    ''' Rules, Attributes, Product and Table start as Nothing and are written only when set. Each
    ''' holds a shared reference, so two items given the same Rules object change together.
    ''' </summary>
    Private rulesField As csDtoFieldRules
    
    Private attributesField As csDtoFieldAttributes
    
    Private productField As csDtoFieldItemProductDetails
    
    Private tableField As csDtoFieldItemTableDetails
    
    Public Property CodePath() As String
        Get
            Return Me.codePathField
        End Get
        Set
            Me.codePathField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Description is plain display text with no link to Comments; both may be Nothing.
    ''' </summary>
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
    
    Public Property DataType() As LS_ALCHEMY_FIELD_VARTYPE
        Get
            Return Me.dataTypeField
        End Get
        Set
            Me.dataTypeField = value
        End Set
    End Property
    
    Public Property Category() As LS_FIELD_CATEGORY
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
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
    
    Public Property Rules() As csDtoFieldRules
        Get
            Return Me.rulesField
        End Get
        Set
            Me.rulesField = value
        End Set
    End Property
    
    Public Property Attributes() As csDtoFieldAttributes
        Get
            Return Me.attributesField
        End Get
        Set
            Me.attributesField = value
        End Set
    End Property
    
    Public Property Product() As csDtoFieldItemProductDetails
        Get
            Return Me.productField
        End Get
        Set
            Me.productField = value
        End Set
    End Property
    
    Public Property Table() As csDtoFieldItemTableDetails
        Get
            Return Me.tableField
        End Get
        Set
            Me.tableField = value
        End Set
    End Property
End Class

''' <summary>
''' Groups the per-field rule flags and modes. Every member is a value type or a string with no
''' Specified companion, so each Boolean is always written. An unset flag goes out as False rather
''' than being left out, and the receiver cannot tell it from a deliberate False.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoFieldRules
    
    Private filterModeField As LS_FIELD_FILTER_MODE
    
    ''' <summary>
    ''' Holds a code path as text. No code here resolves it against any csDtoFieldItem.CodePath, so
    ''' a path that names no field is kept as sent.
    ''' </summary>
    Private dependsOnTableModifierCodePathField As String
    
    ''' <summary>
    ''' The Boolean flags from here down are stored independently. Nothing stops any combination,
    ''' such as IsJoin and IsJoinLookup both True, so any rule between them must live where these
    ''' objects are filled or read.
    ''' </summary>
    Private isLookupDriverField As Boolean
    
    Private isJoinField As Boolean
    
    Private isJoinLookupField As Boolean
    
    Private isHeaderField As Boolean
    
    Private allowLikeSearchesField As Boolean
    
    Private allowComparisonOperatorsField As Boolean
    
    Private allowSegmentsField As Boolean
    
    Private allowHierarchiesField As Boolean
    
    Private allowMultipleFiltersField As Boolean
    
    Private allowOutputField As Boolean
    
    ''' <summary>
    ''' Like FilterMode, an enum that is always written and defaults to its zero value when never
    ''' set.
    ''' </summary>
    Private consolidationField As LS_FIELD_CONSOLIDATION
    
    Public Property FilterMode() As LS_FIELD_FILTER_MODE
        Get
            Return Me.filterModeField
        End Get
        Set
            Me.filterModeField = value
        End Set
    End Property
    
    Public Property DependsOnTableModifierCodePath() As String
        Get
            Return Me.dependsOnTableModifierCodePathField
        End Get
        Set
            Me.dependsOnTableModifierCodePathField = value
        End Set
    End Property
    
    Public Property IsLookupDriver() As Boolean
        Get
            Return Me.isLookupDriverField
        End Get
        Set
            Me.isLookupDriverField = value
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
    
    Public Property IsJoinLookup() As Boolean
        Get
            Return Me.isJoinLookupField
        End Get
        Set
            Me.isJoinLookupField = value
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
    
    Public Property AllowLikeSearches() As Boolean
        Get
            Return Me.allowLikeSearchesField
        End Get
        Set
            Me.allowLikeSearchesField = value
        End Set
    End Property
    
    Public Property AllowComparisonOperators() As Boolean
        Get
            Return Me.allowComparisonOperatorsField
        End Get
        Set
            Me.allowComparisonOperatorsField = value
        End Set
    End Property
    
    Public Property AllowSegments() As Boolean
        Get
            Return Me.allowSegmentsField
        End Get
        Set
            Me.allowSegmentsField = value
        End Set
    End Property
    
    Public Property AllowHierarchies() As Boolean
        Get
            Return Me.allowHierarchiesField
        End Get
        Set
            Me.allowHierarchiesField = value
        End Set
    End Property
    
    Public Property AllowMultipleFilters() As Boolean
        Get
            Return Me.allowMultipleFiltersField
        End Get
        Set
            Me.allowMultipleFiltersField = value
        End Set
    End Property
    
    Public Property AllowOutput() As Boolean
        Get
            Return Me.allowOutputField
        End Get
        Set
            Me.allowOutputField = value
        End Set
    End Property
    
    Public Property Consolidation() As LS_FIELD_CONSOLIDATION
        Get
            Return Me.consolidationField
        End Get
        Set
            Me.consolidationField = value
        End Set
    End Property
End Class

''' <summary>
''' Display and typing details for one field: two Boolean flags, three Short sizes, an extended text
''' and a lookup category. All members are value types except Extended, so only Extended can be left
''' out of the XML.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoFieldAttributes
    
    Private isMeasureField As Boolean
    
    Private isSpecialField As Boolean
    
    ''' <summary>
    ''' DecimalPlaces, MaxLength and Depth are 16-bit Short values, from -32768 to 32767. A wider
    ''' value such as 40000 cannot be stored, because the conversion raises OverflowException before
    ''' the setter runs. Negative values are not rejected.
    ''' </summary>
    Private decimalPlacesField As Short
    
    Private maxLengthField As Short
    
    Private depthField As Short
    
    ''' <summary>
    ''' Extended is opaque text that this class neither parses nor checks.
    ''' </summary>
    Private extendedField As String
    
    ''' <summary>
    ''' An enum value that is always serialized. Its zero member is what an item built in code sends
    ''' when LookupCategory is never assigned.
    ''' </summary>
    Private lookupCategoryField As LS_LOOKUP_CATEGORY
    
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
    
    Public Property DecimalPlaces() As Short
        Get
            Return Me.decimalPlacesField
        End Get
        Set
            Me.decimalPlacesField = value
        End Set
    End Property
    
    Public Property MaxLength() As Short
        Get
            Return Me.maxLengthField
        End Get
        Set
            Me.maxLengthField = value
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
    
    Public Property Extended() As String
        Get
            Return Me.extendedField
        End Get
        Set
            Me.extendedField = value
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
''' Identifies the product and fenteno that a field belongs to. All four members are strings and
''' can be Nothing.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoFieldItemProductDetails
    
    ''' <summary>
    ''' Code and Description are stored separately; neither is derived from the other, and neither
    ''' falls back to the other when Nothing.
    ''' </summary>
    Private codeField As String
    
    ''' <summary>
    ''' FentenoCode and AlriVikubCode are further codes kept exactly as sent, with nothing here
    ''' tying them to Code.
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
''' Table identity attached to a csDtoFieldItem: a Code, a separate UserCode, and a short and an
''' extended description. All four are independent strings with no cross-checks.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoFieldItemTableDetails
    
    Private codeField As String
    
    ''' <summary>
    ''' Kept apart from Code, so a caller showing table names must pick which one to display;
    ''' neither is substituted for the other when Nothing.
    ''' </summary>
    Private userCodeField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' DescriptionExtended does not include Description automatically; a caller wanting both must
    ''' combine them.
    ''' </summary>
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
''' One row of a record set: a category tag plus the row's cell values. The row does not carry its
''' own column names, so matching values to headers depends on position.
''' </summary>
<System.Serializable(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoRecordSetItem
    
    ''' <summary>
    ''' An enum that is always written, even when never assigned.
    ''' </summary>
    Private categoryField As LS_RECORDSET_ROW_CATAGORY
    
    ''' <summary>
    ''' Elements are typed as Object, so XmlSerializer marks each element with its runtime type and
    ''' can only handle types it knows, such as strings, numbers, Boolean and Date. Putting another
    ''' kind of object in the array makes serialization throw. Nothing here ties the array length to
    ''' ColumnCount or to the column list.
    ''' </summary>
    Private valueField() As Object
    
    Public Property Category() As LS_RECORDSET_ROW_CATAGORY
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property
    
    Public Property Value() As Object()
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class

''' <summary>
''' Diagnostic details for a record-set query: an on/off flag, the SQL text and a timing, all stored
''' as sent.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoRecordDebug
    
    Private activeField As Boolean
    
    ''' <summary>
    ''' Plain text; nothing in this class runs, parses or checks it.
    ''' </summary>
    Private sqlStatementField As String
    
    ''' <summary>
    ''' A Double stored without rounding or unit conversion, and always serialized, so an unset
    ''' value goes out as 0.
    ''' </summary>
    Private queryTimeSecField As Double
    
    Public Property Active() As Boolean
        Get
            Return Me.activeField
        End Get
        Set
            Me.activeField = value
        End Set
    End Property
    
    Public Property SqlStatement() As String
        Get
            Return Me.sqlStatementField
        End Get
        Set
            Me.sqlStatementField = value
        End Set
    End Property
    
    Public Property QueryTimeSec() As Double
        Get
            Return Me.queryTimeSecField
        End Get
        Set
            Me.queryTimeSecField = value
        End Set
    End Property
End Class

''' <summary>
''' Paging state for a record set: an on/off flag, a page number, rows per page, a last-page flag
''' and a string handle.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoRecordSetPage
    
    Private activeField As Boolean
    
    ''' <summary>
    ''' No and RowsPerPage are Integers with no checks, so zero or negative values pass through
    ''' unchanged, and nothing here fixes whether No counts from 0 or from 1.
    ''' </summary>
    Private noField As Integer
    
    Private rowsPerPageField As Integer
    
    ''' <summary>
    ''' LastPage is stored, not computed from No, RowsPerPage and the row count. A caller that
    ''' changes paging must set it too.
    ''' </summary>
    Private lastPageField As Boolean
    
    ''' <summary>
    ''' An opaque string; this class never reads or builds it, only carries it.
    ''' </summary>
    Private handleField As String
    
    Public Property Active() As Boolean
        Get
            Return Me.activeField
        End Get
        Set
            Me.activeField = value
        End Set
    End Property
    
    Public Property No() As Integer
        Get
            Return Me.noField
        End Get
        Set
            Me.noField = value
        End Set
    End Property
    
    Public Property RowsPerPage() As Integer
        Get
            Return Me.rowsPerPageField
        End Get
        Set
            Me.rowsPerPageField = value
        End Set
    End Property
    
    Public Property LastPage() As Boolean
        Get
            Return Me.lastPageField
        End Get
        Set
            Me.lastPageField = value
        End Set
    End Property
    
    Public Property Handle() As String
        Get
            Return Me.handleField
        End Get
        Set
            Me.handleField = value
        End Set
    End Property
End Class

''' <summary>
''' Describes one output column: a code path, header and description text, the data type, a numeric
''' flag and a length.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoRecordSetColumnItem

    Private codePathField As String

    ''' <summary>
    ''' Header and Description are separate strings; a Nothing header does not fall back to the
    ''' description.
    ''' </summary>
    Private headerField As String

    Private descriptionField As String

    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE

    ''' <summary>
    ''' Stored separately from DataType, so the two can disagree; nothing here derives one from the
    ''' other.
    ''' </summary>
    Private isNumericField As Boolean

    ''' <summary>
    ''' An Integer with no range check, so 0 or a negative length is accepted.
    ''' </summary>
    Private lengthField As Integer

    Public Property CodePath() As String
        Get
            Return Me.codePathField
        End Get
        Set
            Me.codePathField = value
        End Set
    End Property

    Public Property Header() As String
        Get
            Return Me.headerField
        End Get
        Set
            Me.headerField = value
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

    Public Property DataType() As LS_ALCHEMY_FIELD_VARTYPE
        Get
            Return Me.dataTypeField
        End Get
        Set
            Me.dataTypeField = value
        End Set
    End Property

    ''' <summary>
    ''' Inside this class, an unqualified IsNumeric refers to this property, so the Visual Basic
    ''' IsNumeric function must be called as Information.IsNumeric here.
    ''' </summary>
    Public Property IsNumeric() As Boolean
        Get
            Return Me.isNumericField
        End Get
        Set
            Me.isNumericField = value
        End Set
    End Property

    Public Property Length() As Integer
        Get
            Return Me.lengthField
        End Get
        Set
            Me.lengthField = value
        End Set
    End Property
End Class

''' <summary>
''' Wraps the column descriptions for a record set. Their order is the only order the receiver gets,
''' because arrays keep element order through serialization.
''' </summary>
<System.Serializable(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoRecordSetColumnList
    
    Private itemField() As csDtoRecordSetColumnItem
    
    Public Property Item() As csDtoRecordSetColumnItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Top-level query result. It holds a product code and query mode, then columns, paging, debug data
''' and rows as nested members, each of which stays Nothing until set. A reader should check
''' Columns, Page, Debug and Item for Nothing before walking into them.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoRecordSet
    
    Private productCodeField As String
    
    Private queryModeField As LS_ALCHEMY_QUERY_MODE
    
    ''' <summary>
    ''' A Short stored on its own and not computed from Columns.Item. For example, three entries in
    ''' Columns.Item with ColumnCount left at 2 are sent exactly like that, so a caller that edits
    ''' the columns must update this too.
    ''' </summary>
    Private columnCountField As Short
    
    Private columnsField As csDtoRecordSetColumnList
    
    Private pageField As csDtoRecordSetPage
    
    Private debugField As csDtoRecordDebug
    
    ''' <summary>
    ''' The rows as an array of csDtoRecordSetItem. It may be Nothing or empty, and it is stored by
    ''' reference without a copy.
    ''' </summary>
    Private itemField() As csDtoRecordSetItem
    
    Public Property ProductCode() As String
        Get
            Return Me.productCodeField
        End Get
        Set
            Me.productCodeField = value
        End Set
    End Property
    
    Public Property QueryMode() As LS_ALCHEMY_QUERY_MODE
        Get
            Return Me.queryModeField
        End Get
        Set
            Me.queryModeField = value
        End Set
    End Property
    
    Public Property ColumnCount() As Short
        Get
            Return Me.columnCountField
        End Get
        Set
            Me.columnCountField = value
        End Set
    End Property
    
    Public Property Columns() As csDtoRecordSetColumnList
        Get
            Return Me.columnsField
        End Get
        Set
            Me.columnsField = value
        End Set
    End Property
    
    Public Property Page() As csDtoRecordSetPage
        Get
            Return Me.pageField
        End Get
        Set
            Me.pageField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Because this property is named Debug, an unqualified Debug inside this class refers to it,
    ''' and the System.Diagnostics Debug class must be written with its full name here.
    ''' </summary>
    Public Property Debug() As csDtoRecordDebug
        Get
            Return Me.debugField
        End Get
        Set
            Me.debugField = value
        End Set
    End Property
    
    Public Property Item() As csDtoRecordSetItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' Wraps hierarchy nodes as a flat array, in the order they were added or received.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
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

''' <summary>
''' One node of a hierarchy sent as a flat record. The nodes carry NodeID and ParentID as plain
''' Integers, and nothing here links them into a tree, checks that a ParentID matches another node's
''' NodeID, or rules out cycles.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoTreeHierarchyItem
    
    ''' <summary>
    ''' An Integer rather than an enum, unlike Category on other classes here, so any value passes.
    ''' </summary>
    Private categoryField As Integer
    
    Private nodeIDField As Integer
    
    Private parentIDField As Integer
    
    ''' <summary>
    ''' NodeType and NodeSubType are Short values with no check against any set of allowed codes.
    ''' </summary>
    Private nodeTypeField As Short
    
    Private nodeSubTypeField As Short
    
    Private codeField As String
    
    Private titleField As String
    
    Private commentsField As String
    
    ''' <summary>
    ''' Link1ID, Link2ID, Other and Other2 are Integers that are always serialized, so an unset one
    ''' goes out as 0, the same as a real 0.
    ''' </summary>
    Private link1IDField As Integer
    
    Private link2IDField As Integer
    
    Private otherField As Integer
    
    ''' <summary>
    ''' Plain text; nothing here fills it in when the node changes.
    ''' </summary>
    Private modifiedByField As String
    
    ''' <summary>
    ''' Date is a value type, so an unset Modified is still written, as Date's default value, and
    ''' this class cannot tell it apart from a real timestamp.
    ''' </summary>
    Private modifiedField As Date
    
    ''' <summary>
    ''' A Short here but a Boolean on csDtoDictionaryItem, so copying between them needs a
    ''' conversion. In Visual Basic, CShort(True) gives -1, not 1.
    ''' </summary>
    Private lockedField As Short
    
    Private passwordField As String
    
    Private other2Field As Integer
    
    ''' <summary>
    ''' Stored exactly as sent; this class computes no checksum.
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
''' One dictionary entry: a code, a comment, audit names and times, a lock flag, and descriptions
''' held as a string array.
''' </summary>
<System.Serializable(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoDictionaryItem
    
    Private codeField As String
    
    Private commentField As String
    
    ''' <summary>
    ''' CreatedBy and UpdatedBy are plain strings that nothing here sets automatically.
    ''' </summary>
    Private createdByField As String
    
    Private updatedByField As String
    
    ''' <summary>
    ''' Created and Updated are Date values that are always written. Nothing checks that Updated is
    ''' not earlier than Created.
    ''' </summary>
    Private createdField As Date
    
    Private updatedField As Date
    
    ''' <summary>
    ''' A Boolean that is always serialized, so an unlocked entry and one whose flag was never set
    ''' look the same.
    ''' </summary>
    Private lockedField As Boolean
    
    ''' <summary>
    ''' A String array, not a single string, so readers must index it and handle Nothing or an empty
    ''' array. Nothing here fixes which index holds which text.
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
''' Wraps dictionary entries. Duplicate Code values are not detected, so a lookup by code may match
''' more than one entry.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
''' One language entry: a position, an enum id, two descriptions and the font settings for that
''' language.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoLanguageItem
    
    ''' <summary>
    ''' Index and Id are independent, and nothing ties Index to the item's position in
    ''' csDtoLanguageList.Item.
    ''' </summary>
    Private indexField As Short
    
    Private idField As LS_LANGUAGE
    
    Private descriptionField As String
    
    Private internalDescriptionField As String
    
    Private fontNameField As String
    
    Private fontNameFixedWidthField As String
    
    ''' <summary>
    ''' An array of font names that may be Nothing or empty. Order is kept through serialization, so
    ''' any preference order depends on position.
    ''' </summary>
    Private fontNameAlternativesField() As String
    
    Private fontCharSetField As Short
    
    ''' <summary>
    ''' A Single, so a size such as 8.25 is stored exactly, but 0.1 is only approximated.
    ''' </summary>
    Private fontSizeMinField As Single
    
    ''' <summary>
    ''' Always serialized, so an unset flag reads as False on the receiving side.
    ''' </summary>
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
''' Holds the language entries together with a default language id.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoLanguageList
    
    ''' <summary>
    ''' Nothing checks that any element of Item has this Id, so looking up the default language by
    ''' Id can find no match.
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
''' Wraps a single string so that translation parameters travel as an array of typed elements rather
''' than bare strings.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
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
''' One translation entry: a code, its translated text, an ordered parameter array and a shortcut
''' string.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoTranslationItem
    
    Private codeField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' Parameters keep their array order through serialization, so position is the only order the
    ''' receiver gets. The array may be Nothing.
    ''' </summary>
    Private parmsField() As csDtoTranslationParms
    
    ''' <summary>
    ''' Plain text that this class never checks against csDtoLanguageItem.ShortCutsAreInBrackets.
    ''' </summary>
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
''' A set of translations for one language, identified by LangaugeId.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoTranslateList
    
    ''' <summary>
    ''' The property name LangaugeId is also the XML element name, so renaming it changes what the
    ''' service must send.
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
''' Pairs a table code with an array of recursive items. The array may be Nothing or empty and is
''' stored by reference, so later edits to the caller's array show up here.
''' </summary>
<System.Serializable(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "2.0.50727.42"),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class csDtoTreeRecursiveBranch
    
    ''' <summary>
    ''' TableCode is plain text; no code here checks it against csDtoFieldItemTableDetails.Code.
    ''' </summary>
    Private tableCodeField As String
    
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
End Namespace
