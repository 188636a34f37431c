' Declares the data records that the administration web service sends and receives over SOAP, and
' the event-argument type that hands back the result of an asynchronous Ping. The records nest
' into three trees: users, products with their modules, and session reports, plus one
' session-control record. No record computes or checks anything, because each property only reads
' and writes its own private field. All meaning therefore lives in the values that the service and
' callers put there. XmlSerializer turns each public property into an XML element in the service
' namespace and back, so property names, types and that namespace together form the wire contract.
Option Strict Off
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel
Imports System.Xml.Serialization


Namespace Agora.Admin
    
    ''' <summary>
    ''' Holds the password text of one user together with the rules that go with it.
    ''' SerializableAttribute lets binary formatters copy the private fields directly, so renaming a
    ''' field breaks binary round trips even when the XML names stay the same. DebuggerStepThrough
    ''' makes the debugger step over these accessors, and DesignerCategory("code") opens the class
    ''' as code instead of in a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoUserAdminPassword
        
        ''' <summary>
        ''' Nothing leaves the element out on write, and a missing element leaves Nothing on read,
        ''' so an empty string and Nothing reach the receiver as different things.
        ''' </summary>
        Private passwordField As String
        
        ''' <summary>
        ''' This is a value type with no companion Specified flag, so it is always written. An
        ''' untouched record sends 0, which the receiver cannot tell apart from a deliberate 0.
        ''' </summary>
        Private expiresAfterDaysField As Integer
        
        ''' <summary>
        ''' Defaults to Date.MinValue (1 January of year 1) when never set or when the element is
        ''' absent. It is always written as an xs:dateTime, so test for that default before treating
        ''' the value as a real expiry.
        ''' </summary>
        Private expiryDateField As Date
        
        Private isMandatoryField As Boolean
        
        ''' <summary>
        ''' Short limits this to the range -32768 to 32767. A reply that carries a larger number,
        ''' such as 40000, makes deserialization throw instead of wrapping.
        ''' </summary>
        Private minLengthField As Short
        
        Private isComplexField As Boolean
        
        Private forceChangeField As Boolean
        
        ''' <summary>
        ''' No setter here validates anything, so an empty, Nothing or very long value is stored
        ''' unchanged. Nothing in this record compares the text against MinLength or IsComplex.
        ''' </summary>
        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set
                Me.passwordField = value
            End Set
        End Property
        
        Public Property ExpiresAfterDays() As Integer
            Get
                Return Me.expiresAfterDaysField
            End Get
            Set
                Me.expiresAfterDaysField = value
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
        
        Public Property IsMandatory() As Boolean
            Get
                Return Me.isMandatoryField
            End Get
            Set
                Me.isMandatoryField = value
            End Set
        End Property
        
        Public Property MinLength() As Short
            Get
                Return Me.minLengthField
            End Get
            Set
                Me.minLengthField = value
            End Set
        End Property
        
        Public Property IsComplex() As Boolean
            Get
                Return Me.isComplexField
            End Get
            Set
                Me.isComplexField = value
            End Set
        End Property
        
        Public Property ForceChange() As Boolean
            Get
                Return Me.forceChangeField
            End Get
            Set
                Me.forceChangeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Names the profile a user belongs to by code and description. Session report items carry only
    ''' a profile code string, not this record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoUserAdminProfile
        
        ''' <summary>
        ''' Any match against ProfileCode on an active session item is by this string alone, because
        ''' the records hold no object reference between them.
        ''' </summary>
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
    ''' Represents one user: identity strings, a category, and one reference for each sub-record.
    ''' Each sub-record reference stays Nothing until it is set or received, and XmlSerializer omits
    ''' the element for Nothing. Code that reads Profile, Password or the other parts must therefore
    ''' test for Nothing before dereferencing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoUserAdminItem
        
        Private codeField As String
        
        Private descriptionField As String
        
        ''' <summary>
        ''' Enum values go on the wire as the member name. A name that the enum does not have makes
        ''' the whole deserialization fail, so members must be added or renamed on both sides
        ''' together.
        ''' </summary>
        Private categoryField As LS_USER_CATEGORY
        
        ''' <summary>
        ''' The setter stores the object it is given, not a copy. Two items assigned the same
        ''' profile object therefore see each other's edits.
        ''' </summary>
        Private profileField As csDtoUserAdminProfile
        
        Private passwordField As csDtoUserAdminPassword
        
        Private integratedSecurityField As csDtoUserAdminIntegratedSecurity
        
        Private productMappingField As csDtoUserAdminProductMapping
        
        Private logonStatusField As csDtoUserAdminItemLogonStatus
        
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
        
        Public Property Category() As LS_USER_CATEGORY
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reading Profile.Code throws NullReferenceException when the reply left the Profile
        ''' element out.
        ''' </summary>
        Public Property Profile() As csDtoUserAdminProfile
            Get
                Return Me.profileField
            End Get
            Set
                Me.profileField = value
            End Set
        End Property
        
        Public Property Password() As csDtoUserAdminPassword
            Get
                Return Me.passwordField
            End Get
            Set
                ' Item.Password is the whole password record, and the text itself is
                ' Item.Password.Password. Reaching the text throws NullReferenceException when the
                ' record was never set.
                Me.passwordField = value
            End Set
        End Property
        
        Public Property IntegratedSecurity() As csDtoUserAdminIntegratedSecurity
            Get
                Return Me.integratedSecurityField
            End Get
            Set
                Me.integratedSecurityField = value
            End Set
        End Property
        
        Public Property ProductMapping() As csDtoUserAdminProductMapping
            Get
                Return Me.productMappingField
            End Get
            Set
                Me.productMappingField = value
            End Set
        End Property
        
        Public Property LogonStatus() As csDtoUserAdminItemLogonStatus
            Get
                Return Me.logonStatusField
            End Get
            Set
                Me.logonStatusField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps the user items in one array property. By default the array becomes an Item wrapper
    ''' element with one child per entry, named after the item type. A null array drops the wrapper,
    ''' while an empty array writes an empty one. On read, Nothing means the wrapper was absent and
    ''' a zero-length array means it was empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoUserAdminList
        
        ''' <summary>
        ''' The getter returns this same array, not a copy, so changing an element through Item
        ''' changes the list in place. The number of users comes only from the array length.
        ''' </summary>
        Private itemField() As csDtoUserAdminItem
        
        Public Property Item() As csDtoUserAdminItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds per-application usage figures for a module: a ceiling, a current figure and an expiry.
    ''' Nothing here compares UserCurrent with UserMax. For example, UserMax 5 and UserCurrent 7
    ''' deserializes as is, so any limit check falls to the reader.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductModuleAppItem
        
        Private userMaxField As Integer
        
        Private userCurrentField As Integer
        
        Private expiryDateField As Date
        
        Public Property UserMax() As Integer
            Get
                Return Me.userMaxField
            End Get
            Set
                Me.userMaxField = value
            End Set
        End Property
        
        Public Property UserCurrent() As Integer
            Get
                Return Me.userCurrentField
            End Get
            Set
                Me.userCurrentField = value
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
    End Class
    
    ''' <summary>
    ''' Describes one module of a product: serial data, licensee text, per-application usage, expiry
    ''' flags and a category. Expired, ExpiresSoon and AccessDenied are stored values, not computed
    ''' from ExpiryDate or WarningNoOfDays here. They can disagree with the dates if a caller
    ''' changes one without the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductModuleItem
        
        ''' <summary>
        ''' The element name is FentenoCode as spelled. The service matches elements by exact name,
        ''' so changing the spelling here loses the value.
        ''' </summary>
        Private fentenoCodeField As String
        
        ''' <summary>
        ''' This is a Short, like ModuleId, so both IDs must stay within -32768 to 32767 for the
        ''' message to deserialize.
        ''' </summary>
        Private serialIDField As Short
        
        Private moduleIdField As Short
        
        Private descriptionField As String
        
        ''' <summary>
        ''' Travels as ordinary element text. SerialKeyInvalid is a separate stored flag and is not
        ''' recomputed when this value changes.
        ''' </summary>
        Private serialKeyField As String
        
        Private serialKeyInvalidField As Boolean
        
        Private expiryDateField As Date
        
        Private softwareSupplierField As String
        
        Private authorProductRegistrationField As String
        
        ''' <summary>
        ''' Serialized as an Application wrapper with one csDtoProductModuleAppItem child per entry.
        ''' The getter hands out the live array.
        ''' </summary>
        Private applicationField() As csDtoProductModuleAppItem
        
        Private userConcurrentModeField As Boolean
        
        Private userAllocSuppressField As Boolean
        
        Private userAllocUnlimitedField As Boolean
        
        Private attributesField As String
        
        ''' <summary>
        ''' A Boolean array, written as a SubModuleEnabled wrapper of boolean child elements whose
        ''' only meaning is their position. Inserting or removing an entry shifts every later index.
        ''' </summary>
        Private subModuleEnabledField() As Boolean
        
        ''' <summary>
        ''' Follows the same enum rule as Category: the member name is written, and an unknown name
        ''' fails the read.
        ''' </summary>
        Private mapsToApplicationField As LS_APPLICATION
        
        Private licenseeField As String
        
        Private licenseeNoField As String
        
        Private brandIDField As Integer
        
        ''' <summary>
        ''' This is an Integer, while ExpiresSoonDays is a Long. Copying ExpiresSoonDays into an
        ''' Integer is a narrowing conversion. Option Strict Off lets it compile without a cast, and
        ''' it throws OverflowException at run time for values above 2147483647.
        ''' </summary>
        Private warningNoOfDaysField As Integer
        
        Private accessDeniedField As Boolean
        
        Private expiredField As Boolean
        
        Private expiresSoonField As Boolean
        
        Private expiresSoonDaysField As Long
        
        ''' <summary>
        ''' Uses the enum-name rule again. An absent element reads as the enum's zero value.
        ''' </summary>
        Private categoryField As LS_PRODUCT_SERIAL_MODULE_CAT
        
        Public Property FentenoCode() As String
            Get
                Return Me.fentenoCodeField
            End Get
            Set
                Me.fentenoCodeField = value
            End Set
        End Property
        
        Public Property SerialID() As Short
            Get
                Return Me.serialIDField
            End Get
            Set
                Me.serialIDField = value
            End Set
        End Property
        
        Public Property ModuleId() As Short
            Get
                Return Me.moduleIdField
            End Get
            Set
                Me.moduleIdField = value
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
        
        Public Property SerialKey() As String
            Get
                Return Me.serialKeyField
            End Get
            Set
                Me.serialKeyField = value
            End Set
        End Property
        
        Public Property SerialKeyInvalid() As Boolean
            Get
                Return Me.serialKeyInvalidField
            End Get
            Set
                Me.serialKeyInvalidField = value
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
        
        Public Property AuthorProductRegistration() As String
            Get
                Return Me.authorProductRegistrationField
            End Get
            Set
                Me.authorProductRegistrationField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Assigning Nothing removes the Application wrapper from the next message. Assigning an
        ''' empty array sends an empty wrapper. Readers see Nothing and a zero-length array
        ''' respectively.
        ''' </summary>
        Public Property Application() As csDtoProductModuleAppItem()
            Get
                Return Me.applicationField
            End Get
            Set
                Me.applicationField = value
            End Set
        End Property
        
        Public Property UserConcurrentMode() As Boolean
            Get
                Return Me.userConcurrentModeField
            End Get
            Set
                Me.userConcurrentModeField = value
            End Set
        End Property
        
        Public Property UserAllocSuppress() As Boolean
            Get
                Return Me.userAllocSuppressField
            End Get
            Set
                Me.userAllocSuppressField = value
            End Set
        End Property
        
        Public Property UserAllocUnlimited() As Boolean
            Get
                Return Me.userAllocUnlimitedField
            End Get
            Set
                Me.userAllocUnlimitedField = value
            End Set
        End Property
        
        Public Property Attributes() As String
            Get
                Return Me.attributesField
            End Get
            Set
                Me.attributesField = value
            End Set
        End Property
        
        Public Property SubModuleEnabled() As Boolean()
            Get
                Return Me.subModuleEnabledField
            End Get
            Set
                Me.subModuleEnabledField = value
            End Set
        End Property
        
        Public Property MapsToApplication() As LS_APPLICATION
            Get
                Return Me.mapsToApplicationField
            End Get
            Set
                Me.mapsToApplicationField = value
            End Set
        End Property
        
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
        
        Public Property BrandID() As Integer
            Get
                Return Me.brandIDField
            End Get
            Set
                Me.brandIDField = value
            End Set
        End Property
        
        Public Property WarningNoOfDays() As Integer
            Get
                Return Me.warningNoOfDaysField
            End Get
            Set
                Me.warningNoOfDaysField = value
            End Set
        End Property
        
        Public Property AccessDenied() As Boolean
            Get
                Return Me.accessDeniedField
            End Get
            Set
                Me.accessDeniedField = value
            End Set
        End Property
        
        Public Property Expired() As Boolean
            Get
                Return Me.expiredField
            End Get
            Set
                Me.expiredField = value
            End Set
        End Property
        
        Public Property ExpiresSoon() As Boolean
            Get
                Return Me.expiresSoonField
            End Get
            Set
                Me.expiresSoonField = value
            End Set
        End Property
        
        Public Property ExpiresSoonDays() As Long
            Get
                Return Me.expiresSoonDaysField
            End Get
            Set
                Me.expiresSoonDaysField = value
            End Set
        End Property
        
        Public Property Category() As LS_PRODUCT_SERIAL_MODULE_CAT
            Get
                Return Me.categoryField
            End Get
            Set
                Me.categoryField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds a product's modules as one array and is reached through the Modules property of a
    ''' product item. A full walk goes from product list to product item, module list, module item
    ''' and app item, and Nothing is possible at each reference step.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductModuleList
        
        Private itemField() As csDtoProductModuleItem
        
        Public Property Item() As csDtoProductModuleItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Carries two images as raw bytes. The base64Binary data type makes each array travel as
    ''' base64 text, which grows it by about a third: 3 bytes become 4 characters, and 10 bytes pad
    ''' out to 16.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductBranding
        
        Private iconLargeField() As Byte
        
        Private iconSmallField() As Byte
        
        ''' <summary>
        ''' Fixes the element's schema type as base64Binary. Changing it to hexBinary would write
        ''' two hex digits per byte instead, so 10 bytes would become 20 characters and the wire
        ''' format would change.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property IconLarge() As Byte()
            Get
                Return Me.iconLargeField
            End Get
            Set
                Me.iconLargeField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Uses the same encoding as IconLarge. A Nothing array omits the element, and an empty
        ''' array writes an empty element that reads back as a zero-length array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
        Public Property IconSmall() As Byte()
            Get
                Return Me.iconSmallField
            End Get
            Set
                Me.iconSmallField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds two stored switches for a product. Both default to False when their elements are
    ''' absent, so a reply that lacks them reads as not denied and not in demo mode.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductPermissions
        
        Private demoModeField As Boolean
        
        Private deniedField As Boolean
        
        Public Property DemoMode() As Boolean
            Get
                Return Me.demoModeField
            End Get
            Set
                Me.demoModeField = value
            End Set
        End Property
        
        Public Property Denied() As Boolean
            Get
                Return Me.deniedField
            End Get
            Set
                Me.deniedField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Describes how a product reaches its data: flags, target names and a display string.
    ''' ConnectionStringDisplay is a separate stored string, not built here from ServerName,
    ''' Databse, DSN and UserName, so editing those parts leaves it unchanged.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductConnection
        
        ''' <summary>
        ''' The property name OEMtoANSI becomes the element name exactly, capitals included, because
        ''' XmlSerializer matches element names case-sensitively.
        ''' </summary>
        Private oEMtoANSIField As Boolean
        
        Private multipleField As Boolean
        
        Private isSubConnectionField As Boolean
        
        ''' <summary>
        ''' The element name is Databse as spelled. Changing the spelling on one side only stops the
        ''' value from arriving.
        ''' </summary>
        Private databseField As String
        
        Private serverNameField As String
        
        Private dSNField As String
        
        Private userNameField As String
        
        Private connectionStringDisplayField As String
        
        Public Property OEMtoANSI() As Boolean
            Get
                Return Me.oEMtoANSIField
            End Get
            Set
                Me.oEMtoANSIField = value
            End Set
        End Property
        
        Public Property Multiple() As Boolean
            Get
                Return Me.multipleField
            End Get
            Set
                Me.multipleField = value
            End Set
        End Property
        
        Public Property IsSubConnection() As Boolean
            Get
                Return Me.isSubConnectionField
            End Get
            Set
                Me.isSubConnectionField = value
            End Set
        End Property
        
        Public Property Databse() As String
            Get
                Return Me.databseField
            End Get
            Set
                Me.databseField = value
            End Set
        End Property
        
        Public Property ServerName() As String
            Get
                Return Me.serverNameField
            End Get
            Set
                Me.serverNameField = value
            End Set
        End Property
        
        Public Property DSN() As String
            Get
                Return Me.dSNField
            End Get
            Set
                Me.dSNField = value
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
        
        Public Property ConnectionStringDisplay() As String
            Get
                Return Me.connectionStringDisplayField
            End Get
            Set
                Me.connectionStringDisplayField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Lists which query features a product allows, as seven booleans and a sort ceiling. All eight
    ''' members are value types and are always written. A freshly built record therefore sends every
    ''' switch as False and SortMax as 0 instead of leaving them out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductLimitations
        
        Private likeSearchesField As Boolean
        
        Private nullSearchesField As Boolean
        
        Private segmentsField As Boolean
        
        Private caseInsensitiveField As Boolean
        
        Private topPercentField As Boolean
        
        Private topRowsField As Boolean
        
        Private topRowsEmulationField As Boolean
        
        ''' <summary>
        ''' This is a Short, so its maximum is 32767, and nothing here rejects 0 or negative values.
        ''' </summary>
        Private sortMaxField As Short
        
        Public Property LikeSearches() As Boolean
            Get
                Return Me.likeSearchesField
            End Get
            Set
                Me.likeSearchesField = value
            End Set
        End Property
        
        Public Property NullSearches() As Boolean
            Get
                Return Me.nullSearchesField
            End Get
            Set
                Me.nullSearchesField = value
            End Set
        End Property
        
        Public Property Segments() As Boolean
            Get
                Return Me.segmentsField
            End Get
            Set
                Me.segmentsField = value
            End Set
        End Property
        
        Public Property CaseInsensitive() As Boolean
            Get
                Return Me.caseInsensitiveField
            End Get
            Set
                Me.caseInsensitiveField = value
            End Set
        End Property
        
        Public Property TopPercent() As Boolean
            Get
                Return Me.topPercentField
            End Get
            Set
                Me.topPercentField = value
            End Set
        End Property
        
        Public Property TopRows() As Boolean
            Get
                Return Me.topRowsField
            End Get
            Set
                Me.topRowsField = value
            End Set
        End Property
        
        Public Property TopRowsEmulation() As Boolean
            Get
                Return Me.topRowsEmulationField
            End Get
            Set
                Me.topRowsEmulationField = value
            End Set
        End Property
        
        Public Property SortMax() As Short
            Get
                Return Me.sortMaxField
            End Get
            Set
                Me.sortMaxField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Represents one product: identity codes, version, build date, visibility flags, and
    ''' references to limitation, connection, permission, branding and module records. Each of those
    ''' five references can be Nothing after deserialization if the service leaves the element out,
    ''' so readers should test each one before use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductItem
        
        Private codeField As String
        
        ''' <summary>
        ''' Same exact-name rule as FentenoCode on the module record.
        ''' </summary>
        Private fentenoCodeField As String
        
        ''' <summary>
        ''' Code, FentenoCode and AlriVikubCode are independent strings, each written under its own
        ''' property name, and nothing here keeps them in step.
        ''' </summary>
        Private alriVikubCodeField As String
        
        Private descriptionField As String
        
        Private versionField As String
        
        ''' <summary>
        ''' An unset value goes out as year 1, so a receiver sees a concrete date rather than a
        ''' missing one.
        ''' </summary>
        Private compileDateField As Date
        
        Private isVisibleField As Boolean
        
        Private isPrimaryField As Boolean
        
        Private hasSuperFieldsField As Boolean
        
        Private limitationsField As csDtoProductLimitations
        
        Private connectionField As csDtoProductConnection
        
        Private permissionsField As csDtoProductPermissions
        
        Private brandingField As csDtoProductBranding
        
        ''' <summary>
        ''' A positional Boolean array, like SubModuleEnabled. Nothing in this record names the
        ''' positions, so only order and length carry meaning.
        ''' </summary>
        Private flagsField() As Boolean
        
        ''' <summary>
        ''' This holds a list object rather than a bare array, so the XML nests one level deeper:
        ''' Modules, then Item, then one element per module.
        ''' </summary>
        Private modulesField As csDtoProductModuleList
        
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
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property CompileDate() As Date
            Get
                Return Me.compileDateField
            End Get
            Set
                Me.compileDateField = value
            End Set
        End Property
        
        Public Property IsVisible() As Boolean
            Get
                Return Me.isVisibleField
            End Get
            Set
                Me.isVisibleField = value
            End Set
        End Property
        
        Public Property IsPrimary() As Boolean
            Get
                Return Me.isPrimaryField
            End Get
            Set
                Me.isPrimaryField = value
            End Set
        End Property
        
        Public Property HasSuperFields() As Boolean
            Get
                Return Me.hasSuperFieldsField
            End Get
            Set
                Me.hasSuperFieldsField = value
            End Set
        End Property
        
        Public Property Limitations() As csDtoProductLimitations
            Get
                Return Me.limitationsField
            End Get
            Set
                Me.limitationsField = value
            End Set
        End Property
        
        Public Property Connection() As csDtoProductConnection
            Get
                Return Me.connectionField
            End Get
            Set
                Me.connectionField = value
            End Set
        End Property
        
        Public Property Permissions() As csDtoProductPermissions
            Get
                Return Me.permissionsField
            End Get
            Set
                Me.permissionsField = value
            End Set
        End Property
        
        Public Property Branding() As csDtoProductBranding
            Get
                Return Me.brandingField
            End Get
            Set
                Me.brandingField = value
            End Set
        End Property
        
        Public Property Flags() As Boolean()
            Get
                Return Me.flagsField
            End Get
            Set
                Me.flagsField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reaching the first module's key is Modules.Item(0).SerialKey. Modules and Item can each
        ''' be Nothing, and index 0 can be out of range, so guard every step.
        ''' </summary>
        Public Property Modules() As csDtoProductModuleList
            Get
                Return Me.modulesField
            End Get
            Set
                Me.modulesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the product items returned in one reply, with the same wrapper and
    ''' Nothing-versus-empty behaviour as the other list records.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoProductList
        
        Private itemField() As csDtoProductItem
        
        Public Property Item() As csDtoProductItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds session-control settings: worker limits, a timeout, and stamps about killed users.
    ''' WorkersLimitBalance is stored rather than derived from WorkersLimitMax or anything else
    ''' here, so it changes only when someone sets it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csSessionControl
        
        Private workersLimitMaxField As Integer
        
        Private workersLimitBalanceField As Integer
        
        ''' <summary>
        ''' Holds whole minutes as an Integer. A value of 0 is sent as is, and nothing here
        ''' substitutes a default.
        ''' </summary>
        Private sessionTimeOutInMinutesField As Integer
        
        ''' <summary>
        ''' This flag and the two timestamps after it are independent fields. Setting the flag does
        ''' not stamp a time, so callers must set each value they rely on.
        ''' </summary>
        Private userKilledSystemDatabaseReadDoneField As Boolean
        
        Private userKilledSystemDatabaseTimeStampField As Date
        
        ''' <summary>
        ''' Reads as Date.MinValue until assigned, which makes it compare earlier than any real
        ''' timestamp.
        ''' </summary>
        Private userKilledLastCheckedTimeStampField As Date
        
        Public Property WorkersLimitMax() As Integer
            Get
                Return Me.workersLimitMaxField
            End Get
            Set
                Me.workersLimitMaxField = value
            End Set
        End Property
        
        Public Property WorkersLimitBalance() As Integer
            Get
                Return Me.workersLimitBalanceField
            End Get
            Set
                Me.workersLimitBalanceField = value
            End Set
        End Property
        
        Public Property SessionTimeOutInMinutes() As Integer
            Get
                Return Me.sessionTimeOutInMinutesField
            End Get
            Set
                Me.sessionTimeOutInMinutesField = value
            End Set
        End Property
        
        Public Property UserKilledSystemDatabaseReadDone() As Boolean
            Get
                Return Me.userKilledSystemDatabaseReadDoneField
            End Get
            Set
                Me.userKilledSystemDatabaseReadDoneField = value
            End Set
        End Property
        
        Public Property UserKilledSystemDatabaseTimeStamp() As Date
            Get
                Return Me.userKilledSystemDatabaseTimeStampField
            End Get
            Set
                Me.userKilledSystemDatabaseTimeStampField = value
            End Set
        End Property
        
        Public Property UserKilledLastCheckedTimeStamp() As Date
            Get
                Return Me.userKilledLastCheckedTimeStampField
            End Get
            Set
                Me.userKilledLastCheckedTimeStampField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds one product line in the admin report: description, code, version, build date, engine
    ''' and a termination flag. Its date is called BuildDate where the product item says
    ''' CompileDate, so the two records cannot be copied by matching property names.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoAdminReportProductItem
        
        Private descriptionField As String
        
        Private codeField As String
        
        Private versionField As String
        
        Private buildDateField As Date
        
        ''' <summary>
        ''' Also written as an enum member name, so an engine name that this side's enum lacks makes
        ''' the read throw.
        ''' </summary>
        Private engineField As LS_CONNECTION
        
        Private isTerminatedField As Boolean
        
        Public Property Description() As String
            Get
                Return Me.descriptionField
            End Get
            Set
                Me.descriptionField = value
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
        
        Public Property Version() As String
            Get
                Return Me.versionField
            End Get
            Set
                Me.versionField = value
            End Set
        End Property
        
        Public Property BuildDate() As Date
            Get
                Return Me.buildDateField
            End Get
            Set
                Me.buildDateField = value
            End Set
        End Property
        
        Public Property Engine() As LS_CONNECTION
            Get
                Return Me.engineField
            End Get
            Set
                Me.engineField = value
            End Set
        End Property
        
        Public Property IsTerminated() As Boolean
            Get
                Return Me.isTerminatedField
            End Get
            Set
                Me.isTerminatedField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds the report's product entries, with an absent wrapper read as Nothing and an empty one
    ''' as a zero-length array.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoAdminReportProductList
        
        Private itemField() As csDtoAdminReportProductItem
        
        Public Property Item() As csDtoAdminReportProductItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds accumulated figures for one entry in a session's query statistics. Averages are not
    ''' stored, so a reader derives them. For example, Seconds 12.5 over Count 5 gives 2.5 seconds
    ''' per call. Count 0 needs a guard, since Double division then yields NaN or infinity instead
    ''' of throwing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoAdminReportSessionQueriesStats
        
        ''' <summary>
        ''' A Long counter reaches 9223372036854775807, far beyond Integer's 2147483647, but copying
        ''' it into an Integer can still overflow.
        ''' </summary>
        Private countField As Long
        
        Private secondsField As Double
        
        Private dataFieldCountField As Long
        
        Private transactionCountField As Long
        
        Private lastTimeField As Date
        
        Public Property Count() As Long
            Get
                Return Me.countField
            End Get
            Set
                Me.countField = value
            End Set
        End Property
        
        Public Property Seconds() As Double
            Get
                Return Me.secondsField
            End Get
            Set
                Me.secondsField = value
            End Set
        End Property
        
        Public Property DataFieldCount() As Long
            Get
                Return Me.dataFieldCountField
            End Get
            Set
                Me.dataFieldCountField = value
            End Set
        End Property
        
        Public Property TransactionCount() As Long
            Get
                Return Me.transactionCountField
            End Get
            Set
                Me.transactionCountField = value
            End Set
        End Property
        
        Public Property LastTime() As Date
            Get
                Return Me.lastTimeField
            End Get
            Set
                Me.lastTimeField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds timing and volume figures for one live session, plus its per-query statistics array.
    ''' The elapsed-second values are stored Longs, not worked out here from StartTime and LastTime.
    ''' They keep whatever was set and do not advance as time passes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoAdminReportActiveSession
        
        Private startTimeField As Date
        
        Private lastTimeField As Date
        
        Private lastTimerField As Double
        
        Private lastSecondsField As Double
        
        Private lastProcNameField As String
        
        Private countField As Long
        
        Private totalSecondsField As Double
        
        Private dataFieldCountField As Long
        
        Private transactionCountField As Long
        
        ''' <summary>
        ''' A per-session timeout that sits beside DefaultTimeOutMinutes on the sessions report. The
        ''' two are separate values, and nothing here falls back from one to the other.
        ''' </summary>
        Private timeoutMinutesField As Integer
        
        ''' <summary>
        ''' A bare array written inside a Queries element. Unlike the list records, there is no Item
        ''' level in between.
        ''' </summary>
        Private queriesField() As csDtoAdminReportSessionQueriesStats
        
        Private elapsedSecSinceStartField As Long
        
        Private elapsedSecLastAccessField As Long
        
        Public Property StartTime() As Date
            Get
                Return Me.startTimeField
            End Get
            Set
                Me.startTimeField = value
            End Set
        End Property
        
        Public Property LastTime() As Date
            Get
                Return Me.lastTimeField
            End Get
            Set
                Me.lastTimeField = value
            End Set
        End Property
        
        Public Property LastTimer() As Double
            Get
                Return Me.lastTimerField
            End Get
            Set
                Me.lastTimerField = value
            End Set
        End Property
        
        Public Property LastSeconds() As Double
            Get
                Return Me.lastSecondsField
            End Get
            Set
                Me.lastSecondsField = value
            End Set
        End Property
        
        Public Property LastProcName() As String
            Get
                Return Me.lastProcNameField
            End Get
            Set
                Me.lastProcNameField = value
            End Set
        End Property
        
        Public Property Count() As Long
            Get
                Return Me.countField
            End Get
            Set
                Me.countField = value
            End Set
        End Property
        
        Public Property TotalSeconds() As Double
            Get
                Return Me.totalSecondsField
            End Get
            Set
                Me.totalSecondsField = value
            End Set
        End Property
        
        Public Property DataFieldCount() As Long
            Get
                Return Me.dataFieldCountField
            End Get
            Set
                Me.dataFieldCountField = value
            End Set
        End Property
        
        Public Property TransactionCount() As Long
            Get
                Return Me.transactionCountField
            End Get
            Set
                Me.transactionCountField = value
            End Set
        End Property
        
        Public Property TimeoutMinutes() As Integer
            Get
                Return Me.timeoutMinutesField
            End Get
            Set
                Me.timeoutMinutesField = value
            End Set
        End Property
        
        Public Property Queries() As csDtoAdminReportSessionQueriesStats()
            Get
                Return Me.queriesField
            End Get
            Set
                Me.queriesField = value
            End Set
        End Property
        
        Public Property ElapsedSecSinceStart() As Long
            Get
                Return Me.elapsedSecSinceStartField
            End Get
            Set
                Me.elapsedSecSinceStartField = value
            End Set
        End Property
        
        Public Property ElapsedSecLastAccess() As Long
            Get
                Return Me.elapsedSecLastAccessField
            End Get
            Set
                Me.elapsedSecLastAccessField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Identifies one active session: ID, client reference, user and profile codes, worker index,
    ''' logon state and language, with timing detail in Access. User and profile appear only as code
    ''' strings. Any join to user items has to match UserCode against csDtoUserAdminItem.Code by
    ''' text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoAdminReportActiveSessionItem
        
        Private sessionIDField As String
        
        Private clientReferenceField As String
        
        Private userCodeField As String
        
        Private profileCodeField As String
        
        ''' <summary>
        ''' An absent element reads as 0, the same as a real index 0, because no Specified flag
        ''' comes with it.
        ''' </summary>
        Private workerInUseIndexField As Integer
        
        Private logonDoneField As Boolean
        
        Private logonKilledField As Boolean
        
        ''' <summary>
        ''' Keeps Date.MinValue until set. A True LogonKilled paired with a year-1 time means this
        ''' stamp was never filled in.
        ''' </summary>
        Private logonKilledAtField As Date
        
        ''' <summary>
        ''' Uses the enum-name rule: an unknown language name fails the read, and an absent one
        ''' reads as the enum's zero value.
        ''' </summary>
        Private languageField As LS_LANGUAGE
        
        Private accessField As csDtoAdminReportActiveSession
        
        Public Property SessionID() As String
            Get
                Return Me.sessionIDField
            End Get
            Set
                Me.sessionIDField = value
            End Set
        End Property
        
        Public Property ClientReference() As String
            Get
                Return Me.clientReferenceField
            End Get
            Set
                Me.clientReferenceField = value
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
        
        Public Property ProfileCode() As String
            Get
                Return Me.profileCodeField
            End Get
            Set
                Me.profileCodeField = value
            End Set
        End Property
        
        Public Property WorkerInUseIndex() As Integer
            Get
                Return Me.workerInUseIndexField
            End Get
            Set
                Me.workerInUseIndexField = value
            End Set
        End Property
        
        Public Property LogonDone() As Boolean
            Get
                Return Me.logonDoneField
            End Get
            Set
                Me.logonDoneField = value
            End Set
        End Property
        
        Public Property LogonKilled() As Boolean
            Get
                Return Me.logonKilledField
            End Get
            Set
                Me.logonKilledField = value
            End Set
        End Property
        
        Public Property LogonKilledAt() As Date
            Get
                Return Me.logonKilledAtField
            End Get
            Set
                Me.logonKilledAtField = value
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
        
        ''' <summary>
        ''' Access is Nothing when the service omits it, so read Access.StartTime only after
        ''' checking.
        ''' </summary>
        Public Property Access() As csDtoAdminReportActiveSession
            Get
                Return Me.accessField
            End Get
            Set
                Me.accessField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs a Count with the Item array. Count is a plain stored Integer, not the array length. A
    ''' sender that sets Count to 3 with two items produces a record where they disagree, so looping
    ''' by Count can index past the end.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoAdminReportActiveSessionList
        
        Private countField As Integer
        
        Private itemField() As csDtoAdminReportActiveSessionItem
        
        Public Property Count() As Integer
            Get
                Return Me.countField
            End Get
            Set
                Me.countField = value
            End Set
        End Property
        
        Public Property Item() As csDtoAdminReportActiveSessionItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Holds totals for sessions that have ended: how many, and their summed access seconds. Only
    ''' totals are kept, so the average per session is SessionsAccessSeconds / SessionsCount. For
    ''' example, 90.0 over 3 gives 30.0, and SessionsCount 0 is left for the reader to guard.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoAdminReportTerminatedSession
        
        Private sessionsCountField As Integer
        
        Private sessionsAccessSecondsField As Double
        
        Public Property SessionsCount() As Integer
            Get
                Return Me.sessionsCountField
            End Get
            Set
                Me.sessionsCountField = value
            End Set
        End Property
        
        Public Property SessionsAccessSeconds() As Double
            Get
                Return Me.sessionsAccessSecondsField
            End Get
            Set
                Me.sessionsAccessSecondsField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Sits at the top of the session report: terminated totals, the active list, a peak figure and
    ''' a default timeout. MostSoFar is stored separately from the active list's Count, and neither
    ''' one is updated from the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")>  _
    Public Class csDtoAdminReportSessions
        
        Private terminatedField As csDtoAdminReportTerminatedSession
        
        Private activeField As csDtoAdminReportActiveSessionList
        
        Private mostSoFarField As Integer
        
        Private defaultTimeOutMinutesField As Integer
        
        Public Property Terminated() As csDtoAdminReportTerminatedSession
            Get
                Return Me.terminatedField
            End Get
            Set
                Me.terminatedField = value
            End Set
        End Property
        
        Public Property Active() As csDtoAdminReportActiveSessionList
            Get
                Return Me.activeField
            End Get
            Set
                Me.activeField = value
            End Set
        End Property
        
        Public Property MostSoFar() As Integer
            Get
                Return Me.mostSoFarField
            End Get
            Set
                Me.mostSoFarField = value
            End Set
        End Property
        
        Public Property DefaultTimeOutMinutes() As Integer
            Get
                Return Me.defaultTimeOutMinutesField
            End Get
            Set
                Me.defaultTimeOutMinutesField = value
            End Set
        End Property
    End Class
    
    ''' <summary>
    ''' Delivers the outcome of an asynchronous Ping to its completed-event handler. The base
    ''' AsyncCompletedEventArgs holds the error, the cancellation flag and the caller's state, and
    ''' this class adds the raw results array. Unlike the data records, it has no Serializable or
    ''' XmlType attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the raw return values in order, with Ping's return value read from index 0. The
        ''' array is kept as received and is not copied.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only code in this assembly can create these. The exception
        ''' and cancelled arguments go to the base class, which Result consults before touching the
        ''' results.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws before the results are read. A stored error is raised as a
                ' TargetInvocationException wrapping it, and a cancelled call raises
                ' InvalidOperationException. A handler should check Error and Cancelled before
                ' reading Result.
                Me.RaiseExceptionIfNecessary
                ' A null results array throws NullReferenceException here, and an empty one throws
                ' IndexOutOfRangeException. CType from Object to String uses the Visual Basic
                ' runtime conversion, so a Nothing entry returns Nothing and a boxed number such
                ' as 5 comes back as the text "5".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
