Option Strict Off
Option Explicit On

Imports System.Xml.Serialization

' Types the Admin service carries that no proxy copy holds: their public fields as the engine's
' own DTO classes (017) and the web-service manager (057) fill them. Each lies in the Admin
' service's XML namespace.
Namespace Global.Agora.WS.Stubs.Admin

    ''' <summary>
    ''' Settings is a nested object and reads as Nothing when its element is missing from a message,
    ''' so test it before reaching Settings.Products.
    ''' </summary>
    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileItem
        Public Code As String
        Public Description As String
        ''' <summary>
        ''' A missing Category element leaves 0, which is IS_NORMAL, so an absent value and an
        ''' explicit IS_NORMAL look the same after deserialization.
        ''' </summary>
        Public Category As LS_USER_PROFILE_CATEGORY
        Public Settings As csDtoUserProfileSettingsItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileList
        ''' <summary>
        ''' XmlSerializer writes an array field as an Item element with one child per entry, each
        ''' named after the entry's type. Renaming csDtoUserProfileItem therefore changes the child
        ''' element name as well. A missing Item leaves Nothing and an empty one gives a zero-length
        ''' array, so loops must handle both.
        ''' </summary>
        Public Item() As csDtoUserProfileItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserRemoteSecItem
        Public Code As String
        Public Password As String
        Public GroupCode As String
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserRemoteSecList
        ''' <summary>
        ''' Enabled travels as its own element, and nothing here ties it to whether Item holds
        ''' entries.
        ''' </summary>
        Public Enabled As Boolean
        Public Item() As csDtoUserRemoteSecItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserRemoteSecGroupItem
        Public Code As String
        Public Description As String
        ''' <summary>
        ''' LS_USER_REMOTE_SEC_CATEGORY numbers ADMIN as 0, so a message without this element
        ''' deserializes as ADMIN, not NORMAL.
        ''' </summary>
        Public Category As LS_USER_REMOTE_SEC_CATEGORY
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserRemoteSecGroupList
        Public Item() As csDtoUserRemoteSecGroupItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserAdminProductMapping
        Public Item() As csDtoUserAdminProductMappingItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserAdminItemLogonStatus
        ''' <summary>
        ''' Active and Item are separate elements. An Active of False can arrive with logon entries
        ''' and True with none, and no member here checks one against the other.
        ''' </summary>
        Public Active As Boolean
        Public Item() As csDtoUserAdminItemLogonStatusItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserAdminIntegratedSecurity
        Public Item() As csDtoUserAdminIntegratedSecurityItem
    End Class

    ''' <summary>
    ''' NORMAL is 0 and ADMIN is 1 here, the reverse of LS_USER_REMOTE_SEC_CATEGORY. Converting
    ''' between the two enums through their numbers swaps the meaning: 0 is NORMAL here but ADMIN
    ''' there.
    ''' </summary>
    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_USER_CATEGORY
        NORMAL = 0
        ADMIN = 1
    End Enum

    ''' <summary>
    ''' With no explicit values, IS_FENTENO is 0 and IS_APPLICATION is 1. Reordering these members
    ''' changes their numbers, and so does inserting a new one above them.
    ''' </summary>
    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_PRODUCT_SERIAL_MODULE_CAT
        IS_FENTENO
        IS_APPLICATION
    End Enum

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_LANGUAGE
        ENGLISH = 0
        JAPANESE = 1
        SPANISH = 2
        GERMAN = 3
        FRENCH = 4
        ITALIAN = 5
        CHINESE_S = 6
        CHINESE_T = 7
        KOREAN = 8
        INDONESIAN = 9
        GREEK = 10
        PORTUGUESE = 11
        OTHER_1 = 12
        OTHER_2 = 13
        OTHER_3 = 14
        OTHER_4 = 15
        ''' <summary>
        ''' RUSSIAN shares 12 with OTHER_1. A comparison with RUSSIAN also matches OTHER_1, and
        ''' ToString on 12 may return either name.
        ''' </summary>
        RUSSIAN = OTHER_1
        IS_ALL = 16
        ''' <summary>
        ''' MAX_COUNT shares 15 with OTHER_4, so a loop from 0 to MAX_COUNT visits ENGLISH through
        ''' OTHER_4, which is 16 values. IS_ALL at 16 and USE_DEFAULT at -1 fall outside that range.
        ''' </summary>
        MAX_COUNT = 15
        ''' <summary>
        ''' USE_DEFAULT is the only negative member. Code that uses a language value as an array
        ''' index has to handle -1 before indexing.
        ''' </summary>
        USE_DEFAULT = -1
    End Enum

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_CONNECTION
        IS_NONE = 0
        IS_MSSQL = 1
        IS_MSOLAP = 2
        IS_ORACLE = 3
        IS_ACCESS = 4
        IS_DBASE = 5
        IS_FOXPRO = 6
        IS_SYBASE = 7
        IS_CACHE = 8
        IS_CONCORDE = 9
        IS_DB2 = 10
        IS_BTRIEVE = 11
        IS_RETRIEVE = 12
        IS_MICROFOCUS = 13
        IS_XL = 14
        IS_TEXT = 15
        IS_MISAG = 16
        IS_MYSQL = 17
        IS_OTHER = 18
        IS_VISION_CACHE = 19
        IS_PLUGIN = 99
    End Enum

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_APPLICATION
        IS_NONE = 0
        IS_SETUP = 1
        IS_XL = 2
        IS_EXECUTIVE = 3
        IS_WORD = 4
        IS_ALERT = 5
        IS_REPORT_DESK = 6
        IS_CUBE_ANALYSIS = 7
        IS_REPORT_WRITER = 8
        IS_FENTENO_QUERY_SERVICES = 9
        IS_GENERATOR = 10
        IS_WAREHOUSE = 11
        IS_RALBETEC_VBM = 12
        IS_GENERIC_VBM = 13
        IS_ETL = 15
        IS_NET_ENTERPRISE = 16
        IS_SERIAL_POOLED = 18
        ''' <summary>
        ''' Values are explicit, so declaration order carries no meaning. IS_ANY is 17 although it
        ''' follows IS_SERIAL_POOLED at 18, and no member holds 14. MAX_COUNT shares 20 with IS_F9.
        ''' </summary>
        IS_ANY = 17
        IS_OTHER = 19
        IS_F9 = 20
        MAX_COUNT = 20
    End Enum

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_USER_PROFILE_CATEGORY
        ''' <summary>
        ''' IS_NORMAL is 0, so it is also the value a profile category takes when its element is
        ''' absent.
        ''' </summary>
        IS_NORMAL = 0
        IS_GUEST = 1
        IS_SUPER = 2
        IS_ADMIN = 3
    End Enum

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileSettingsItem
        ''' <summary>
        ''' Reaching a product needs three Nothing checks in turn: Settings, then Products, then
        ''' Products.Item.
        ''' </summary>
        Public Products As csDtoUserProfileProductList
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_USER_REMOTE_SEC_CATEGORY
        ADMIN
        NORMAL
    End Enum

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserAdminProductMappingItem
        Public Code As String
        Public FentenoCode As String
        Public AlriVikubCode As String
        Public Description As String
        Public IsSubConnection As Boolean
        ''' <summary>
        ''' Enabled and IsSubConnection read as False when their elements are missing. Branding and
        ''' Details read as Nothing.
        ''' </summary>
        Public Enabled As Boolean
        Public Branding As csDtoProductBranding
        Public Details As csDtoUserAdminProductMappingDetails
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserAdminItemLogonStatusItem
        Public ComputerName As String
        ''' <summary>
        ''' LastLogon reads as Date.MinValue when absent, so a missing time sorts before every real
        ''' logon.
        ''' </summary>
        Public LastLogon As Date
        Public ApplicationID As String
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserAdminIntegratedSecurityItem
        Public Code As String
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductList
        Public Item() As csDtoUserProfileProductItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserAdminProductMappingDetails
        ''' <summary>
        ''' IS_PROFILE is 0, so a mapping whose Source element is missing reads as IS_PROFILE.
        ''' </summary>
        Public Source As LS_USER_PRODUCT_MAPPING_SOURCE
        Public SecurityEnabled As Boolean
        Public UserID As String
        Public UserDescription As String
        Public AdditionalOther As String
        Public AdditionalPassword As String
        ''' <summary>
        ''' InvalidCRC reads as False when absent, so a missing flag cannot be told apart from one
        ''' the service sent as False.
        ''' </summary>
        Public InvalidCRC As Boolean
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductItem
        Public Code As String
        Public FentenoCode As String
        Public AlriVikubCode As String
        Public Description As String
        Public Enabled As Boolean
        ''' <summary>
        ''' Mapping, SuppressTables, Views and Options are each Nothing when absent. Their Item
        ''' arrays can be Nothing again one level down.
        ''' </summary>
        Public Mapping As csDtoUserProfileProductMappingItem
        Public SuppressTables As csDtoUserProfileProductTableAccessList
        Public Views As csDtoUserProfileProductViewsList
        Public Options As csDtoUserProfileProductOptionsList
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_USER_PRODUCT_MAPPING_SOURCE
        IS_PROFILE = 0
        IS_SPECIFIC = 1
    End Enum

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductMappingItem
        Public UserCode As String
        Public UserName As String
        Public SecurityEnabled As Boolean
        Public AdditionalOther As String
        Public AdditionalPassword As String
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductTableAccessList
        Public Item() As csDtoUserProfileProductTableAccessItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductViewsList
        Public Item() As csDtoUserProfileProductViewsItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductOptionsList
        ''' <summary>
        ''' Groups and Item are separate elements. An option's GroupID is not matched against any
        ''' group ID by this type.
        ''' </summary>
        Public Groups As csDtoUserProfileProductOptionGroupsList
        Public Item() As csDtoUserProfileProductOptionsItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductTableAccessItem
        Public CodeInternal As String
        Public CodeUser As String
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductViewsItem
        Public Code As String
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductOptionGroupsList
        Public Item() As csDtoUserProfileProductOptionGroupsItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductOptionsItem
        Public ID As Integer
        Public Description As String
        Public State As Boolean
        ''' <summary>
        ''' GroupID reads as 0 when its element is missing, the same as an explicit 0.
        ''' </summary>
        Public GroupID As Integer
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoUserProfileProductOptionGroupsItem
        Public ID As Integer
        Public Description As String
        Public SubItemsIdList As String
    End Class
    ''' <summary>
    ''' LS_SEC_VIEW_USER is 0 and LS_SEC_VIEW_GROUP is 1. A Category element missing from a message
    ''' therefore reads as LS_SEC_VIEW_USER.
    ''' </summary>
    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Enum LS_SECURITY_VIEW_CATEGORY
        LS_SEC_VIEW_USER
        LS_SEC_VIEW_GROUP
    End Enum

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoSecurityViewDetailsItem
        Public Code As String
        Public Category As LS_SECURITY_VIEW_CATEGORY
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoSecurityViewDetailsList
        Public Item() As csDtoSecurityViewDetailsItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoSecurityViewItem
        Public Code As String
        ''' <summary>
        ''' BitPosition is a Short and holds -32768 to 32767. Under Option Strict Off, assigning a
        ''' wider value such as 40000 compiles but throws OverflowException at run time.
        ''' </summary>
        Public BitPosition As Short
        Public IsAdmin As Boolean
        Public Details As csDtoSecurityViewDetailsList
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoSecurityViewList
        Public Item() As csDtoSecurityViewItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoAdminReportWorkerItem
        Public ID As Integer
        Public BlobDir As String
        Public Status As String
        Public StartStatus As String
        Public ConnectionFailure As Boolean
        Public QueryPagingActive As Boolean
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoAdminReportWorkerList
        ''' <summary>
        ''' Count, LimitMax and LimitBalance each travel as their own elements. Nothing here keeps
        ''' Count equal to Item.Length, so index with Item.Length.
        ''' </summary>
        Public Count As Integer
        Public LimitMax As Integer
        Public LimitBalance As Integer
        Public Item() As csDtoAdminReportWorkerItem
    End Class

    <System.Serializable(), System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.renverex.example/Agora.WS/Admin")> _
    Public Class csDtoAdminReportList
        Public VersionBuild As String
        Public VersionFentenoBase As String
        ''' <summary>
        ''' StartedAt reads as Date.MinValue when absent. Sessions, Worker and Products are each
        ''' Nothing in the same case.
        ''' </summary>
        Public StartedAt As Date
        Public Sessions As csDtoAdminReportSessions
        Public Worker As csDtoAdminReportWorkerList
        Public Products As csDtoAdminReportProductList
    End Class

End Namespace
