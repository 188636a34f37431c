Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' The proxy's data classes and enums that the other Reference files lack (from 053's Agora/WS/Fenteno).
Namespace Sample1.Agora.WS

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

    ''' <summary>
    ''' XmlType fixes the XML namespace for this type, and it must match the service's schema.
    ''' DebuggerStepThrough makes the debugger step over its members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoQuerySuperFieldValueList

        ''' <summary>
        ''' This is the backing array for Item. It stays Nothing until something assigns it or the
        ''' deserializer fills it.
        ''' </summary>
        Private itemField() As csDtoQuerySuperFieldValueItem

        ''' <summary>
        ''' XmlSerializer writes each element of the array as a repeated Item element. A Nothing
        ''' array writes none.
        ''' </summary>
        Public Property Item() As csDtoQuerySuperFieldValueItem()
            Get
                ' This returns the stored array itself, not a copy, so changes made through the
                ' returned array show up in this object.
                Return Me.itemField
            End Get
            Set
                ' The caller's array is stored by reference, so later changes the caller makes to
                ' it are visible here.
                Me.itemField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoQueryConvertDescriptonItem

        ''' <summary>
        ''' This type goes over the wire through XmlSerializer. No property carries an XmlElement
        ''' attribute, so each public property name is also its element name. Renaming
        ''' DescriptionWithPath, CodePath or Found breaks the match with the service's messages. The
        ''' XmlType namespace above must likewise stay equal to the service's.
        ''' </summary>
        Private descriptionWithPathField As String

        Private codePathField As String

        ''' <summary>
        ''' A Boolean field starts as False, so an item whose Found was never set reads as not
        ''' found.
        ''' </summary>
        Private foundField As Boolean

        Public Property DescriptionWithPath() As String
            Get
                Return Me.descriptionWithPathField
            End Get
            Set
                Me.descriptionWithPathField = value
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

        ''' <summary>
        ''' Found is stored exactly as given. Nothing here checks it against CodePath or
        ''' DescriptionWithPath.
        ''' </summary>
        Public Property Found() As Boolean
            Get
                Return Me.foundField
            End Get
            Set
                Me.foundField = value
            End Set
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoQueryConvertDescriptonList

        ''' <summary>
        ''' itemField has no initializer, so Item reads as Nothing until something assigns it.
        ''' Callers must handle Nothing before looping over it.
        ''' </summary>
        Private itemField() As csDtoQueryConvertDescriptonItem

        ''' <summary>
        ''' FoundAll is kept apart from the items. Nothing here recomputes it from each item's
        ''' Found, so the two can disagree when either is set on its own.
        ''' </summary>
        Private foundAllField As Boolean

        Public Property Item() As csDtoQueryConvertDescriptonItem()
            Get
                Return Me.itemField
            End Get
            Set
                ' The setter keeps the array reference it is given. Later changes to that array
                ' show through Item.
                Me.itemField = value
            End Set
        End Property

        Public Property FoundAll() As Boolean
            Get
                Return Me.foundAllField
            End Get
            Set
                Me.foundAllField = value
            End Set
        End Property
    End Class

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
    ''' Top-level lookup definition: category, title, selection mode, data type, code path, current
    ''' value, selection list and type-specific details.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookup

    ''' <summary>
    ''' Category, SelectionMode and DataType are value types, so they are always serialized. Each
    ''' falls back to its enum's default value when absent.
    ''' </summary>
    Private categoryField As LS_LOOKUP_CATEGORY

    Private titleField As String

    Private selectionModeField As LS_LOOKUP_SELECT_MODE

    Private dataTypeField As LS_LOOKUP_DATATYPE

    Private codePathField As String

    ''' <summary>
    ''' Value and SelectionList are separate members and nothing here keeps them consistent.
    ''' </summary>
    Private valueField() As String

    Private selectionListField As csDtoLookupSelectionList

    ''' <summary>
    ''' Details is typed as the abstract csDtoLookupList. XmlSerializer picks the concrete class
    ''' from xsi:type, so callers must test its runtime type, and it may be Nothing.
    ''' </summary>
    Private detailsField As csDtoLookupList

    Public Property Category() As LS_LOOKUP_CATEGORY
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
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

    Public Property SelectionMode() As LS_LOOKUP_SELECT_MODE
        Get
            Return Me.selectionModeField
        End Get
        Set
            Me.selectionModeField = value
        End Set
    End Property

    Public Property DataType() As LS_LOOKUP_DATATYPE
        Get
            Return Me.dataTypeField
        End Get
        Set
            Me.dataTypeField = value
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

    Public Property Value() As String()
        Get
            Return Me.valueField
        End Get
        Set
            Me.valueField = value
        End Set
    End Property

    Public Property SelectionList() As csDtoLookupSelectionList
        Get
            Return Me.selectionListField
        End Get
        Set
            Me.selectionListField = value
        End Set
    End Property

    Public Property Details() As csDtoLookupList
        Get
            Return Me.detailsField
        End Get
        Set
            Me.detailsField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' A column heading and its width. Width is a Short, so it cannot carry values above 32767, and it
    ''' reads zero when absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupColumnItem

    Private descriptionField As String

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
    ''' Wraps the column array under a single Item element. A Nothing array is omitted, so check it
    ''' before iterating.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupColumnList

    Private itemField() As csDtoLookupColumnItem

    Public Property Item() As csDtoLookupColumnItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Date picker state: a show-time flag, a selection mode and an array of current items. This class
    ''' does not tie the number of items to SelectionMode, so consumers must handle Nothing or any
    ''' length.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupDateCurrent

    Private showTimeField As Boolean

    Private selectionModeField As LS_LOOKUP_DATE_SELECTION

    Private itemField() As csDtoLookupDateCurrentItem

    Public Property ShowTime() As Boolean
        Get
            Return Me.showTimeField
        End Get
        Set
            Me.showTimeField = value
        End Set
    End Property

    Public Property SelectionMode() As LS_LOOKUP_DATE_SELECTION
        Get
            Return Me.selectionModeField
        End Get
        Set
            Me.selectionModeField = value
        End Set
    End Property

    Public Property Item() As csDtoLookupDateCurrentItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Day, month and year offsets plus a reporting period code for a date picker's current value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupDateCurrentItem

    ''' <summary>
    ''' The offsets are signed Integers with no range check here. All three read zero when absent,
    ''' so an empty item gives offsets 0, 0, 0.
    ''' </summary>
    Private offsetDayField As Integer

    Private offsetMonthField As Integer

    Private offsetYearField As Integer

    Private reportingPeriodCodeField As String

    Public Property OffsetDay() As Integer
        Get
            Return Me.offsetDayField
        End Get
        Set
            Me.offsetDayField = value
        End Set
    End Property

    Public Property OffsetMonth() As Integer
        Get
            Return Me.offsetMonthField
        End Get
        Set
            Me.offsetMonthField = value
        End Set
    End Property

    Public Property OffsetYear() As Integer
        Get
            Return Me.offsetYearField
        End Get
        Set
            Me.offsetYearField = value
        End Set
    End Property

    Public Property ReportingPeriodCode() As String
        Get
            Return Me.reportingPeriodCodeField
        End Get
        Set
            Me.reportingPeriodCodeField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Date lookup details. It travels in csDtoLookup.Details, typed as csDtoLookupList, so it is
    ''' written and read as an xsi:type-tagged element through the base's XmlInclude.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupDateList
    Inherits csDtoLookupList

    Private currentField As csDtoLookupDateCurrent

    Private reportingCodesField As csDtoLookupDateReportingCodeList

    Public Property Current() As csDtoLookupDateCurrent
        Get
            Return Me.currentField
        End Get
        Set
            Me.currentField = value
        End Set
    End Property

    Public Property ReportingCodes() As csDtoLookupDateReportingCodeList
        Get
            Return Me.reportingCodesField
        End Get
        Set
            Me.reportingCodesField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Pairs a reporting code with a date. DateValue is always written and becomes Date.MinValue when
    ''' its element is absent, so a missing date never reads as Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupDateReportingCodeItem

    Private codeField As String

    Private dateValueField As Date

    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property

    Public Property DateValue() As Date
        Get
            Return Me.dateValueField
        End Get
        Set
            Me.dateValueField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Wraps the reporting-code array so it serializes under a single Item element. A Nothing array is
    ''' left out of the XML entirely.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupDateReportingCodeList

    Private itemField() As csDtoLookupDateReportingCodeItem

    Public Property Item() As csDtoLookupDateReportingCodeItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Dynamic list details. Unlike the fixed and hierarchy lists it has no CurrentIndex or
    ''' DefaultFilterCode. It holds two partial-list flags, columns and rows.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupDynamicList
    Inherits csDtoLookupList

    ''' <summary>
    ''' Both flags read False when absent and are independent. The class does not require
    ''' PartialListVisible to be True for PartialListState to be True.
    ''' </summary>
    Private partialListStateField As Boolean

    Private partialListVisibleField As Boolean

    Private columnsField As csDtoLookupColumnList

    Private itemField() As csDtoLookupDynamicListItem

    Public Property PartialListState() As Boolean
        Get
            Return Me.partialListStateField
        End Get
        Set
            Me.partialListStateField = value
        End Set
    End Property

    Public Property PartialListVisible() As Boolean
        Get
            Return Me.partialListVisibleField
        End Get
        Set
            Me.partialListVisibleField = value
        End Set
    End Property

    Public Property Columns() As csDtoLookupColumnList
        Get
            Return Me.columnsField
        End Get
        Set
            Me.columnsField = value
        End Set
    End Property

    Public Property Item() As csDtoLookupDynamicListItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Row of a dynamic lookup list: a filter code and a string array of values. Either may be Nothing
    ''' when its element was absent.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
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
    ''' Fixed list details. It has the same shape as csDtoLookupHierarchyList, but its rows are
    ''' csDtoLookupFixedListItem, which add an icon.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupFixedList
    Inherits csDtoLookupList

    ''' <summary>
    ''' CurrentIndex is not checked against Item. It reads zero when absent, and zero is also the
    ''' first array index, so zero cannot signal that nothing is selected.
    ''' </summary>
    Private currentIndexField As Integer

    Private defaultFilterCodeField As String

    Private columnsField As csDtoLookupColumnList

    Private itemField() As csDtoLookupFixedListItem

    Public Property CurrentIndex() As Integer
        Get
            Return Me.currentIndexField
        End Get
        Set
            Me.currentIndexField = value
        End Set
    End Property

    Public Property DefaultFilterCode() As String
        Get
            Return Me.defaultFilterCodeField
        End Get
        Set
            Me.defaultFilterCodeField = value
        End Set
    End Property

    Public Property Columns() As csDtoLookupColumnList
        Get
            Return Me.columnsField
        End Get
        Set
            Me.columnsField = value
        End Set
    End Property

    Public Property Item() As csDtoLookupFixedListItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' One row of a fixed lookup list: a filter code, an optional icon and the column values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupFixedListItem

    Private filterCodeField As String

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
    ''' DataType base64Binary makes XmlSerializer write the icon bytes as Base64 text. A Nothing
    ''' array is omitted, while an empty array writes an empty element.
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
    ''' Hierarchical list details: a current index, a default filter code, column definitions and the
    ''' node array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupHierarchyList
    Inherits csDtoLookupList

    ''' <summary>
    ''' CurrentIndex is never checked against the Item array. It can be negative or past the end,
    ''' and it reads zero when absent, so check bounds before indexing.
    ''' </summary>
    Private currentIndexField As Integer

    Private defaultFilterCodeField As String

    Private columnsField As csDtoLookupColumnList

    Private itemField() As csDtoLookupHierarchyListItem

    Public Property CurrentIndex() As Integer
        Get
            Return Me.currentIndexField
        End Get
        Set
            Me.currentIndexField = value
        End Set
    End Property

    Public Property DefaultFilterCode() As String
        Get
            Return Me.defaultFilterCodeField
        End Get
        Set
            Me.defaultFilterCodeField = value
        End Set
    End Property

    Public Property Columns() As csDtoLookupColumnList
        Get
            Return Me.columnsField
        End Get
        Set
            Me.columnsField = value
        End Set
    End Property

    Public Property Item() As csDtoLookupHierarchyListItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' One row of a hierarchical lookup list. The class keeps no link between ID, ParentID, ParentCode
    ''' and ChildCode, so keeping them consistent is left to whoever fills it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupHierarchyListItem

    Private categoryField As LS_LOOKUP_HIERARCHY_ITEM_CATEGORY

    Private filterCodeField As String

    Private idField As Integer

    ''' <summary>
    ''' Depth is a Short. Values above 32767 or below -32768 make deserialization fail.
    ''' </summary>
    Private depthField As Short

    Private parentIDField As Integer

    Private parentCodeField As String

    Private childCodeField As String

    ''' <summary>
    ''' Value serializes as a wrapped element with one string child per entry. Its length is not
    ''' tied here to the number of columns in the owning list.
    ''' </summary>
    Private valueField() As String

    Public Property Category() As LS_LOOKUP_HIERARCHY_ITEM_CATEGORY
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property

    Public Property FilterCode() As String
        Get
            Return Me.filterCodeField
        End Get
        Set
            Me.filterCodeField = value
        End Set
    End Property

    Public Property ID() As Integer
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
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

    Public Property ParentID() As Integer
        Get
            Return Me.parentIDField
        End Get
        Set
            Me.parentIDField = value
        End Set
    End Property

    Public Property ParentCode() As String
        Get
            Return Me.parentCodeField
        End Get
        Set
            Me.parentCodeField = value
        End Set
    End Property

    Public Property ChildCode() As String
        Get
            Return Me.childCodeField
        End Get
        Set
            Me.childCodeField = value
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
    ''' Abstract base for the six list kinds. The XmlInclude attributes let XmlSerializer write and read
    ''' a derived type through xsi:type. A new subclass needs its own XmlInclude here, or serializing it
    ''' through this base fails.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik"),  _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupDynamicList)),  _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupFixedList)),  _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupHierarchyList)),  _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupPeriodList)),  _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupPeriodValueList)),  _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoLookupDateList))>  _
    Public MustInherit Class csDtoLookupList

    ''' <summary>
    ''' Dummy is serialized like any other element and is inherited by every subclass. Removing it
    ''' changes the XML of all six list types.
    ''' </summary>
    Private dummyField As Integer

    Public Property Dummy() As Integer
        Get
            Return Me.dummyField
        End Get
        Set
            Me.dummyField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' One calendar type for the period picker: a code, a description, three visibility flags and its
    ''' own selection mode.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupPeriodCalTypeItem

    Private codeField As String

    Private descriptionField As String

    ''' <summary>
    ''' The three visibility flags read False when absent. csDtoLookupPeriodCurrent carries only
    ''' Plus1 and Plus2 values, so Plus3Visible has no matching value there.
    ''' </summary>
    Private plus1VisibleField As Boolean

    Private plus2VisibleField As Boolean

    Private plus3VisibleField As Boolean

    Private selectionModeField As LS_LOOKUP_PERIOD_SELECTION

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

    Public Property Plus1Visible() As Boolean
        Get
            Return Me.plus1VisibleField
        End Get
        Set
            Me.plus1VisibleField = value
        End Set
    End Property

    Public Property Plus2Visible() As Boolean
        Get
            Return Me.plus2VisibleField
        End Get
        Set
            Me.plus2VisibleField = value
        End Set
    End Property

    Public Property Plus3Visible() As Boolean
        Get
            Return Me.plus3VisibleField
        End Get
        Set
            Me.plus3VisibleField = value
        End Set
    End Property

    Public Property SelectionMode() As LS_LOOKUP_PERIOD_SELECTION
        Get
            Return Me.selectionModeField
        End Get
        Set
            Me.selectionModeField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Wraps the calendar-type array under a single Item element. A Nothing array is omitted, so check
    ''' it before iterating.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupPeriodCalTypeList

    Private itemField() As csDtoLookupPeriodCalTypeItem

    Public Property Item() As csDtoLookupPeriodCalTypeItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Current state of a period picker: range bounds with their display text, calendar type, two extra
    ''' values and a reporting code.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupPeriodCurrent

    ''' <summary>
    ''' MaxPeriods is a Short, so values beyond its range fail to deserialize. Nothing here checks
    ''' it against the span from FromValue to ToValue.
    ''' </summary>
    Private maxPeriodsField As Short

    Private currentPeriodField As Integer

    ''' <summary>
    ''' AllowZeroPeriods is data only. The class itself does not stop FromValue or ToValue being
    ''' zero.
    ''' </summary>
    Private allowZeroPeriodsField As Boolean

    ''' <summary>
    ''' FromValue and ToValue are not ordered here. Their display strings are separate fields, not
    ''' derived from them, so changing a value without its display text leaves the text stale.
    ''' </summary>
    Private fromValueField As Integer

    Private toValueField As Integer

    Private fromValueDisplayField As String

    Private toValueDisplayField As String

    ''' <summary>
    ''' CalType is plain text. No match against a Code in csDtoLookupPeriodCalTypeList is checked
    ''' here.
    ''' </summary>
    Private calTypeField As String

    Private plus1Field As Integer

    Private plus2Field As Integer

    Private reportingPeriodCodeField As String

    Public Property MaxPeriods() As Short
        Get
            Return Me.maxPeriodsField
        End Get
        Set
            Me.maxPeriodsField = value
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

    Public Property AllowZeroPeriods() As Boolean
        Get
            Return Me.allowZeroPeriodsField
        End Get
        Set
            Me.allowZeroPeriodsField = value
        End Set
    End Property

    Public Property FromValue() As Integer
        Get
            Return Me.fromValueField
        End Get
        Set
            Me.fromValueField = value
        End Set
    End Property

    Public Property ToValue() As Integer
        Get
            Return Me.toValueField
        End Get
        Set
            Me.toValueField = value
        End Set
    End Property

    Public Property FromValueDisplay() As String
        Get
            Return Me.fromValueDisplayField
        End Get
        Set
            Me.fromValueDisplayField = value
        End Set
    End Property

    Public Property ToValueDisplay() As String
        Get
            Return Me.toValueDisplayField
        End Get
        Set
            Me.toValueDisplayField = value
        End Set
    End Property

    Public Property CalType() As String
        Get
            Return Me.calTypeField
        End Get
        Set
            Me.calTypeField = value
        End Set
    End Property

    Public Property Plus1() As Integer
        Get
            Return Me.plus1Field
        End Get
        Set
            Me.plus1Field = value
        End Set
    End Property

    Public Property Plus2() As Integer
        Get
            Return Me.plus2Field
        End Get
        Set
            Me.plus2Field = value
        End Set
    End Property

    Public Property ReportingPeriodCode() As String
        Get
            Return Me.reportingPeriodCodeField
        End Get
        Set
            Me.reportingPeriodCodeField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Period lookup details grouping current state, calendar types, reporting codes and a value list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupPeriodList
    Inherits csDtoLookupList

    ''' <summary>
    ''' Each member is a separate reference and may be Nothing after deserialization. Nothing here
    ''' ties Current.CalType or Current.ReportingPeriodCode to entries in CalTypes or
    ''' ReportingCodes.
    ''' </summary>
    Private currentField As csDtoLookupPeriodCurrent

    Private calTypesField As csDtoLookupPeriodCalTypeList

    Private reportingCodesField As csDtoLookupPeriodReportingCodeList

    Private valueListField As csDtoLookupPeriodValueList

    Public Property Current() As csDtoLookupPeriodCurrent
        Get
            Return Me.currentField
        End Get
        Set
            Me.currentField = value
        End Set
    End Property

    Public Property CalTypes() As csDtoLookupPeriodCalTypeList
        Get
            Return Me.calTypesField
        End Get
        Set
            Me.calTypesField = value
        End Set
    End Property

    Public Property ReportingCodes() As csDtoLookupPeriodReportingCodeList
        Get
            Return Me.reportingCodesField
        End Get
        Set
            Me.reportingCodesField = value
        End Set
    End Property

    Public Property ValueList() As csDtoLookupPeriodValueList
        Get
            Return Me.valueListField
        End Get
        Set
            Me.valueListField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Reporting code with its current period in numeric and display form.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupPeriodReportingCodeItem

    Private codeField As String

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

    ''' <summary>
    ''' CurrentPeriod and CurrentPeriodDisplay are set independently and nothing here keeps them in
    ''' step. CurrentPeriod reads zero when its element is missing.
    ''' </summary>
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
    ''' Wraps the period reporting-code array under a single Item element. A Nothing array is omitted,
    ''' so check it before iterating.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupPeriodReportingCodeList

    Private itemField() As csDtoLookupPeriodReportingCodeItem

    Public Property Item() As csDtoLookupPeriodReportingCodeItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' A period number with its display text. Period is always serialized and reads zero when absent.
    ''' PeriodDisplay may be Nothing and is not derived from Period here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupPeriodValueItem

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
    ''' Array of period values. It is both a csDtoLookupList subclass and the ValueList member of
    ''' csDtoLookupPeriodList, so it can appear on its own or nested.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupPeriodValueList
    Inherits csDtoLookupList

    Private itemField() As csDtoLookupPeriodValueItem

    Public Property Item() As csDtoLookupPeriodValueItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' One selected entry as a string array. Its length is not checked against the lookup's columns or
    ''' values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupSelectionItem

    Private valueField() As String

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
    ''' Wraps the selection array under a single Item element. A Nothing array is omitted, so check it
    ''' before iterating.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoLookupSelectionList

    Private itemField() As csDtoLookupSelectionItem

    Public Property Item() As csDtoLookupSelectionItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' One server-list row: Group and Code strings, one integer slot and four text slots. This class
    ''' gives the slots no fixed meaning.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoStoreServerItem

    Private groupField As String

    Private codeField As String

    ''' <summary>
    ''' DataInteger is always serialized and reads zero when absent, so zero cannot be told apart
    ''' from a missing value.
    ''' </summary>
    Private dataIntegerField As Integer

    ''' <summary>
    ''' The four text slots are independent. Any of them may be Nothing after deserialization if its
    ''' element was absent.
    ''' </summary>
    Private dataText1Field As String

    Private dataText2Field As String

    Private dataText3Field As String

    Private dataText4Field As String

    Public Property Group() As String
        Get
            Return Me.groupField
        End Get
        Set
            Me.groupField = value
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

    Public Property DataInteger() As Integer
        Get
            Return Me.dataIntegerField
        End Get
        Set
            Me.dataIntegerField = value
        End Set
    End Property

    Public Property DataText1() As String
        Get
            Return Me.dataText1Field
        End Get
        Set
            Me.dataText1Field = value
        End Set
    End Property

    Public Property DataText2() As String
        Get
            Return Me.dataText2Field
        End Get
        Set
            Me.dataText2Field = value
        End Set
    End Property

    Public Property DataText3() As String
        Get
            Return Me.dataText3Field
        End Get
        Set
            Me.dataText3Field = value
        End Set
    End Property

    Public Property DataText4() As String
        Get
            Return Me.dataText4Field
        End Get
        Set
            Me.dataText4Field = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Wrapper for the server array. Item serializes as one element holding a child per entry. A
    ''' Nothing array is omitted, so check it before iterating.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoStoreServerList

    Private itemField() As csDtoStoreServerItem

    Public Property Item() As csDtoStoreServerItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Version and VersionBuild are plain text, not System.Version. Parse them before comparing
    ''' numerically, since ordinal string comparison puts "10" before "9".
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoSystemAssembly

    Private versionField As String

    Private versionBuildField As String

    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property

    Public Property VersionBuild() As String
        Get
            Return Me.versionBuildField
        End Get
        Set
            Me.versionBuildField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Mail settings record. XmlSerializer maps each public property to an element of the same name in
    ''' the XmlType namespace. Renaming a property, or changing that namespace, changes the XML the
    ''' service expects.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoSystemEmail

    ''' <summary>
    ''' MailSystem, PassedTest and TimeOut are value types, so they are always written. When their
    ''' elements are missing from incoming XML they keep their defaults, zero or False.
    ''' </summary>
    Private mailSystemField As LS_EMAIL_SYSTEM

    Private passedTestField As Boolean

    Private userNameField As String

    Private passwordField As String

    Private replyAddressField As String

    Private timeOutField As Integer

    ''' <summary>
    ''' Each of the four sub-records is its own property. Any left as Nothing is simply left out of
    ''' the XML, so check for Nothing before use.
    ''' </summary>
    Private sMTPField As csDtoSystemEmailSMTP

    Private mAPIField As csDtoSystemEmailMAPI

    Private pOPField As csDtoSystemEmailPOP

    Private lOTUSField As csDtoSystemEmailLOTUS

    Public Property MailSystem() As LS_EMAIL_SYSTEM
        Get
            Return Me.mailSystemField
        End Get
        Set
            Me.mailSystemField = value
        End Set
    End Property

    Public Property PassedTest() As Boolean
        Get
            Return Me.passedTestField
        End Get
        Set
            Me.passedTestField = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return Me.userNameField
        End Get
        Set
            Me.userNameField = value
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

    Public Property ReplyAddress() As String
        Get
            Return Me.replyAddressField
        End Get
        Set
            Me.replyAddressField = value
        End Set
    End Property

    ''' <summary>
    ''' TimeOut is stored as sent. No unit or range is checked here.
    ''' </summary>
    Public Property TimeOut() As Integer
        Get
            Return Me.timeOutField
        End Get
        Set
            Me.timeOutField = value
        End Set
    End Property

    Public Property SMTP() As csDtoSystemEmailSMTP
        Get
            Return Me.sMTPField
        End Get
        Set
            Me.sMTPField = value
        End Set
    End Property

    Public Property MAPI() As csDtoSystemEmailMAPI
        Get
            Return Me.mAPIField
        End Get
        Set
            Me.mAPIField = value
        End Set
    End Property

    Public Property POP() As csDtoSystemEmailPOP
        Get
            Return Me.pOPField
        End Get
        Set
            Me.pOPField = value
        End Set
    End Property

    Public Property LOTUS() As csDtoSystemEmailLOTUS
        Get
            Return Me.lOTUSField
        End Get
        Set
            Me.lOTUSField = value
        End Set
    End Property
    End Class

    ''' <summary>
    ''' Licence details record. Every public property round-trips as an element named after it, so
    ''' renaming one changes the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
    System.SerializableAttribute(),  _
    System.Diagnostics.DebuggerStepThroughAttribute(),  _
    System.ComponentModel.DesignerCategoryAttribute("code"),  _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Class csDtoSystemSerialisation

    Private licenseeField As String

    Private licenseeNoField As String

    ''' <summary>
    ''' ExpiryDate is a value type and is always serialized. An absent element leaves it at
    ''' Date.MinValue, never Nothing.
    ''' </summary>
    Private expiryDateField As Date

    Private softwareSupplierField As String

    ''' <summary>
    ''' ModeDemo, ModeDeveloper and IsInvalid default to False when the service leaves them out. An
    ''' absent IsInvalid therefore reads as False.
    ''' </summary>
    Private modeDemoField As Boolean

    Private modeDeveloperField As Boolean

    Private isInvalidField As Boolean

    Public Property Licensee() As String
        Get
            Return Me.licenseeField
        End Get
        Set
            Me.licenseeField = value
        End Set
    End Property

    Public Property LicenseeNo() As String
        Get
            Return Me.licenseeNoField
        End Get
        Set
            Me.licenseeNoField = value
        End Set
    End Property

    Public Property ExpiryDate() As Date
        Get
            Return Me.expiryDateField
        End Get
        Set
            Me.expiryDateField = value
        End Set
    End Property

    Public Property SoftwareSupplier() As String
        Get
            Return Me.softwareSupplierField
        End Get
        Set
            Me.softwareSupplierField = value
        End Set
    End Property

    Public Property ModeDemo() As Boolean
        Get
            Return Me.modeDemoField
        End Get
        Set
            Me.modeDemoField = value
        End Set
    End Property

    Public Property ModeDeveloper() As Boolean
        Get
            Return Me.modeDeveloperField
        End Get
        Set
            Me.modeDeveloperField = value
        End Set
    End Property

    Public Property IsInvalid() As Boolean
        Get
            Return Me.isInvalidField
        End Get
        Set
            Me.isInvalidField = value
        End Set
    End Property
    End Class

End Namespace
