Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sample1.Agora.WS
    
    ''' <summary>
    ''' Metadata for one field as described by the service. The GeneratedCode mark shows these
    ''' classes come from the wsdl tool, so regenerating the proxy replaces this file and drops hand
    ''' edits. The XmlType namespace must equal the one in the service's schema, because the
    ''' serializer matches elements by name and namespace. The Visual Basic namespace above is
    ''' unrelated to it. DebuggerStepThrough makes the debugger step over these accessors.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoFieldItem
        
        ''' <summary>
        ''' Private fields are never written to XML; only the public property names below appear on
        ''' the wire. SerializableAttribute makes these field names part of the binary runtime
        ''' format, so renaming a field breaks data stored that way even though the SOAP messages
        ''' stay the same.
        ''' </summary>
        Private codePathField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' Description, DescriptionWithPath and CodePath are three independent strings. Nothing
        ''' here builds DescriptionWithPath from the other two, so setting CodePath or Description
        ''' leaves it as it was.
        ''' </summary>
        Private descriptionWithPathField As String
        
        ''' <summary>
        ''' Enum and other value-type members have no matching ...Specified property, so the
        ''' serializer always writes them. An unset member goes out as its zero value and cannot be
        ''' told apart from an explicit zero.
        ''' </summary>
        Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
        
        ''' <summary>
        ''' Enum members go on the wire as the member name, not the number. Renaming a member of
        ''' LS_FIELD_CATEGORY changes the text that is sent. A name in a response that the enum
        ''' lacks makes the whole response fail to deserialize, not only this field.
        ''' </summary>
        Private categoryField As LS_FIELD_CATEGORY
        
        ''' <summary>
        ''' Nothing and an empty string are sent differently. Nothing leaves out the Comments
        ''' element, while "" sends an empty Comments element that reads back as "" rather than
        ''' Nothing. Code that tests for "no comment" must handle both.
        ''' </summary>
        Private commentsField As String
        
        Private rulesField As csDtoFieldRules
        
        Private attributesField As csDtoFieldAttributes
        
        Private productField As csDtoFieldItemProductDetails
        
        Private tableField As csDtoFieldItemTableDetails
        
        Private defaultValueField() As String
        
        ''' <summary>
        ''' Each public property name is the XML element name the service expects. Renaming a
        ''' property, even by one letter, means its value is no longer sent, and on a response the
        ''' value is silently left at its default.
        ''' </summary>
        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set
                ' Stores the value as given with no check. Nothing, an empty string and text of
                ' any length are all accepted here.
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
        
        ''' <summary>
        ''' This is the same enum type as csDtoRecordSetColumnItem.DataType and
        ''' csDtoQueryLookupSQLGroupingItem.DataType, so a value copies between them directly with
        ''' no conversion.
        ''' </summary>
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
        
        ''' <summary>
        ''' Class-typed members stay Nothing when the response has no matching element. Rules,
        ''' Attributes, Product and Table each need a Nothing check before use.
        ''' </summary>
        Public Property Rules() As csDtoFieldRules
            Get
                Return Me.rulesField
            End Get
            Set
                ' Stores the reference, not a copy. If one csDtoFieldRules instance is assigned to
                ' several field items, a later change to it shows through every one of them.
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
        
        ''' <summary>
        ''' Serialized as a wrapper element with one string child per entry. For example, {"A", "B"}
        ''' becomes
        ''' &lt;DefaultValue&gt;&lt;string&gt;A&lt;/string&gt;&lt;string&gt;B&lt;/string&gt;&lt;/DefaultValue&gt;.
        ''' Nothing omits the element, and an empty array sends an empty &lt;DefaultValue/&gt;. A
        ''' response without the element leaves this Nothing, so check for Nothing before iterating.
        ''' </summary>
        Public Property DefaultValue() As String()
            Get
                ' Returns the stored array itself, not a copy; changing its entries changes this
                ' object.
                Return Me.defaultValueField
            End Get
            Set
                ' Keeps the caller's array reference. ReDim Preserve on a variable holding the
                ' array taken from the getter makes a new array and leaves this field on the old
                ' one. The new, longer array must be assigned back here before it is sent.
                Me.defaultValueField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Every flag is Boolean with no ...Specified companion, so an unset flag is sent as False,
    ''' exactly like an explicit False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoFieldRules
        
        ''' <summary>
        ''' FilterMode and Consolidation are the only enum members in this class. On a new instance
        ''' both hold their type's zero value until set, and that value is what goes out if they are
        ''' left alone.
        ''' </summary>
        Private filterModeField As LS_FIELD_FILTER_MODE
        
        ''' <summary>
        ''' This is the only string in the class. Nothing leaves out its element, whereas every
        ''' other member is a value type and is written on each send.
        ''' </summary>
        Private dependsOnTableModifierCodePathField As String
        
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
        ''' The element name is this exact spelling and must stay so for the service to match it.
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
        
        ''' <summary>
        ''' XML element names are case-sensitive, so the element is AllowALL with these capitals. A
        ''' property renamed to AllowAll would no longer match the element in a response or a
        ''' request.
        ''' </summary>
        Public Property AllowALL() As Boolean
            Get
                Return Me.allowALLField
            End Get
            Set
                Me.allowALLField = value
            End Set
        End Property
        
        ''' <summary>
        ''' When a response has no Consolidation element, the property keeps its zero value. That
        ''' cannot be told apart from the same value sent explicitly by the service.
        ''' </summary>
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
    ''' Holds one field's flags, three Short sizes and three strings. Every Boolean, Short and enum
    ''' member is written on each send, while Extended, CategoryCode and RelatedField are left out
    ''' when Nothing. Nothing here relates DecimalPlaces to MaxLength, or checks either against the
    ''' field's DataType.
    ''' </summary>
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
        
        Private decimalPlacesField As Short
        
        Private maxLengthField As Short
        
        Private depthField As Short
        
        Private extendedField As String
        
        ''' <summary>
        ''' LookupCategory is an enum while CategoryCode is free text. Nothing here checks that the
        ''' two agree.
        ''' </summary>
        Private lookupCategoryField As LS_LOOKUP_CATEGORY
        
        Private categoryCodeField As String
        
        ''' <summary>
        ''' A plain string. Nothing here looks it up among other field items or checks that it names
        ''' one.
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
        
        ''' <summary>
        ''' DecimalPlaces, MaxLength and Depth are Short, holding -32768 to 32767. A response
        ''' carrying 40000 for one of them cannot be read into it, and the whole response fails to
        ''' deserialize.
        ''' </summary>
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
    
    ''' <summary>
    ''' Four independent strings, each left out when Nothing. Code, FentenoCode and AlriVikubCode
    ''' are stored side by side, and none is derived from another here.
    ''' </summary>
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
    
    ''' <summary>
    ''' Holds the value of csDtoFieldItem.Table. Code and UserCode are separate strings, as are
    ''' Description and DescriptionExtended. Nothing fills one from the other, so a reader that
    ''' wants a fallback must supply it.
    ''' </summary>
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
    
    ''' <summary>
    ''' A one-property type, so that each code path becomes its own element inside
    ''' csDtoFieldCodePathList.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoFieldCodePathItem
        
        ''' <summary>
        ''' An entry whose CodePath is Nothing still goes out as an empty entry element. It stays
        ''' present on the wire as one empty entry rather than being dropped.
        ''' </summary>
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
    
    ''' <summary>
    ''' Array entries are written under the element name csDtoFieldCodePathItem. That name comes
    ''' from the class name, because the XmlType attribute gives only a namespace, so renaming that
    ''' class changes every entry's element name on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoFieldCodePathList
        
        ''' <summary>
        ''' In a response, an Item element with no children gives a zero-length array, while an
        ''' absent Item element leaves this Nothing. Test for both before reading Item(0).
        ''' </summary>
        Private itemField() As csDtoFieldCodePathItem
        
        ''' <summary>
        ''' Serialized as &lt;Item&gt; holding one &lt;csDtoFieldCodePathItem&gt; per entry. Nothing
        ''' omits the element, and an empty array sends an empty &lt;Item/&gt;.
        ''' </summary>
        Public Property Item() As csDtoFieldCodePathItem()
            Get
                Return Me.itemField
            End Get
            Set
                ' Stores the array reference. .NET arrays have a fixed length, so build the
                ' complete array first and then assign it here.
                Me.itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' FilterValue and Tag are independent arrays; nothing here ties their lengths or pairs their
    ''' entries.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQueryLookupSQLGroupingItem
        
        ''' <summary>
        ''' Nothing here checks GroupID for uniqueness or sorts items by it. Several items may carry
        ''' the same number, and their order is simply the array order.
        ''' </summary>
        Private groupIDField As Integer
        
        Private codePathField As String
        
        ''' <summary>
        ''' IsRange and IsToValue are separate flags with no rule between them in this class. Any of
        ''' the four combinations can be set and sent.
        ''' </summary>
        Private isRangeField As Boolean
        
        Private isManditoryField As Boolean
        
        Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
        
        Private queryModeField As LS_ALCHEMY_QUERY_MODE
        
        Private isSuperFieldField As Boolean
        
        Private isToValueField As Boolean
        
        Private filterValueField() As String
        
        Private tagField() As String
        
        ''' <summary>
        ''' Per-item error state. The list's ErrorsDetected is a separate flag and is not computed
        ''' from these items here.
        ''' </summary>
        Private errorOccuredField As Boolean
        
        ''' <summary>
        ''' Nothing here sets ErrorMessage when ErrorOccured becomes True, or clears it when it is
        ''' False, so the two can disagree. Read each on its own, and allow for a message that is
        ''' Nothing.
        ''' </summary>
        Private errorMessageField As String
        
        Public Property GroupID() As Integer
            Get
                Return Me.groupIDField
            End Get
            Set
                Me.groupIDField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain text. Nothing here checks that it matches any csDtoFieldItem.CodePath or column
        ''' CodePath.
        ''' </summary>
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
        ''' The element name is this exact spelling. csDtoFieldRules spells its flag
        ''' IsManadtoryFilter, and each must keep its own spelling.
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
        
        ''' <summary>
        ''' Each entry is one value. Nothing here splits an entry on commas or other separators, or
        ''' joins entries together.
        ''' </summary>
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
        ''' The element name is this exact spelling and must stay so for the service to match it.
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
    
    ''' <summary>
    ''' Wraps the grouping items together with two list-level values. ErrorsDetected and
    ''' NumberOfGroups are written on each send, while Item is left out when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQueryLookupSQLGroupingList
        
        Private errorsDetectedField As Boolean
        
        ''' <summary>
        ''' Stored separately from Item and not derived from that array here, so don't use it as the
        ''' array's bound.
        ''' </summary>
        Private numberOfGroupsField As Integer
        
        ''' <summary>
        ''' Entries are written as csDtoQueryLookupSQLGroupingItem elements in array order. The
        ''' element name comes from that class name.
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
        
        ''' <summary>
        ''' When a response holds an empty Item wrapper, this is a zero-length array, so a For Each
        ''' over it runs no times. When the wrapper is absent, this is Nothing and must be checked
        ''' first.
        ''' </summary>
        Public Property Item() As csDtoQueryLookupSQLGroupingItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' The serializer escapes markup characters in SQLstatement. A statement containing less-than
    ''' signs or ampersands is sent escaped and read back unchanged, so callers need not escape it
    ''' themselves.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQuerySqlItem
        
        ''' <summary>
        ''' The element is SQLstatement with exactly this capitalization.
        ''' csDtoRecordDebug.SqlStatement is spelled differently and is a distinct element, since
        ''' XML names are case-sensitive.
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
    
    ''' <summary>
    ''' Holds statement items together with one list-level AbortOnErrors flag. Item is left out when
    ''' Nothing, while the flag is always written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQuerySqlList
        
        ''' <summary>
        ''' Starts as False, so a new list sends False for AbortOnErrors unless it is set.
        ''' </summary>
        Private abortOnErrorsField As Boolean
        
        ''' <summary>
        ''' An entry whose SQLstatement is Nothing still goes out as an empty item element. It is
        ''' not dropped from the list.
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
    
    ''' <summary>
    ''' Feedback is an array of lists, each holding its own Item array. Reaching one message
    ''' therefore takes two indexes, for example Feedback(0).Item(0).UserMessage, with a Nothing
    ''' check at each level.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoRecordSetList
        
        ''' <summary>
        ''' Stored as sent, not computed from Feedback or from any record set here. The flag and the
        ''' presence of feedback entries can therefore disagree.
        ''' </summary>
        Private errorsDetectedField As Boolean
        
        ''' <summary>
        ''' Item and Feedback are separate arrays. Nothing here pairs Item(i) with Feedback(i) or
        ''' requires equal lengths, so index each array by its own length.
        ''' </summary>
        Private itemField() As csDtoRecordSet
        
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
    
    ''' <summary>
    ''' One result set: rows in Item, column descriptions in Columns, plus optional paging and debug
    ''' blocks. Columns, Page and Debug are class-typed and stay Nothing when the response leaves
    ''' them out. Reading rs.Columns.Item.Length therefore needs two Nothing checks.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoRecordSet
        
        Private productCodeField As String
        
        Private queryModeField As LS_ALCHEMY_QUERY_MODE
        
        Private columnCountField As Short
        
        Private columnsField As csDtoRecordSetColumnList
        
        Private pageField As csDtoRecordSetPage
        
        Private debugField As csDtoRecordDebug
        
        ''' <summary>
        ''' Nothing here ties the length of each row's Value array to ColumnCount or to
        ''' Columns.Item. A row shorter than the column list throws IndexOutOfRangeException when
        ''' indexed by column position, so check each row's length first.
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
        
        ''' <summary>
        ''' Short, so at most 32767. This value is stored apart from Columns.Item and neither is
        ''' computed from the other here, so index columns by the array's own length.
        ''' </summary>
        Public Property ColumnCount() As Short
            Get
                Return Me.columnCountField
            End Get
            Set
                ' Assigning an Integer, such as an array length, here narrows it to Short. Option
                ' Strict On requires CShort for this, and CShort(40000) throws OverflowException
                ' at the assignment.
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
        ''' Inside this class the name Debug binds to this property. Code added here that uses
        ''' System.Diagnostics.Debug must write it with its namespace.
        ''' </summary>
        Public Property Debug() As csDtoRecordDebug
            Get
                Return Me.debugField
            End Get
            Set
                Me.debugField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Rows keep the order the response lists them in. Nothing here sorts them or groups them
        ''' by Category.
        ''' </summary>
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
    ''' Wraps the column descriptions. Each one is written as a csDtoRecordSetColumnItem element
    ''' inside Item, in stored order, with the element name taken from the class name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoRecordSetColumnItem
        
        Private codePathField As String
        
        ''' <summary>
        ''' Header, Description and DescriptionWithPath are three independent strings, and any of
        ''' them may be Nothing. Display code needs its own fallback from one to another.
        ''' </summary>
        Private headerField As String
        
        Private descriptionField As String
        
        Private descriptionWithPathField As String
        
        Private dataTypeField As LS_ALCHEMY_FIELD_VARTYPE
        
        ''' <summary>
        ''' Stored separately from DataType. Nothing here derives IsNumeric from the type, so the
        ''' two can disagree, and each should be read as sent.
        ''' </summary>
        Private isNumericField As Boolean
        
        ''' <summary>
        ''' Integer, unlike the Short counts elsewhere in these classes, so values up to 2147483647
        ''' fit. A larger number in a response fails deserialization.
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
        
        ''' <summary>
        ''' Within this class the name IsNumeric binds to this property. A call to the Visual Basic
        ''' IsNumeric function added here must be qualified with Microsoft.VisualBasic.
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
    ''' Every member except Handle is a value type. A response without a page element leaves
    ''' csDtoRecordSet.Page Nothing, while a page element missing a member leaves that member at
    ''' False or 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoRecordSetPage
        
        ''' <summary>
        ''' Active, LastPage and ManualClose are read as sent. Nothing here derives LastPage from No
        ''' and RowsPerPage.
        ''' </summary>
        Private activeField As Boolean
        
        ''' <summary>
        ''' Integer, from -2147483648 to 2147483647. Nothing here checks that it is positive or
        ''' relates it to RowsPerPage.
        ''' </summary>
        Private noField As Integer
        
        Private rowsPerPageField As Integer
        
        Private lastPageField As Boolean
        
        ''' <summary>
        ''' Nothing leaves out the Handle element. An empty string instead sends an empty Handle
        ''' element, which reads back as an empty string rather than Nothing.
        ''' </summary>
        Private handleField As String
        
        ''' <summary>
        ''' Separate from csDtoQueryFilterList.PageHandleManualClose. Nothing here copies one to the
        ''' other.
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
        
        ''' <summary>
        ''' Nothing here relates RowsPerPage to csDtoQueryFilterList.PageSize; each is stored as
        ''' sent.
        ''' </summary>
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
    
    ''' <summary>
    ''' The debug block of a record set: a flag, the statement text and a timing value. Each is
    ''' stored as read from the response, with no link between them here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoRecordDebug
        
        Private activeField As Boolean
        
        Private sqlStatementField As String
        
        ''' <summary>
        ''' A Double, written in invariant xsd:double form. 1.5 goes out as 1.5 whatever the
        ''' thread's culture, and a response holding 1,5 fails to parse. The texts INF, -INF and NaN
        ''' map to the matching Double values.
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
    ''' One row of a record set; its Value array holds the cells.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoRecordSetItem
        
        ''' <summary>
        ''' An enum read by member name. An unknown name in any single row makes the whole response
        ''' fail to deserialize, not only that row.
        ''' </summary>
        Private categoryField As LS_RECORDSET_ROW_CATAGORY
        
        ''' <summary>
        ''' When writing, entries must be of types the serializer knows, such as String, Integer,
        ''' Double, Boolean or DateTime. An instance of any other class placed here makes
        ''' serialization throw InvalidOperationException.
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
        ''' Typed as Object, so each entry's run-time type comes from the xsi:type the service
        ''' writes for it. An entry sent without one comes back as an XmlNode array rather than a
        ''' string, and an xsi:nil entry comes back as Nothing, so check each value's type before
        ''' casting it.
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
    
    ''' <summary>
    ''' Wraps feedback items. As an entry of csDtoRecordSetList.Feedback, it is written under the
    ''' element name csDtoQueryFeedBackList, taken from its class name with this capitalization.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQueryFeedBackList
        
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
        
        ''' <summary>
        ''' Code is free text, stored separately from Category. Nothing here maps one to the other.
        ''' </summary>
        Private codeField As String
        
        Private categoryField As LS_QUERY_FEEDBACK_CAT
        
        ''' <summary>
        ''' UserMessage and DeveloperMessage are independent strings, and either may be Nothing when
        ''' the response leaves it out. Pick one with a fallback to the other rather than assuming
        ''' both are present.
        ''' </summary>
        Private userMessageField As String
        
        Private developerMessageField As String
        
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
        
        ''' <summary>
        ''' Short, so at most 32767; a larger index in a response fails deserialization.
        ''' </summary>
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
    ''' Item {q1, q2} goes out as
    ''' &lt;Item&gt;&lt;csDtoQueryItem&gt;...&lt;/csDtoQueryItem&gt;&lt;csDtoQueryItem&gt;...&lt;/csDtoQueryItem&gt;&lt;/Item&gt;,
    ''' with child elements in array order. Nothing omits &lt;Item&gt;, and an empty array sends
    ''' &lt;Item/&gt;.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQueryList
        
        ''' <summary>
        ''' Starts as False, so a new list sends False unless this flag is set.
        ''' </summary>
        Private abortOnErrorsField As Boolean
        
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
    
    ''' <summary>
    ''' QueryMode here is LS_QUERY_MODE, while csDtoRecordSet and csDtoQueryLookupSQLGroupingItem
    ''' use LS_ALCHEMY_QUERY_MODE. These are distinct types, so copying a value from one to the
    ''' other goes through its underlying number, not its member name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQueryItem
        
        Private queryModeField As LS_QUERY_MODE
        
        ''' <summary>
        ''' ProductCode and TableCode are plain strings, and Nothing leaves out their elements.
        ''' Nothing here checks them against csDtoFieldItemProductDetails.Code,
        ''' csDtoFieldItemTableDetails.Code or any other value.
        ''' </summary>
        Private productCodeField As String
        
        Private tableCodeField As String
        
        ''' <summary>
        ''' A single String here, while csDtoQueryLookupSQLGroupingItem.Tag is a String array. The
        ''' two cannot be assigned to each other without conversion.
        ''' </summary>
        Private tagField As String
        
        ''' <summary>
        ''' FilterList and OutputList stay Nothing until set, and while Nothing they are left out of
        ''' the request.
        ''' </summary>
        Private filterListField As csDtoQueryFilterList
        
        ''' <summary>
        ''' The type name is csDtoQueryOuputList with this spelling. The element name comes from the
        ''' property, OutputList, not from the type.
        ''' </summary>
        Private outputListField As csDtoQueryOuputList
        
        ''' <summary>
        ''' A Boolean, so it is always written. Nothing in these classes links it to
        ''' csDtoRecordSet.Debug or csDtoRecordDebug.Active.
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
    
    ''' <summary>
    ''' Top, PageSize and RecordLimit are Integer with no ...Specified companion, so all three are
    ''' always sent. Leaving one unset sends 0. Options and Item are omitted when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQueryFilterList
        
        ''' <summary>
        ''' TopMode and Top are stored separately. Nothing here checks that Top suits the chosen
        ''' mode, and a negative Top is accepted and sent unchanged.
        ''' </summary>
        Private topModeField As LS_QUERY_TOP
        
        Private topField As Integer
        
        Private pageSizeField As Integer
        
        Private pageHandleManualCloseField As Boolean
        
        Private recordLimitField As Integer
        
        ''' <summary>
        ''' Sent by member name. On a new list it holds the zero value of LS_LANGUAGE until set.
        ''' </summary>
        Private languageField As LS_LANGUAGE
        
        Private optionsField As csDtoQueryFilterOptions
        
        ''' <summary>
        ''' Filter items are written in array order. Each item's Index is a stored Short and is not
        ''' set from its position here, so reordering the array leaves every Index as it was.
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
        
        ''' <summary>
        ''' No check is made here. A PageSize of 0, a negative value or a very large value is sent
        ''' exactly as set.
        ''' </summary>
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
    
    ''' <summary>
    ''' Two Booleans that are always written, and two strings that are left out when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQueryFilterOptions
        
        Private extensionsModeField As Boolean
        
        Private transformField As Boolean
        
        Private lookupCodeField As String
        
        ''' <summary>
        ''' LookupMode is a String, not an enum, so any text is accepted and sent as is. Nothing
        ''' here checks it against a fixed set, and LookupCode is likewise free text.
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
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQueryFilterItem
        
        Private codePathField As String
        
        ''' <summary>
        ''' The filter's values as a string array. Each entry stays one value, and nothing here
        ''' splits or joins them.
        ''' </summary>
        Private valueField() As String
        
        ''' <summary>
        ''' Action and ApplyFunction are separate enums. Each is sent by member name, and each holds
        ''' its zero value on a new item.
        ''' </summary>
        Private actionField As LS_QUERY_FILTER_ACTION
        
        Private applyFunctionField As LS_QUERY_FILTER_FUNCTION
        
        ''' <summary>
        ''' Nothing here compares BracketOpening with BracketClosing, within one item or across
        ''' FilterList.Item. Any pair of Short values, negative ones included, is accepted and sent.
        ''' </summary>
        Private bracketOpeningField As Short
        
        Private bracketClosingField As Short
        
        ''' <summary>
        ''' Short, so at most 32767. BracketOpening and BracketClosing have the same range.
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
        
        ''' <summary>
        ''' Same array rules as the other string arrays: Nothing omits the element, and an empty
        ''' array sends an empty wrapper.
        ''' </summary>
        Public Property Value() As String()
            Get
                Return Me.valueField
            End Get
            Set
                Me.valueField = value
            End Set
        End Property
        
        Public Property Action() As LS_QUERY_FILTER_ACTION
            Get
                Return Me.actionField
            End Get
            Set
                Me.actionField = value
            End Set
        End Property
        
        Public Property ApplyFunction() As LS_QUERY_FILTER_FUNCTION
            Get
                Return Me.applyFunctionField
            End Get
            Set
                Me.applyFunctionField = value
            End Set
        End Property
        
        Public Property BracketOpening() As Short
            Get
                Return Me.bracketOpeningField
            End Get
            Set
                Me.bracketOpeningField = value
            End Set
        End Property
        
        Public Property BracketClosing() As Short
            Get
                Return Me.bracketClosingField
            End Get
            Set
                Me.bracketClosingField = value
            End Set
        End Property
        
        Public Property Index() As Short
            Get
                Return Me.indexField
            End Get
            Set
                ' Assigning a loop counter or array position here narrows Integer to Short. A
                ' position of 32768 throws OverflowException at this assignment.
                Me.indexField = value
            End Set
        End Property
    End Class
    
End Namespace
