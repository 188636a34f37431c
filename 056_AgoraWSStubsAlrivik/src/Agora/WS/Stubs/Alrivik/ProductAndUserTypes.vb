Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace Global.Agora.WS.Stubs.Alrivik
    ''' <summary>
    ''' One entry of the data table catalog. XmlSerializer needs the implicit parameterless
    ''' constructor, so if a constructor with parameters is added, an empty one must be declared as
    ''' well. Elements are written in property declaration order and qualified by the namespace
    ''' given in XmlType. If either side uses a different namespace, the properties stay at their
    ''' defaults and no error is raised. SerializableAttribute also allows binary serialization,
    ''' which needs every field type to be serializable too.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTableItem


        ''' <summary>
        ''' At class level, Dim declares a Private field. The serializer therefore never writes
        ''' these fields directly; only the public properties below reach the XML.
        ''' </summary>
        Dim codeInternalField As String

        Dim codeEndUserField As String

        Dim descriptionField As String

        Dim decriptionExtendedField As String

        Dim visibleField As Boolean

        Dim sqlTableNameField As String

        Dim permissionsField As csDtoTablePermissions

        Dim filterGroupField As String

        Dim isFactField As Boolean

        Dim isDimensionField As Boolean

        Dim factCategoryField As String

        Dim dimensionCategoryField As String


        Public Property CodeInternal() As String
            Get
                Return Me.codeInternalField
            End Get
            Set(value As String)
                Me.codeInternalField = value
            End Set
        End Property


        Public Property CodeEndUser() As String
            Get
                Return Me.codeEndUserField
            End Get
            Set(value As String)
                Me.codeEndUserField = value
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


        ''' <summary>
        ''' XmlSerializer uses the property name as the element name, so keep this spelling exactly
        ''' as it is. After a rename, the service's element goes unread and the value stays Nothing,
        ''' with no error.
        ''' </summary>
        Public Property DecriptionExtended() As String
            Get
                Return Me.decriptionExtendedField
            End Get
            Set(value As String)
                Me.decriptionExtendedField = value
            End Set
        End Property


        Public Property Visible() As Boolean
            Get
                Return Me.visibleField
            End Get
            Set(value As Boolean)
                Me.visibleField = value
            End Set
        End Property


        Public Property SqlTableName() As String
            Get
                Return Me.sqlTableNameField
            End Get
            Set(value As String)
                Me.sqlTableNameField = value
            End Set
        End Property


        Public Property Permissions() As csDtoTablePermissions
            Get
                Return Me.permissionsField
            End Get
            Set(value As csDtoTablePermissions)
                Me.permissionsField = value
            End Set
        End Property


        Public Property FilterGroup() As String
            Get
                Return Me.filterGroupField
            End Get
            Set(value As String)
                Me.filterGroupField = value
            End Set
        End Property


        ''' <summary>
        ''' Nothing here keeps IsFact and IsDimension exclusive. Both may arrive True, or both
        ''' False.
        ''' </summary>
        Public Property IsFact() As Boolean
            Get
                Return Me.isFactField
            End Get
            Set(value As Boolean)
                Me.isFactField = value
            End Set
        End Property


        Public Property IsDimension() As Boolean
            Get
                Return Me.isDimensionField
            End Get
            Set(value As Boolean)
                Me.isDimensionField = value
            End Set
        End Property


        Public Property FactCategory() As String
            Get
                Return Me.factCategoryField
            End Get
            Set(value As String)
                Me.factCategoryField = value
            End Set
        End Property


        Public Property DimensionCategory() As String
            Get
                Return Me.dimensionCategoryField
            End Get
            Set(value As String)
                Me.dimensionCategoryField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' A list wrapper. Item serializes as an Item element containing one csDtoTableItem element per
    ''' entry. A missing Item element leaves Nothing, while an empty one gives a zero-length array,
    ''' so callers must handle both.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoTableList

        Dim itemField() As csDtoTableItem

        ''' <summary>
        ''' The getter returns the stored array itself, not a copy. Changing an element of the
        ''' returned array changes this list.
        ''' </summary>
        Public Property Item() As csDtoTableItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoTableItem())
                Me.itemField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' One entry of the product directory. Category, Compare and Action are enums written by their
    ''' XML names. A name the client enum does not define makes deserialization throw
    ''' InvalidOperationException. A missing element leaves the enum at its zero value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductDirectoryItem


        Dim categoryField As LS_ALCHEMY_PRODUCT_DIR_CATEGORY

        Dim compareField As LS_ALCHEMY_PRODUCT_DIR_COMPARE

        Dim actionField As LS_ALCHEMY_PRODUCT_DIR_ACTION

        Dim codeField As String

        Dim versionField As String

        Dim descriptionField As String

        Dim buildDateField As DateTime

        Dim commentsField As String

        Dim authorField As String

        Dim baseApplicationVersionField As String

        Dim platformsField As String

        Dim serialIndexField As Integer

        Dim directoryField As String

        Dim productFilenameField As String

        Dim flagsField As String

        Dim extensionDependencesField As String

        Dim extensionMasterFentenoCodeField As String

        Dim zippedDirectoryImageField() As Byte

        Dim brandingField As csDtoProductBranding

        Dim reservedField() As String

        Dim reservedDateField As DateTime

        Public Property Category() As LS_ALCHEMY_PRODUCT_DIR_CATEGORY
            Get
                Return Me.categoryField
            End Get
            Set(value As LS_ALCHEMY_PRODUCT_DIR_CATEGORY)
                Me.categoryField = value
            End Set
        End Property

        Public Property Compare() As LS_ALCHEMY_PRODUCT_DIR_COMPARE
            Get
                Return Me.compareField
            End Get
            Set(value As LS_ALCHEMY_PRODUCT_DIR_COMPARE)
                Me.compareField = value
            End Set
        End Property

        Public Property Action() As LS_ALCHEMY_PRODUCT_DIR_ACTION
            Get
                Return Me.actionField
            End Get
            Set(value As LS_ALCHEMY_PRODUCT_DIR_ACTION)
                Me.actionField = value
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


        ''' <summary>
        ''' Version is plain text. Ordinal comparison puts "10.2" before "9.1", so parse it into a
        ''' version value before comparing it with CurrentApplicationVersion or
        ''' BaseApplicationVersion.
        ''' </summary>
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set(value As String)
                Me.versionField = value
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


        ''' <summary>
        ''' A missing BuildDate element leaves DateTime.MinValue. Kind decides what is written:
        ''' Unspecified goes out without an offset and Local goes out with one, so the receiving
        ''' side interprets the same clock time differently.
        ''' </summary>
        Public Property BuildDate() As DateTime
            Get
                Return Me.buildDateField
            End Get
            Set(value As DateTime)
                Me.buildDateField = value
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


        Public Property Author() As String
            Get
                Return Me.authorField
            End Get
            Set(value As String)
                Me.authorField = value
            End Set
        End Property

        Public Property BaseApplicationVersion() As String
            Get
                Return Me.baseApplicationVersionField
            End Get
            Set(value As String)
                Me.baseApplicationVersionField = value
            End Set
        End Property

        Public Property Platforms() As String
            Get
                Return Me.platformsField
            End Get
            Set(value As String)
                Me.platformsField = value
            End Set
        End Property

        ''' <summary>
        ''' SerialIndex is an Integer. A value above 2,147,483,647 in the XML fails the whole
        ''' deserialization.
        ''' </summary>
        Public Property SerialIndex() As Integer
            Get
                Return Me.serialIndexField
            End Get
            Set(value As Integer)
                Me.serialIndexField = value
            End Set
        End Property

        Public Property Directory() As String
            Get
                Return Me.directoryField
            End Get
            Set(value As String)
                Me.directoryField = value
            End Set
        End Property

        Public Property ProductFilename() As String
            Get
                Return Me.productFilenameField
            End Get
            Set(value As String)
                Me.productFilenameField = value
            End Set
        End Property

        ''' <summary>
        ''' This Flags is free text, unlike the Boolean array named Flags on csDtoProductItem. The
        ''' two are not interchangeable.
        ''' </summary>
        Public Property Flags() As String
            Get
                Return Me.flagsField
            End Get
            Set(value As String)
                Me.flagsField = value
            End Set
        End Property

        Public Property ExtensionDependences() As String
            Get
                Return Me.extensionDependencesField
            End Get
            Set(value As String)
                Me.extensionDependencesField = value
            End Set
        End Property

        Public Property ExtensionMasterFentenoCode() As String
            Get
                Return Me.extensionMasterFentenoCodeField
            End Get
            Set(value As String)
                Me.extensionMasterFentenoCodeField = value
            End Set
        End Property

        ''' <summary>
        ''' The base64Binary data type sends the bytes as base64 text, 4 characters for every 3
        ''' bytes. For example, a 1,500,000-byte image becomes 2,000,000 characters, and that cost
        ''' repeats for every item in a directory list. Nothing here decompresses or checks the
        ''' bytes, and Nothing omits the element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> _
        Public Property ZippedDirectoryImage() As Byte()
            Get
                Return Me.zippedDirectoryImageField
            End Get
            Set(value As Byte())
                Me.zippedDirectoryImageField = value
            End Set
        End Property
        ''' <summary>
        ''' Branding is a reference, but XmlSerializer writes it by value. If the same instance is
        ''' assigned here and to a csDtoProductItem, it is written twice and read back as two
        ''' separate instances.
        ''' </summary>
        Public Property Branding() As csDtoProductBranding
            Get
                Return Me.brandingField
            End Get
            Set(value As csDtoProductBranding)
                Me.brandingField = value
            End Set
        End Property
        ''' <summary>
        ''' This property has no access modifier, but class members in Visual Basic default to
        ''' Public, so XmlSerializer reads and writes Reserved like the others. Each entry becomes a
        ''' "string" child element under a Reserved wrapper, and Nothing leaves the wrapper out
        ''' entirely.
        ''' </summary>
        Property Reserved() As String()
            Get
                Return Me.reservedField
            End Get
            Set(value As String())
                Me.reservedField = value
            End Set
        End Property
        ''' <summary>
        ''' This property is also Public by default, so it is always serialized. A DateTime cannot
        ''' be Nothing, so a reply without this element leaves DateTime.MinValue, which looks the
        ''' same as a real minimum date.
        ''' </summary>
        Property ReservedDate() As DateTime
            Get
                Return Me.reservedDateField
            End Get
            Set(value As DateTime)
                Me.reservedDateField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Branding icons held as raw bytes. Nothing here checks the image format or size.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductBranding

        Private iconLargeField() As Byte

        Private iconSmallField() As Byte

        ''' <summary>
        ''' The icon bytes travel as base64. For example, a 1,024-byte icon makes 342 groups of 3
        ''' bytes, and 342 × 4 gives 1,368 characters. Nothing leaves the element out, and it reads
        ''' back as Nothing rather than as an empty array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> _
        Public Property IconLarge() As Byte()
            Get
                Return Me.iconLargeField
            End Get
            Set(value As Byte())
                Me.iconLargeField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> _
        Public Property IconSmall() As Byte()
            Get
                Return Me.iconSmallField
            End Get
            Set(value As Byte())
                Me.iconSmallField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The directory list. CurrentApplicationVersion is sent once for the whole list, and each item
    ''' carries its own BaseApplicationVersion. Nothing in these classes compares the two.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductDirectoryList

        Inherits Object

        Private currentApplicationVersionField As String

        Private itemField() As csDtoProductDirectoryItem

        Public Property CurrentApplicationVersion() As String
            Get
                Return Me.currentApplicationVersionField
            End Get
            Set(value As String)
                Me.currentApplicationVersionField = value
            End Set
        End Property

        ''' <summary>
        ''' The same wrapper rules as the table list apply. Nothing and an empty array are both
        ''' possible, and the getter returns the stored array itself.
        ''' </summary>
        Public Property Item() As csDtoProductDirectoryItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoProductDirectoryItem())
                Me.itemField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Per-application user counts and expiry for one module. Nothing here keeps UserCurrent at or
    ''' below UserMax. A missing element reads as 0, so a UserMax of 0 looks the same as an absent
    ''' one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductModuleAppItem

        Inherits Object


        Private userMaxField As Integer

        Private userCurrentField As Integer

        ''' <summary>
        ''' A missing element leaves DateTime.MinValue here, not Nothing.
        ''' </summary>
        Private expiryDateField As Date

        Public Property UserMax() As Integer
            Get
                Return Me.userMaxField
            End Get
            Set(value As Integer)
                Me.userMaxField = value
            End Set
        End Property

        Public Property UserCurrent() As Integer
            Get
                Return Me.userCurrentField
            End Get
            Set(value As Integer)
                Me.userCurrentField = value
            End Set
        End Property
        Public Property ExpiryDate() As Date
            Get
                Return Me.expiryDateField
            End Get
            Set(value As Date)
                Me.expiryDateField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A licensed module entry. Expired, ExpiresSoon, ExpiresSoonDays and AccessDenied are stored
    ''' exactly as received and are never computed from ExpiryDate or WarningNoOfDays. Changing the
    ''' date here leaves them unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductModuleItem

        Inherits Object

        Private fentenoCodeField As String

        Private serialIDField As Short

        Private moduleIdField As Short

        Private descriptionField As String

        Private serialKeyField As String

        Private serialKeyInvalidField As Boolean

        Private expiryDateField As Date

        Private softwareSupplierField As String

        Private authorProductRegistrationField As String

        Private applicationField() As csDtoProductModuleAppItem

        Private userConcurrentModeField As Boolean

        Private userAllocSuppressField As Boolean

        Private userAllocUnlimitedField As Boolean

        Private attributesField As String

        Private subModuleEnabledField() As Boolean

        Private mapsToApplicationField As LS_APPLICATION

        Private licenseeField As String

        Private licenseeNoField As String

        Private brandIDField As Integer

        Private warningNoOfDaysField As Integer

        Private accessDeniedField As Boolean

        Private expiredField As Boolean

        Private expiresSoonField As Boolean

        Private expiresSoonDaysField As Long

        Private categoryField As LS_PRODUCT_SERIAL_MODULE_CAT

        Public Property FentenoCode() As String
            Get
                Return Me.fentenoCodeField
            End Get
            Set(value As String)
                Me.fentenoCodeField = value
            End Set
        End Property

        ''' <summary>
        ''' SerialID and ModuleId are Short values, limited to -32,768 through 32,767. A reply
        ''' carrying 40000 here makes the whole deserialization throw, not just this property.
        ''' </summary>
        Public Property SerialID() As Short
            Get
                Return Me.serialIDField
            End Get
            Set(value As Short)
                Me.serialIDField = value
            End Set
        End Property

        Public Property ModuleId() As Short
            Get
                Return Me.moduleIdField
            End Get
            Set(value As Short)
                Me.moduleIdField = value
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
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set(value As String)
                Me.serialKeyField = value
            End Set
        End Property

        Public Property SerialKeyInvalid() As Boolean
            Get
                Return Me.serialKeyInvalidField
            End Get
            Set(value As Boolean)
                Me.serialKeyInvalidField = value
            End Set
        End Property

        Public Property ExpiryDate() As Date
            Get
                Return Me.expiryDateField
            End Get
            Set(value As Date)
                Me.expiryDateField = value
            End Set
        End Property

        Public Property SoftwareSupplier() As String
            Get
                Return Me.softwareSupplierField
            End Get
            Set(value As String)
                Me.softwareSupplierField = value
            End Set
        End Property

        Public Property AuthorProductRegistration() As String
            Get
                Return Me.authorProductRegistrationField
            End Get
            Set(value As String)
                Me.authorProductRegistrationField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as csDtoProductModuleAppItem elements inside an Application wrapper. A missing
        ''' wrapper leaves Nothing.
        ''' </summary>
        Public Property Application() As csDtoProductModuleAppItem()
            Get
                Return Me.applicationField
            End Get
            Set(value As csDtoProductModuleAppItem())
                Me.applicationField = value
            End Set
        End Property

        Public Property UserConcurrentMode() As Boolean
            Get
                Return Me.userConcurrentModeField
            End Get
            Set(value As Boolean)
                Me.userConcurrentModeField = value
            End Set
        End Property

        Public Property UserAllocSuppress() As Boolean
            Get
                Return Me.userAllocSuppressField
            End Get
            Set(value As Boolean)
                Me.userAllocSuppressField = value
            End Set
        End Property

        Public Property UserAllocUnlimited() As Boolean
            Get
                Return Me.userAllocUnlimitedField
            End Get
            Set(value As Boolean)
                Me.userAllocUnlimitedField = value
            End Set
        End Property
        Public Property Attributes() As String
            Get
                Return Me.attributesField
            End Get
            Set(value As String)
                Me.attributesField = value
            End Set
        End Property

        ''' <summary>
        ''' A positional Boolean array, written as "boolean" child elements. A missing element
        ''' leaves Nothing, so check for Nothing and check the length before indexing.
        ''' </summary>
        Public Property SubModuleEnabled() As Boolean()
            Get
                Return Me.subModuleEnabledField
            End Get
            Set(value As Boolean())
                Me.subModuleEnabledField = value
            End Set
        End Property

        Public Property MapsToApplication() As LS_APPLICATION
            Get
                Return Me.mapsToApplicationField
            End Get
            Set(value As LS_APPLICATION)
                Me.mapsToApplicationField = value
            End Set
        End Property
        Public Property Licensee() As String
            Get
                Return Me.licenseeField
            End Get
            Set(value As String)
                Me.licenseeField = value
            End Set
        End Property
        Public Property LicenseeNo() As String
            Get
                Return Me.licenseeNoField
            End Get
            Set(value As String)
                Me.licenseeNoField = value
            End Set
        End Property
        Public Property BrandID() As Integer
            Get
                Return Me.brandIDField
            End Get
            Set(value As Integer)
                Me.brandIDField = value
            End Set
        End Property


        Public Property WarningNoOfDays() As Integer
            Get
                Return Me.warningNoOfDaysField
            End Get
            Set(value As Integer)
                Me.warningNoOfDaysField = value
            End Set
        End Property

        Public Property AccessDenied() As Boolean
            Get
                Return Me.accessDeniedField
            End Get
            Set(value As Boolean)
                Me.accessDeniedField = value
            End Set
        End Property

        Public Property Expired() As Boolean
            Get
                Return Me.expiredField
            End Get
            Set(value As Boolean)
                Me.expiredField = value
            End Set
        End Property

        Public Property ExpiresSoon() As Boolean
            Get
                Return Me.expiresSoonField
            End Get
            Set(value As Boolean)
                Me.expiresSoonField = value
            End Set
        End Property

        Public Property ExpiresSoonDays() As Long
            Get
                Return Me.expiresSoonDaysField
            End Get
            Set(value As Long)
                Me.expiresSoonDaysField = value
            End Set
        End Property
        Public Property Category() As LS_PRODUCT_SERIAL_MODULE_CAT
            Get
                Return Me.categoryField
            End Get
            Set(value As LS_PRODUCT_SERIAL_MODULE_CAT)
                Me.categoryField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A list wrapper for modules. Item may be Nothing or empty, and the getter returns the stored
    ''' array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductModuleList

        Inherits Object

        ''' <summary>
        ''' Items are written as csDtoProductModuleItem elements inside an Item wrapper.
        ''' </summary>
        Private itemField() As csDtoProductModuleItem

        Public Property Item() As csDtoProductModuleItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoProductModuleItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Product permissions. DemoMode and Denied are independent, and nothing here prevents both
    ''' from being True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductPermissions

        Private demoModeField As Boolean

        Private deniedField As Boolean

        Public Property DemoMode() As Boolean
            Get
                Return Me.demoModeField
            End Get
            Set(value As Boolean)
                Me.demoModeField = value
            End Set
        End Property

        Public Property Denied() As Boolean
            Get
                Return Me.deniedField
            End Get
            Set(value As Boolean)
                Me.deniedField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Connection details for a product. The three Booleans are independent and read as False when
    ''' their elements are missing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductConnection
        Inherits Object
        Private oEMtoANSIField As Boolean
        Private multipleField As Boolean
        Private isSubConnectionField As Boolean
        Private databseField As String
        Private serverNameField As String
        Private dSNField As String
        Private userNameField As String
        Private connectionStringDisplayField As String
        Public Property OEMtoANSI() As Boolean
            Get
                Return Me.oEMtoANSIField
            End Get
            Set(value As Boolean)
                Me.oEMtoANSIField = value
            End Set
        End Property
        Public Property Multiple() As Boolean
            Get
                Return Me.multipleField
            End Get
            Set(value As Boolean)
                Me.multipleField = value
            End Set
        End Property
        Public Property IsSubConnection() As Boolean
            Get
                Return Me.isSubConnectionField
            End Get
            Set(value As Boolean)
                Me.isSubConnectionField = value
            End Set
        End Property
        ''' <summary>
        ''' The same rule applies here. The element on the wire is named Databse, and renaming the
        ''' property drops the value on read without an error.
        ''' </summary>
        Public Property Databse() As String
            Get
                Return Me.databseField
            End Get
            Set(value As String)
                Me.databseField = value
            End Set
        End Property
        Public Property ServerName() As String
            Get
                Return Me.serverNameField
            End Get
            Set(value As String)
                Me.serverNameField = value
            End Set
        End Property
        Public Property DSN() As String
            Get
                Return Me.dSNField
            End Get
            Set(value As String)
                Me.dSNField = value
            End Set
        End Property
        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set(value As String)
                Me.userNameField = value
            End Set
        End Property
        ''' <summary>
        ''' ConnectionStringDisplay is a separate string. Nothing here keeps it in step with DSN,
        ''' ServerName, Databse or UserName.
        ''' </summary>
        Public Property ConnectionStringDisplay() As String
            Get
                Return Me.connectionStringDisplayField
            End Get
            Set(value As String)
                Me.connectionStringDisplayField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Search and sort limits for a product. The Booleans have no matching Specified property, so
    ''' they are always written, and a False cannot be told apart from a value that was never set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductLimitations

        Inherits Object


        Private likeSearchesField As Boolean

        Private nullSearchesField As Boolean

        Private segmentsField As Boolean

        Private caseInsensitiveField As Boolean

        Private topPercentField As Boolean

        Private topRowsField As Boolean

        Private topRowsEmulationField As Boolean

        Private sortMaxField As Short

        Public Property LikeSearches() As Boolean
            Get
                Return Me.likeSearchesField
            End Get
            Set(value As Boolean)
                Me.likeSearchesField = value
            End Set
        End Property

        Public Property NullSearches() As Boolean
            Get
                Return Me.nullSearchesField
            End Get
            Set(value As Boolean)
                Me.nullSearchesField = value
            End Set
        End Property

        Public Property Segments() As Boolean
            Get
                Return Me.segmentsField
            End Get
            Set(value As Boolean)
                Me.segmentsField = value
            End Set
        End Property
        Public Property CaseInsensitive() As Boolean
            Get
                Return Me.caseInsensitiveField
            End Get
            Set(value As Boolean)
                Me.caseInsensitiveField = value
            End Set
        End Property

        Public Property TopPercent() As Boolean
            Get
                Return Me.topPercentField
            End Get
            Set(value As Boolean)
                Me.topPercentField = value
            End Set
        End Property
        Public Property TopRows() As Boolean
            Get
                Return Me.topRowsField
            End Get
            Set(value As Boolean)
                Me.topRowsField = value
            End Set
        End Property
        Public Property TopRowsEmulation() As Boolean
            Get
                Return Me.topRowsEmulationField
            End Get
            Set(value As Boolean)
                Me.topRowsEmulationField = value
            End Set
        End Property

        ''' <summary>
        ''' SortMax is a Short. Values outside -32,768 through 32,767 make deserialization throw.
        ''' </summary>
        Public Property SortMax() As Short
            Get
                Return Me.sortMaxField
            End Get
            Set(value As Short)
                Me.sortMaxField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A product with its settings. Limitations, Connection, Permissions, Branding and Modules are
    ''' Nothing when the service omits them, and each is written only when set. Check each one
    ''' before reading its members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductItem

        Inherits Object

        Private codeField As String

        Private fentenoCodeField As String

        Private alriVikubCodeField As String

        Private descriptionField As String

        Private versionField As String

        Private compileDateField As Date

        Private isVisibleField As Boolean

        Private isPrimaryField As Boolean

        Private hasSuperFieldsField As Boolean

        Private limitationsField As csDtoProductLimitations

        Private connectionField As csDtoProductConnection

        Private permissionsField As csDtoProductPermissions

        Private brandingField As csDtoProductBranding

        Private flagsField() As Boolean

        Private modulesField As csDtoProductModuleList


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
        ''' <summary>
        ''' A text version, so the ordinal comparison caveat on the directory item applies here too.
        ''' </summary>
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set(value As String)
                Me.versionField = value
            End Set
        End Property

        Public Property CompileDate() As Date
            Get
                Return Me.compileDateField
            End Get
            Set(value As Date)
                Me.compileDateField = value
            End Set
        End Property

        Public Property IsVisible() As Boolean
            Get
                Return Me.isVisibleField
            End Get
            Set(value As Boolean)
                Me.isVisibleField = value
            End Set
        End Property

        Public Property IsPrimary() As Boolean
            Get
                Return Me.isPrimaryField
            End Get
            Set(value As Boolean)
                Me.isPrimaryField = value
            End Set
        End Property
        Public Property HasSuperFields() As Boolean
            Get
                Return Me.hasSuperFieldsField
            End Get
            Set(value As Boolean)
                Me.hasSuperFieldsField = value
            End Set
        End Property
        Public Property Limitations() As csDtoProductLimitations
            Get
                Return Me.limitationsField
            End Get
            Set(value As csDtoProductLimitations)
                Me.limitationsField = value
            End Set
        End Property

        Public Property Connection() As csDtoProductConnection
            Get
                Return Me.connectionField
            End Get
            Set(value As csDtoProductConnection)
                Me.connectionField = value
            End Set
        End Property

        Public Property Permissions() As csDtoProductPermissions
            Get
                Return Me.permissionsField
            End Get
            Set(value As csDtoProductPermissions)
                Me.permissionsField = value
            End Set
        End Property
        Public Property Branding() As csDtoProductBranding
            Get
                Return Me.brandingField
            End Get
            Set(value As csDtoProductBranding)
                Me.brandingField = value
            End Set
        End Property

        ''' <summary>
        ''' A positional Boolean array, with the same rules as SubModuleEnabled. It may be Nothing,
        ''' and its length is whatever the service sent.
        ''' </summary>
        Public Property Flags() As Boolean()
            Get
                Return Me.flagsField
            End Get
            Set(value As Boolean())
                Me.flagsField = value
            End Set
        End Property

        ''' <summary>
        ''' Modules is itself a list wrapper, so the module array is at Modules.Item. Either level
        ''' may be Nothing.
        ''' </summary>
        Public Property Modules() As csDtoProductModuleList
            Get
                Return Me.modulesField
            End Get
            Set(value As csDtoProductModuleList)
                Me.modulesField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A list wrapper for products, with the same Nothing and empty-array rules as the other lists.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoProductList

        Inherits Object

        ''' <summary>
        ''' Items are written as csDtoProductItem elements inside an Item wrapper.
        ''' </summary>
        Private itemField() As csDtoProductItem

        Public Property Item() As csDtoProductItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoProductItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A list wrapper for remote security groups. Item may be Nothing or empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoUserRemoteSecGroupList

        Inherits Object

        Private itemField() As csDtoUserRemoteSecGroupItem

        Public Property Item() As csDtoUserRemoteSecGroupItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoUserRemoteSecGroupItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A remote security group. A missing Category element leaves the enum at its zero value, and
    ''' an undefined name makes deserialization throw.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoUserRemoteSecGroupItem
        Inherits Object

        Private codeField As String

        Private descriptionField As String

        Private categoryField As LS_USER_REMOTE_SEC_CATEGORY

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

        Public Property Category() As LS_USER_REMOTE_SEC_CATEGORY
            Get
                Return Me.categoryField
            End Get
            Set(value As LS_USER_REMOTE_SEC_CATEGORY)
                Me.categoryField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' A list of remote security entries plus a switch. Enabled is always written, whether or not
    ''' Item holds any entries, and nothing here ties the two together.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoUserRemoteSecList

        Inherits Object

        ''' <summary>
        ''' A Boolean, so it always reads as False when the element is missing.
        ''' </summary>
        Private enabledField As Boolean

        Private itemField() As csDtoUserRemoteSecItem

        Public Property Enabled() As Boolean
            Get
                Return Me.enabledField
            End Get
            Set(value As Boolean)
                Me.enabledField = value
            End Set
        End Property

        Public Property Item() As csDtoUserRemoteSecItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoUserRemoteSecItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One remote security entry. GroupCode is plain text, and nothing here checks that it matches
    ''' the Code of a csDtoUserRemoteSecGroupItem.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoUserRemoteSecItem

        Inherits Object

        Private codeField As String

        Private passwordField As String

        Private groupCodeField As String

        Public Property Code() As String
            Get
                Return Me.codeField
            End Get
            Set(value As String)
                Me.codeField = value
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

        Public Property GroupCode() As String
            Get
                Return Me.groupCodeField
            End Get
            Set(value As String)
                Me.groupCodeField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' A list wrapper for users. Item may be Nothing or empty, and the getter returns the stored
    ''' array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoUserList

        Inherits Object


        Private itemField() As csDtoUserItem

        Public Property Item() As csDtoUserItem()
            Get
                Return Me.itemField
            End Get
            Set(value As csDtoUserItem())
                Me.itemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One user. Profile is Nothing when the service omits it, so check it before reading
    ''' Profile.Code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoUserItem

        Inherits Object


        Private codeField As String

        Private descriptionField As String

        ''' <summary>
        ''' A nested object. It is written only when it is not Nothing.
        ''' </summary>
        Private profileField As csDtoUserProfileSimple

        Private categoryField As LS_USER_CATEGORY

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

        Public Property Profile() As csDtoUserProfileSimple
            Get
                Return Me.profileField
            End Get
            Set(value As csDtoUserProfileSimple)
                Me.profileField = value
            End Set
        End Property

        ''' <summary>
        ''' An enum, so the missing-element and undefined-name rules of the other Category
        ''' properties apply.
        ''' </summary>
        Public Property Category() As LS_USER_CATEGORY
            Get
                Return Me.categoryField
            End Get
            Set(value As LS_USER_CATEGORY)
                Me.categoryField = value
            End Set
        End Property

    End Class

    ''' <summary>
    ''' A short form of a user profile, reduced to a code and a description.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoUserProfileSimple

        Inherits Object

        Private codeField As String

        Private descriptionField As String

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
    End Class
    ''' <summary>
    ''' Data-link settings. IsValidDirectory is a stored flag, not a check. Changing Directory does
    ''' not reset it, so it holds only what was last received or set.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoSystemDataLinkSettings

        Inherits Object


        Private directoryField As String

        Private forceUpdateField As Boolean

        Private isValidDirectoryField As Boolean

        Public Property Directory() As String
            Get
                Return Me.directoryField
            End Get
            Set(value As String)
                Me.directoryField = value
            End Set
        End Property
        Public Property ForceUpdate() As Boolean
            Get
                Return Me.forceUpdateField
            End Get
            Set(value As Boolean)
                Me.forceUpdateField = value
            End Set
        End Property

        Public Property IsValidDirectory() As Boolean
            Get
                Return Me.isValidDirectoryField
            End Get
            Set(value As Boolean)
                Me.isValidDirectoryField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Mail settings for this server kind. All four values are strings and round-trip without any
    ''' check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoSystemEmailLOTUS

        Inherits Object


        Private serverNameField As String

        Private fileField As String

        Private passwordField As String

        Private replyAddressField As String

        Public Property ServerName() As String
            Get
                Return Me.serverNameField
            End Get
            Set(value As String)
                Me.serverNameField = value
            End Set
        End Property

        Public Property File() As String
            Get
                Return Me.fileField
            End Get
            Set(value As String)
                Me.fileField = value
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

        Public Property ReplyAddress() As String
            Get
                Return Me.replyAddressField
            End Get
            Set(value As String)
                Me.replyAddressField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' POP mail settings, which carry only a port number.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoSystemEmailPOP

        Inherits Object


        Private portNumberField As String

        ''' <summary>
        ''' The port is held as text, so a value such as "25a" round-trips unchecked. Parse it and
        ''' confirm it lies between 0 and 65535 before use.
        ''' </summary>
        Public Property PortNumber() As String
            Get
                Return Me.portNumberField
            End Get
            Set(value As String)
                Me.portNumberField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' MAPI mail settings, which carry only a profile name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoSystemEmailMAPI

        Inherits Object

        Private profileNameField As String

        Public Property ProfileName() As String
            Get
                Return Me.profileNameField
            End Get
            Set(value As String)
                Me.profileNameField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' SMTP mail settings, made of a server name and a port kept as text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoSystemEmailSMTP

        Inherits Object


        Private serverNameField As String

        Private portNumberField As String

        Public Property ServerName() As String
            Get
                Return Me.serverNameField
            End Get
            Set(value As String)
                Me.serverNameField = value
            End Set
        End Property

        ''' <summary>
        ''' The same rule applies: non-numeric text passes through here, so parse and range-check
        ''' the port before use.
        ''' </summary>
        Public Property PortNumber() As String
            Get
                Return Me.portNumberField
            End Get
            Set(value As String)
                Me.portNumberField = value
            End Set
        End Property
    End Class


End Namespace
