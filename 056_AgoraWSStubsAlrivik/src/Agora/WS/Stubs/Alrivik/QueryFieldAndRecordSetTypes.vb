Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic

Namespace Global.Agora.WS.Stubs.Alrivik
''' <summary>
''' XmlType places this type in the service namespace URI given here, and every class in this file
''' repeats the same URI. If it changes in one class only, that type's elements stop matching the
''' service schema. SerializableAttribute lets binary formatters copy the private fields by field
''' name, so renaming a backing field breaks data stored that way. XmlSerializer, by contrast, reads
''' and writes the public properties. Setters here store whatever they get, including Nothing, with
''' no checks.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQuerySuperFieldValueItem
    
    Private codePathField As String
    
    Private codeField As String
    
    Private descriptionField As String
    
    Public Property CodePath() As String
        Get
            Return Me.codePathField
        End Get
        Set
            Me.codePathField = value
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
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoFieldList
    
    ''' <summary>
    ''' When Item is Nothing, the serializer leaves the element out, and it comes back as Nothing.
    ''' An empty array is written as an empty Item element and comes back as a zero-length array.
    ''' Readers must therefore handle both Nothing and empty.
    ''' </summary>
    Private itemField() As csDtoFieldItem
    
    Public Property Item() As csDtoFieldItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class

''' <summary>
''' The serializer writes properties in declaration order. The service schema may expect that
''' sequence, so reordering these properties changes the message even when no value changes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoFieldItem
    
    Private codePathField As String
    
    Private descriptionField As String
    
    Private descriptionWithPathField As String
    
    ''' <summary>
    ''' The serializer writes enum values by member name. A numeric value with no named member
    ''' cannot be serialized, and an unset field holds zero.
    ''' </summary>
    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
    
    Private categoryField As LS_FIELD_CATEGORY
    
    Private commentsField As String
    
    ''' <summary>
    ''' When this is Nothing, the Rules element is omitted. Readers must check it before reading any
    ''' of its flags.
    ''' </summary>
    Private rulesField As csDtoFieldRules
    
    ''' <summary>
    ''' When this is Nothing, the Attributes element is omitted, and none of its Short or Boolean
    ''' members are sent.
    ''' </summary>
    Private attributesField As csDtoFieldAttributes
    
    ''' <summary>
    ''' When this is Nothing, the Product element is omitted.
    ''' </summary>
    Private productField As csDtoFieldItemProductDetails
    
    ''' <summary>
    ''' When this is Nothing, the Table element is omitted.
    ''' </summary>
    Private tableField As csDtoFieldItemTableDetails
    
    ''' <summary>
    ''' The strings are written as string elements inside a DefaultValue wrapper. A Nothing entry is
    ''' written as a nil element, so each entry keeps its position.
    ''' </summary>
    Private defaultValueField() As String
    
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
    
    Public Property DefaultValue() As String()
        Get
            Return Me.defaultValueField
        End Get
        Set
            Me.defaultValueField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoFieldRules
    
    ''' <summary>
    ''' This is an enum written by member name, and it is always written.
    ''' </summary>
    Private filterModeField As LS_FIELD_FILTER_MODE
    
    ''' <summary>
    ''' This is a plain String. Nothing here checks that it names a field that actually exists.
    ''' </summary>
    Private dependsOnTableModifierCodePathField As String
    
    ''' <summary>
    ''' Value-type properties in these classes have no Specified companion, so they are always
    ''' written. An unset flag goes out as false, and the receiver cannot tell it from an explicit
    ''' false.
    ''' </summary>
    Private isLookupDriverField As Boolean
    
    Private isJoinField As Boolean
    
    Private isJoinLookupField As Boolean
    
    Private isHeaderField As Boolean
    
    Private isManadtoryFilterField As Boolean
    
    Private allowLikeSearchesField As Boolean
    
    Private allowComparisonOperatorsField As Boolean
    
    Private allowSegmentsField As Boolean
    
    Private allowHierarchiesField As Boolean
    
    Private allowMultipleFiltersField As Boolean
    
    Private allowOutputField As Boolean
    
    Private allowALLField As Boolean
    
    ''' <summary>
    ''' This is an enum written by member name. It is always written, so an unset field sends the
    ''' member for zero, if one exists.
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
    
    ''' <summary>
    ''' The XML element is named after the property, so this exact spelling is part of the message
    ''' format. Renaming it means the value no longer reaches the service or comes back from it.
    ''' </summary>
    Public Property IsManadtoryFilter() As Boolean
        Get
            Return Me.isManadtoryFilterField
        End Get
        Set
            Me.isManadtoryFilterField = value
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
    
    Public Property AllowALL() As Boolean
        Get
            Return Me.allowALLField
        End Get
        Set
            Me.allowALLField = value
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoFieldAttributes
    
    Private isMeasureField As Boolean
    
    Private isSpecialField As Boolean
    
    Private isUniqueCodeField As Boolean
    
    Private isCombinationFieldField As Boolean
    
    ''' <summary>
    ''' Short limits the value to -32768 through 32767. An incoming number outside that range makes
    ''' deserialization fail rather than wrap around.
    ''' </summary>
    Private decimalPlacesField As Short
    
    ''' <summary>
    ''' This is a Short like DecimalPlaces, so it has the same range limit. Assigning a larger
    ''' Integer compiles under Option Strict Off and throws at run time.
    ''' </summary>
    Private maxLengthField As Short
    
    ''' <summary>
    ''' This is also Short, so the range and overflow rules of DecimalPlaces apply here too.
    ''' </summary>
    Private depthField As Short
    
    Private extendedField As String
    
    ''' <summary>
    ''' This is an enum written by member name, and it is always written.
    ''' </summary>
    Private lookupCategoryField As LS_LOOKUP_CATEGORY
    
    Private categoryCodeField As String
    
    ''' <summary>
    ''' This is a plain String. Nothing here checks that it names an existing field.
    ''' </summary>
    Private relatedFieldField As String
    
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
    
    Public Property IsUniqueCode() As Boolean
        Get
            Return Me.isUniqueCodeField
        End Get
        Set
            Me.isUniqueCodeField = value
        End Set
    End Property
    
    Public Property IsCombinationField() As Boolean
        Get
            Return Me.isCombinationFieldField
        End Get
        Set
            Me.isCombinationFieldField = value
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
    
    Public Property CategoryCode() As String
        Get
            Return Me.categoryCodeField
        End Get
        Set
            Me.categoryCodeField = value
        End Set
    End Property
    
    Public Property RelatedField() As String
        Get
            Return Me.relatedFieldField
        End Get
        Set
            Me.relatedFieldField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoFieldItemProductDetails
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoFieldItemTableDetails
    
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoFieldCodePathItem
    
    Private codePathField As String
    
    Public Property CodePath() As String
        Get
            Return Me.codePathField
        End Get
        Set
            Me.codePathField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoFieldCodePathList
    
    ''' <summary>
    ''' This follows the same Nothing-versus-empty array rule.
    ''' </summary>
    Private itemField() As csDtoFieldCodePathItem
    
    Public Property Item() As csDtoFieldCodePathItem()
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
Public Class csDtoQueryLookupSQLGroupingItem
    
    ''' <summary>
    ''' This is always written and is 0 when unset. Nothing here checks that group numbers are
    ''' unique.
    ''' </summary>
    Private groupIDField As Integer
    
    Private codePathField As String
    
    Private isRangeField As Boolean
    
    Private isManditoryField As Boolean
    
    ''' <summary>
    ''' This uses the same enum as csDtoFieldItem.DataType, so values copy between the two without
    ''' conversion.
    ''' </summary>
    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
    
    Private queryModeField As LS_ALCHEMY_QUERY_MODE
    
    Private isSuperFieldField As Boolean
    
    Private isToValueField As Boolean
    
    ''' <summary>
    ''' When this array is Nothing, the element is omitted. An empty array gives an empty wrapper,
    ''' and readers see those two cases differently.
    ''' </summary>
    Private filterValueField() As String
    
    ''' <summary>
    ''' The same wrapping applies as for FilterValue. No code here ties the length of Tag to the
    ''' length of FilterValue.
    ''' </summary>
    Private tagField() As String
    
    Private errorOccuredField As Boolean
    
    Private errorMessageField As String
    
    Public Property GroupID() As Integer
        Get
            Return Me.groupIDField
        End Get
        Set
            Me.groupIDField = value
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
    
    Public Property IsRange() As Boolean
        Get
            Return Me.isRangeField
        End Get
        Set
            Me.isRangeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The element name comes from this property name, so it must keep this exact spelling to match
    ''' the service.
    ''' </summary>
    Public Property IsManditory() As Boolean
        Get
            Return Me.isManditoryField
        End Get
        Set
            Me.isManditoryField = value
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
    
    Public Property QueryMode() As LS_ALCHEMY_QUERY_MODE
        Get
            Return Me.queryModeField
        End Get
        Set
            Me.queryModeField = value
        End Set
    End Property
    
    Public Property IsSuperField() As Boolean
        Get
            Return Me.isSuperFieldField
        End Get
        Set
            Me.isSuperFieldField = value
        End Set
    End Property
    
    Public Property IsToValue() As Boolean
        Get
            Return Me.isToValueField
        End Get
        Set
            Me.isToValueField = value
        End Set
    End Property
    
    Public Property FilterValue() As String()
        Get
            Return Me.filterValueField
        End Get
        Set
            Me.filterValueField = value
        End Set
    End Property
    
    Public Property Tag() As String()
        Get
            Return Me.tagField
        End Get
        Set
            Me.tagField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The element name comes from this property name, so this spelling has to stay as it is.
    ''' </summary>
    Public Property ErrorOccured() As Boolean
        Get
            Return Me.errorOccuredField
        End Get
        Set
            Me.errorOccuredField = value
        End Set
    End Property
    
    Public Property ErrorMessage() As String
        Get
            Return Me.errorMessageField
        End Get
        Set
            Me.errorMessageField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryLookupSQLGroupingList
    
    ''' <summary>
    ''' This flag is not derived from the ErrorOccured flags of the entries in Item. The list flag
    ''' and the entry flags can disagree unless the sender sets both.
    ''' </summary>
    Private errorsDetectedField As Boolean
    
    ''' <summary>
    ''' This is set on its own, apart from Item. No code here keeps it equal to the number of
    ''' entries in Item, and the serializer writes whatever both hold, even when they disagree.
    ''' </summary>
    Private numberOfGroupsField As Integer
    
    ''' <summary>
    ''' This follows the same Nothing-versus-empty array rule, and its length is not checked against
    ''' NumberOfGroups.
    ''' </summary>
    Private itemField() As csDtoQueryLookupSQLGroupingItem
    
    Public Property ErrorsDetected() As Boolean
        Get
            Return Me.errorsDetectedField
        End Get
        Set
            Me.errorsDetectedField = value
        End Set
    End Property
    
    Public Property NumberOfGroups() As Integer
        Get
            Return Me.numberOfGroupsField
        End Get
        Set
            Me.numberOfGroupsField = value
        End Set
    End Property
    
    Public Property Item() As csDtoQueryLookupSQLGroupingItem()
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
Public Class csDtoQuerySqlItem
    
    ''' <summary>
    ''' The serializer escapes XML special characters in the statement text, so a less-than sign
    ''' travels as an entity and arrives unchanged. Nothing here checks or alters the SQL.
    ''' </summary>
    Private sQLstatementField As String
    
    Public Property SQLstatement() As String
        Get
            Return Me.sQLstatementField
        End Get
        Set
            Me.sQLstatementField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQuerySqlList
    
    ''' <summary>
    ''' Because this is a Boolean, it is always written. If it is never set, the service receives
    ''' false.
    ''' </summary>
    Private abortOnErrorsField As Boolean
    
    ''' <summary>
    ''' This follows the same Nothing-versus-empty array rule.
    ''' </summary>
    Private itemField() As csDtoQuerySqlItem
    
    Public Property AbortOnErrors() As Boolean
        Get
            Return Me.abortOnErrorsField
        End Get
        Set
            Me.abortOnErrorsField = value
        End Set
    End Property
    
    Public Property Item() As csDtoQuerySqlItem()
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
Public Class csDtoRecordSetList
    
    Private errorsDetectedField As Boolean
    
    ''' <summary>
    ''' When this is Nothing, no Item element is written. Readers must not assume at least one
    ''' record set, even when ErrorsDetected is false.
    ''' </summary>
    Private itemField() As csDtoRecordSet
    
    ''' <summary>
    ''' This is an array of lists, so the XML nests twice. A Feedback wrapper holds one
    ''' csDtoQueryFeedBackList element per entry, and each of those holds its own Item wrapper
    ''' around csDtoQueryFeedBackItem elements. Readers must walk both levels and handle Nothing at
    ''' each one.
    ''' </summary>
    Private feedbackField() As csDtoQueryFeedBackList
    
    Public Property ErrorsDetected() As Boolean
        Get
            Return Me.errorsDetectedField
        End Get
        Set
            Me.errorsDetectedField = value
        End Set
    End Property
    
    Public Property Item() As csDtoRecordSet()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    
    Public Property Feedback() As csDtoQueryFeedBackList()
        Get
            Return Me.feedbackField
        End Get
        Set
            Me.feedbackField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoRecordSet
    
    Private productCodeField As String
    
    Private queryModeField As LS_ALCHEMY_QUERY_MODE
    
    ''' <summary>
    ''' Short caps the count at 32767. Because Option Strict Off allows implicit narrowing,
    ''' assigning an Integer such as 40000 here compiles and then throws OverflowException at run
    ''' time. Nothing in this class keeps this value equal to the length of Columns.Item.
    ''' </summary>
    Private columnCountField As Short
    
    ''' <summary>
    ''' This is a single list object, not an array. When it is Nothing, the Columns element is
    ''' omitted, and readers must check for that before reaching Item.
    ''' </summary>
    Private columnsField As csDtoRecordSetColumnList
    
    Private pageField As csDtoRecordSetPage
    
    ''' <summary>
    ''' When this is Nothing, the Debug element is left out of the XML.
    ''' </summary>
    Private debugField As csDtoRecordDebug
    
    ''' <summary>
    ''' This follows the same array rule. When it is empty, the record set has no rows, but Columns
    ''' may still be filled.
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoRecordSetColumnList
    
    ''' <summary>
    ''' This follows the same array rule as the other Item arrays: Nothing means the element is
    ''' omitted, and an empty array means an empty wrapper.
    ''' </summary>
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoRecordSetColumnItem
    
    Private codePathField As String
    
    Private headerField As String
    
    Private descriptionField As String
    
    Private descriptionWithPathField As String
    
    Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
    
    ''' <summary>
    ''' This is always written. Nothing here keeps it consistent with DataType.
    ''' </summary>
    Private isNumericField As Boolean
    
    ''' <summary>
    ''' Unlike MaxLength in csDtoFieldAttributes, this is an Integer. Copying a value from here into
    ''' a Short property can overflow once it passes 32767.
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoRecordSetPage
    
    ''' <summary>
    ''' This is always written and is false when unset.
    ''' </summary>
    Private activeField As Boolean
    
    ''' <summary>
    ''' This is always written and is 0 when unset. Nothing here checks it against RowsPerPage or
    ''' LastPage.
    ''' </summary>
    Private noField As Integer
    
    Private rowsPerPageField As Integer
    
    Private lastPageField As Boolean
    
    ''' <summary>
    ''' This is kept as text with no format check. When it is Nothing, the element is omitted from
    ''' the XML.
    ''' </summary>
    Private handleField As String
    
    ''' <summary>
    ''' This is always written, so an unset value goes out as false.
    ''' </summary>
    Private manualCloseField As Boolean
    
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
    
    Public Property ManualClose() As Boolean
        Get
            Return Me.manualCloseField
        End Get
        Set
            Me.manualCloseField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoRecordDebug
    
    ''' <summary>
    ''' This is always written. Nothing here ties it to whether SqlStatement is filled.
    ''' </summary>
    Private activeField As Boolean
    
    ''' <summary>
    ''' The same escaping applies as for csDtoQuerySqlItem.SQLstatement. The text is carried as a
    ''' plain string.
    ''' </summary>
    Private sqlStatementField As String
    
    ''' <summary>
    ''' This is written as xsd:double, with NaN and the infinities written as NaN and INF. The value
    ''' is stored as given, with no rounding.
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoRecordSetItem
    
    ''' <summary>
    ''' This is an enum written by member name. A value with no named member cannot be serialized.
    ''' </summary>
    Private categoryField As LS_RECORDSET_ROW_CATAGORY
    
    ''' <summary>
    ''' Each cell is written as its own element carrying an xsi:type attribute, so the reader
    ''' rebuilds the runtime type of each value from the XML. A cell holding Nothing goes out as a
    ''' nil element and keeps its position. A cell whose type the serializer was not told about
    ''' cannot be written at all, and the whole response fails.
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
    
    ''' <summary>
    ''' No code here ties the length of Value to ColumnCount or to the number of entries in
    ''' Columns.Item. Anyone reading cells by column position must check the bounds first.
    ''' </summary>
    Public Property Value() As Object()
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryFeedBackList
    
    ''' <summary>
    ''' Nothing means no element and empty means an empty wrapper, the same as the other Item
    ''' arrays.
    ''' </summary>
    Private itemField() As csDtoQueryFeedBackItem
    
    Public Property Item() As csDtoQueryFeedBackItem()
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
Public Class csDtoQueryFeedBackItem
    
    Private codeField As String
    
    ''' <summary>
    ''' This is an enum written by member name. An unset field holds zero and must match a named
    ''' member to serialize.
    ''' </summary>
    Private categoryField As LS_QUERY_FEEDBACK_CAT
    
    Private userMessageField As String
    
    Private developerMessageField As String
    
    ''' <summary>
    ''' Short holds at most 32767. Nothing here checks that the index falls within any list.
    ''' </summary>
    Private indexField As Short
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property Category() As LS_QUERY_FEEDBACK_CAT
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property
    
    Public Property UserMessage() As String
        Get
            Return Me.userMessageField
        End Get
        Set
            Me.userMessageField = value
        End Set
    End Property
    
    Public Property DeveloperMessage() As String
        Get
            Return Me.developerMessageField
        End Get
        Set
            Me.developerMessageField = value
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryList
    
    ''' <summary>
    ''' As in csDtoQuerySqlList, this is always written and goes out as false when unset.
    ''' </summary>
    Private abortOnErrorsField As Boolean
    
    ''' <summary>
    ''' This follows the same Nothing-versus-empty array rule.
    ''' </summary>
    Private itemField() As csDtoQueryItem
    
    Public Property AbortOnErrors() As Boolean
        Get
            Return Me.abortOnErrorsField
        End Get
        Set
            Me.abortOnErrorsField = value
        End Set
    End Property
    
    Public Property Item() As csDtoQueryItem()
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
Public Class csDtoQueryItem
    
    ''' <summary>
    ''' LS_QUERY_MODE is a different enum from the LS_ALCHEMY_QUERY_MODE used by csDtoRecordSet and
    ''' csDtoQueryLookupSQLGroupingItem. Under Option Strict Off, an assignment between the two
    ''' compiles and copies the underlying number, not the member name. The name then written to the
    ''' XML can differ from the one that was read.
    ''' </summary>
    Private queryModeField As LS_QUERY_MODE
    
    Private productCodeField As String
    
    Private tableCodeField As String
    
    ''' <summary>
    ''' This is a single String, while csDtoQueryLookupSQLGroupingItem.Tag is a String array. The
    ''' two do not map onto each other without choosing how to join or split the values.
    ''' </summary>
    Private tagField As String
    
    ''' <summary>
    ''' When this is Nothing, the FilterList element is omitted. Its Item array follows the same
    ''' Nothing-versus-empty rule as the other arrays.
    ''' </summary>
    Private filterListField As csDtoQueryFilterList
    
    ''' <summary>
    ''' The property type csDtoQueryOuputList is used as it stands. The element written is named
    ''' OutputList, after the property.
    ''' </summary>
    Private outputListField As csDtoQueryOuputList
    
    ''' <summary>
    ''' This is always written and is false when unset. Nothing here links it to
    ''' csDtoRecordDebug.Active.
    ''' </summary>
    Private debugModeField As Boolean
    
    Public Property QueryMode() As LS_QUERY_MODE
        Get
            Return Me.queryModeField
        End Get
        Set
            Me.queryModeField = value
        End Set
    End Property
    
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
    
    Public Property Tag() As String
        Get
            Return Me.tagField
        End Get
        Set
            Me.tagField = value
        End Set
    End Property
    
    Public Property FilterList() As csDtoQueryFilterList
        Get
            Return Me.filterListField
        End Get
        Set
            Me.filterListField = value
        End Set
    End Property
    
    Public Property OutputList() As csDtoQueryOuputList
        Get
            Return Me.outputListField
        End Get
        Set
            Me.outputListField = value
        End Set
    End Property
    
    Public Property DebugMode() As Boolean
        Get
            Return Me.debugModeField
        End Get
        Set
            Me.debugModeField = value
        End Set
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryFilterList
    
    ''' <summary>
    ''' This is an enum written by member name. It is always sent, even when Top is 0.
    ''' </summary>
    Private topModeField As LS_QUERY_TOP
    
    ''' <summary>
    ''' This is always written, so an unset Top is sent as 0. No code here relates it to TopMode or
    ''' rejects negative numbers.
    ''' </summary>
    Private topField As Integer
    
    ''' <summary>
    ''' This is always written and is 0 when unset. Nothing here rejects zero or negative sizes.
    ''' </summary>
    Private pageSizeField As Integer
    
    ''' <summary>
    ''' This is always written and is false when unset. Nothing here links it to
    ''' csDtoRecordSetPage.ManualClose.
    ''' </summary>
    Private pageHandleManualCloseField As Boolean
    
    ''' <summary>
    ''' This is always written and is 0 when unset. Nothing here relates it to Top or PageSize.
    ''' </summary>
    Private recordLimitField As Integer
    
    ''' <summary>
    ''' This is an enum written by member name, and an unset field holds zero.
    ''' </summary>
    Private languageField As LS_LANGUAGE
    
    ''' <summary>
    ''' When this is Nothing, the Options element is omitted, and its Boolean members are then not
    ''' sent at all. Once Options is present, those Booleans are always written.
    ''' </summary>
    Private optionsField As csDtoQueryFilterOptions
    
    ''' <summary>
    ''' This follows the same rule as the other arrays: Nothing means no element, and an empty array
    ''' means an empty wrapper.
    ''' </summary>
    Private itemField() As csDtoQueryFilterItem
    
    Public Property TopMode() As LS_QUERY_TOP
        Get
            Return Me.topModeField
        End Get
        Set
            Me.topModeField = value
        End Set
    End Property
    
    Public Property Top() As Integer
        Get
            Return Me.topField
        End Get
        Set
            Me.topField = value
        End Set
    End Property
    
    Public Property PageSize() As Integer
        Get
            Return Me.pageSizeField
        End Get
        Set
            Me.pageSizeField = value
        End Set
    End Property
    
    Public Property PageHandleManualClose() As Boolean
        Get
            Return Me.pageHandleManualCloseField
        End Get
        Set
            Me.pageHandleManualCloseField = value
        End Set
    End Property
    
    Public Property RecordLimit() As Integer
        Get
            Return Me.recordLimitField
        End Get
        Set
            Me.recordLimitField = value
        End Set
    End Property
    
    Public Property Language() As LS_LANGUAGE
        Get
            Return Me.languageField
        End Get
        Set
            Me.languageField = value
        End Set
    End Property
    
    Public Property Options() As csDtoQueryFilterOptions
        Get
            Return Me.optionsField
        End Get
        Set
            Me.optionsField = value
        End Set
    End Property
    
    Public Property Item() As csDtoQueryFilterItem()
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
Public Class csDtoQueryFilterOptions
    
    ''' <summary>
    ''' This is always written and is false when unset.
    ''' </summary>
    Private extensionsModeField As Boolean
    
    Private transformField As Boolean
    
    ''' <summary>
    ''' This is a plain String with no format check here. When it is Nothing, the element is
    ''' omitted.
    ''' </summary>
    Private lookupCodeField As String
    
    ''' <summary>
    ''' Unlike the other modes in these classes, this is a free-text String. No check here limits it
    ''' to particular values.
    ''' </summary>
    Private lookupModeField As String
    
    Public Property ExtensionsMode() As Boolean
        Get
            Return Me.extensionsModeField
        End Get
        Set
            Me.extensionsModeField = value
        End Set
    End Property
    
    Public Property Transform() As Boolean
        Get
            Return Me.transformField
        End Get
        Set
            Me.transformField = value
        End Set
    End Property
    
    Public Property LookupCode() As String
        Get
            Return Me.lookupCodeField
        End Get
        Set
            Me.lookupCodeField = value
        End Set
    End Property
    
    Public Property LookupMode() As String
        Get
            Return Me.lookupModeField
        End Get
        Set
            Me.lookupModeField = value
        End Set
    End Property
End Class

End Namespace
