Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
    ''' <summary>
    ''' Every enum in this file is read and written by XmlSerializer through its member names, so
    ''' each name must match the service schema's spelling exactly, even where it looks unusual.
    ''' Renaming a member breaks the exchange, and a name in a reply that is not listed here makes
    ''' deserialization of that reply fail. Underlying values follow declaration order from zero, so
    ''' IS_STRING is 0, IS_PERIOD is 8 and IS_NODE is 15. Inserting or reordering members shifts
    ''' those numbers for any code that stores or compares the integers, even though the XML keeps
    ''' using names. The XmlType namespace must stay identical to the service's, or these types will
    ''' not match its messages.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_ALCHEMY_FIELD_VARTYPE

        '''<remarks/>
        IS_STRING

        '''<remarks/>
        IS_DATE

        '''<remarks/>
        IS_CURRENCY

        '''<remarks/>
        IS_LONG

        '''<remarks/>
        IS_SINGLE

        '''<remarks/>
        IS_INTEGER

        '''<remarks/>
        IS_DOUBLE

        '''<remarks/>
        IS_PERCENT

        '''<remarks/>
        IS_PERIOD

        '''<remarks/>
        IS_DATETIME

        '''<remarks/>
        IS_DATETIME_SEC

        '''<remarks/>
        IS_TIME

        '''<remarks/>
        IS_TIME_SEC

        '''<remarks/>
        IS_CONDITION_FILTER_INCLUDE

        '''<remarks/>
        IS_CONDITION_FILTER_EXCLUDE

        '''<remarks/>
        IS_NODE
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_ALCHEMY_PRODUCT_DIR_ACTION

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_UPDATE
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_ALCHEMY_PRODUCT_DIR_CATEGORY

        '''<remarks/>
        IS_STANDARD

        '''<remarks/>
        IS_CUSTOM

        '''<remarks/>
        IS_EXTENSION

        '''<remarks/>
        IS_NO_SERIAL_REQUIRED
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_ALCHEMY_PRODUCT_DIR_COMPARE

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_NEW_VERSION

        '''<remarks/>
        IS_SAME_VERSION

        '''<remarks/>
        IS_OLD_VERSION

        '''<remarks/>
        IS_NOT_INSTALLED

        '''<remarks/>
        IS_INCOMPATIABLE
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_ALCHEMY_QUERY_MODE

        '''<remarks/>
        IS_DATA_LINK

        '''<remarks/>
        IS_SUMMARY_LINK

        '''<remarks/>
        IS_SUMMARY_REPORT

        '''<remarks/>
        IS_DETAIL_REPORT

        '''<remarks/>
        IS_TASK

        '''<remarks/>
        IS_PROMPT

        '''<remarks/>
        IS_NONE
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_APPLICATION

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_SETUP

        '''<remarks/>
        IS_XL

        '''<remarks/>
        IS_EXECUTIVE

        '''<remarks/>
        IS_WORD

        '''<remarks/>
        IS_ALERT

        '''<remarks/>
        IS_REPORT_DESK

        '''<remarks/>
        IS_CUBE_ANALYSIS

        '''<remarks/>
        IS_REPORT_WRITER

        '''<remarks/>
        IS_FENTENO_QUERY_SERVICES

        '''<remarks/>
        IS_GENERATOR

        '''<remarks/>
        IS_WAREHOUSE

        '''<remarks/>
        IS_RALBETEC_VBM

        '''<remarks/>
        IS_GENERIC_VBM

        '''<remarks/>
        IS_ETL

        '''<remarks/>
        IS_NET_ENTERPRISE

        '''<remarks/>
        IS_SERIAL_POOLED

        '''<remarks/>
        IS_OTHER

        '''<remarks/>
        IS_F9

        '''<remarks/>
        MAX_COUNT
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_EMAIL_SYSTEM

        '''<remarks/>
        IS_MAPI

        '''<remarks/>
        IS_SMTP

        '''<remarks/>
        IS_VIM

        '''<remarks/>
        IS_LOTUS
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_FIELD_CATEGORY

        '''<remarks/>
        IS_NORMAL

        '''<remarks/>
        IS_JOIN

        '''<remarks/>
        IS_JOIN_LOOKUP

        '''<remarks/>
        IS_SUPER_FIELD

        '''<remarks/>
        IS_TABLE_MODIFIER

        '''<remarks/>
        IS_HIERARCHY

        '''<remarks/>
        IS_UDO

        '''<remarks/>
        IS_GROUP_START

        '''<remarks/>
        IS_GROUP_END
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_FIELD_CONSOLIDATION

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_PLUS_ONLY

        '''<remarks/>
        IS_PLUS_MINUS
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_FIELD_FILTER_MODE

        '''<remarks/>
        IS_RANGE

        '''<remarks/>
        IS_SINGLE

        '''<remarks/>
        IS_NOT_ALLOWED
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LANGUAGE

        '''<remarks/>
        ENGLISH

        '''<remarks/>
        JAPANESE

        '''<remarks/>
        SPANISH

        '''<remarks/>
        GERMAN

        '''<remarks/>
        FRENCH

        '''<remarks/>
        ITALIAN

        '''<remarks/>
        CHINESE_S

        '''<remarks/>
        CHINESE_T

        '''<remarks/>
        KOREAN

        '''<remarks/>
        INDONESIAN

        '''<remarks/>
        GREEK

        '''<remarks/>
        PORTUGUESE

        '''<remarks/>
        OTHER_1

        '''<remarks/>
        OTHER_2

        '''<remarks/>
        OTHER_3

        '''<remarks/>
        OTHER_4

        '''<remarks/>
        IS_ALL

        '''<remarks/>
        MAX_COUNT

        '''<remarks/>
        USE_DEFAULT
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_CATEGORY

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_DYNAMIC_LIST

        '''<remarks/>
        IS_FIXED_LIST

        '''<remarks/>
        IS_FIXED_HIERARCHY

        '''<remarks/>
        IS_DYNAMIC_HIERARCHY

        '''<remarks/>
        IS_PERIOD

        '''<remarks/>
        IS_DATE

        '''<remarks/>
        IS_TIME

        '''<remarks/>
        IS_NUMBER

        '''<remarks/>
        IS_STRING
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_DATATYPE

        '''<remarks/>
        IS_STRING

        '''<remarks/>
        IS_NUMBER

        '''<remarks/>
        IS_PERIOD

        '''<remarks/>
        IS_TABLE

        '''<remarks/>
        IS_PRODUCT

        '''<remarks/>
        IS_DATE

        '''<remarks/>
        IS_TIME
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_DATE_SELECTION

        '''<remarks/>
        IS_RANGE

        '''<remarks/>
        IS_SINGLE
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_HIERARCHY_ITEM_CATEGORY

        '''<remarks/>
        IS_NORMAL

        '''<remarks/>
        IS_HEADER_ONLY
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_PERIOD_SELECTION

        '''<remarks/>
        IS_RANGE

        '''<remarks/>
        IS_SINGLE
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_SELECT_MODE

        '''<remarks/>
        IS_SINGLE

        '''<remarks/>
        IS_RANGE

        '''<remarks/>
        IS_MULIPLE
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_PRODUCT_SERIAL_MODULE_CAT

        '''<remarks/>
        IS_FENTENO

        '''<remarks/>
        IS_APPLICATION
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_FEEDBACK_CAT

        '''<remarks/>
        NONE

        '''<remarks/>
        ERROR_QUERY_MODE

        '''<remarks/>
        ERROR_PRODUCT_CODE

        '''<remarks/>
        ERROR_TABLE_CODE

        '''<remarks/>
        ERROR_CODEPATH

        '''<remarks/>
        ERROR_FILTER_CODEPATH

        '''<remarks/>
        ERROR_FILTER_VALUE

        '''<remarks/>
        ERROR_OUTPUT_CODEPATH

        '''<remarks/>
        ERROR_OUTPUT_FIELD_REQUIRED

        '''<remarks/>
        ERROR_OUTPUT_SEGMENT

        '''<remarks/>
        ERROR_TEMPLATE_NOT_FOUND

        '''<remarks/>
        ERROR_TEMPLATE

        '''<remarks/>
        ERROR_SQL

        '''<remarks/>
        ERROR_INTERNAL

        '''<remarks/>
        ERROR_CONNECTION_FAILED

        '''<remarks/>
        ERROR_PAGE

        '''<remarks/>
        ERROR_USER_NOT_LOGGED_ON

        '''<remarks/>
        ERROR_USER_KILLED

        '''<remarks/>
        RESET_SERVICE_REQUEST
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_FILTER_ACTION

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_EQUAL

        '''<remarks/>
        IS_NOT_EQUAL

        '''<remarks/>
        IS_BETWEEN

        '''<remarks/>
        IS_NOT_BETWEEN

        '''<remarks/>
        IS_LESS_THAN

        '''<remarks/>
        IS_LESS_THAN_OR_EQUAL_TO

        '''<remarks/>
        IS_GREATER_THAN

        '''<remarks/>
        IS_GREATER_THAN_EQUAL_TO

        '''<remarks/>
        IS_LIKE

        '''<remarks/>
        IS_NOT_LIKE
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_FILTER_FUNCTION

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_UPPER

        '''<remarks/>
        IS_LOWER
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_MODE

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_SUMMARY_LINK

        '''<remarks/>
        IS_SUMMARY_REPORT

        '''<remarks/>
        IS_DETAIL_REPORT

        '''<remarks/>
        IS_DATA_LINK

        '''<remarks/>
        IS_TASK

        '''<remarks/>
        IS_PROMPT

        '''<remarks/>
        IS_SHOW_HIDDEN
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_OUTPUT_EXTRACT_TYPE

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_SUM

        '''<remarks/>
        IS_COUNT

        '''<remarks/>
        IS_AVERAGE

        '''<remarks/>
        IS_MIN

        '''<remarks/>
        IS_MAX

        '''<remarks/>
        IS_DISTINCT_SUM

        '''<remarks/>
        IS_DISTINCT_COUNT

        '''<remarks/>
        IS_DISTINCT_AVERAGE

        '''<remarks/>
        IS_RANGE_BALANCE_CAL_END

        '''<remarks/>
        IS_LOOKUP_CODE

        '''<remarks/>
        IS_LOOKUP_DESC

        '''<remarks/>
        IS_LOOKUP_SHORT_DESC

        '''<remarks/>
        IS_HIERARCHY_LEVEL_1

        '''<remarks/>
        IS_HIERARCHY_LEVEL_2

        '''<remarks/>
        IS_HIERARCHY_LEVEL_3

        '''<remarks/>
        IS_HIERARCHY_LEVEL_4

        '''<remarks/>
        IS_HIERARCHY_LEVEL_5

        '''<remarks/>
        IS_HIERARCHY_LEVEL_6

        '''<remarks/>
        IS_HIERARCHY_LEVEL_7

        '''<remarks/>
        IS_HIERARCHY_LEVEL_8

        '''<remarks/>
        IS_HIERARCHY_LEVEL_9

        '''<remarks/>
        IS_HIERARCHY_LEVEL_N

        '''<remarks/>
        IS_HIERARCHY_LEVEL_X

        '''<remarks/>
        IS_HIERARCHY_DRILL_MODE

        '''<remarks/>
        IS_ON_COLUMNS_NONE

        '''<remarks/>
        IS_ON_COLUMNS_LOOKUP_CODE

        '''<remarks/>
        IS_ON_COLUMNS_LOOKUP_DESC

        '''<remarks/>
        IS_ON_COLUMNS_LOOKUP_SHORT_DESC

        '''<remarks/>
        IS_SEGMENT
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_OUTPUT_FUNCTION

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_UPPER

        '''<remarks/>
        IS_LOWER
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_OUTPUT_SORT

        '''<remarks/>
        IS_ASCENDING

        '''<remarks/>
        IS_DESCENDING
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_TOP

        '''<remarks/>
        IS_NONE

        '''<remarks/>
        IS_ROWS

        '''<remarks/>
        IS_PERCENT
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_RECORDSET_ROW_CATAGORY

        '''<remarks/>
        IS_NORMAL

        '''<remarks/>
        IS_GRAND_TOTAL

        '''<remarks/>
        IS_SUB_TOTAL_1

        '''<remarks/>
        IS_SUB_TOTAL_2

        '''<remarks/>
        IS_SUB_TOTAL_3

        '''<remarks/>
        IS_SUB_TOTAL_4

        '''<remarks/>
        IS_SUB_TOTAL_5
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_SESSION_CONTROL

        '''<remarks/>
        USE_COOKIE

        '''<remarks/>
        ASSIGN_ID
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_SESSION_START

        '''<remarks/>
        OK

        '''<remarks/>
        INVALID_SESSION_COOKIE_ID

        '''<remarks/>
        INVALID_SESSION_ID_ALREADY_IN_USE

        '''<remarks/>
        ERROR_START

        '''<remarks/>
        ERROR_CONNECTION_FAILED

        '''<remarks/>
        ERROR_PERMISSIONS

        '''<remarks/>
        ERROR_RUNTIME

        '''<remarks/>
        ERROR_INSTALL_REQUIRED

        '''<remarks/>
        ERROR_SERVER_LIMIT_REACHED

        '''<remarks/>
        ERROR_CREATING_WORKER_OBJECT

        '''<remarks/>
        ERROR_OTHER
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_SESSION_TERMINATE

        '''<remarks/>
        OK

        '''<remarks/>
        SESSION_ID_IS_INVALID

        '''<remarks/>
        SESSION_ID_WAS_NOT_ACTIVE

        '''<remarks/>
        ERROR_OTHER
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_TREE_NODE_CATEGORY

        '''<remarks/>
        IS_NORMAL

        '''<remarks/>
        IS_JOIN

        '''<remarks/>
        IS_JOIN_LOOKUP

        '''<remarks/>
        IS_GROUP_START

        '''<remarks/>
        IS_GROUP_END

        '''<remarks/>
        IS_SUPER_FIELD

        '''<remarks/>
        IS_HIERARCHY

        '''<remarks/>
        IS_UDO
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_USER_CATEGORY

        '''<remarks/>
        NORMAL

        '''<remarks/>
        ADMIN
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_USER_REMOTE_SEC_CATEGORY

        '''<remarks/>
        ADMIN

        '''<remarks/>
        NORMAL
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_USER_VALIDATE

        '''<remarks/>
        OK

        '''<remarks/>
        NAME_IS_BLANK

        '''<remarks/>
        NAME_NOT_FOUND

        '''<remarks/>
        NAME_MUST_BE_SUPERUSER

        '''<remarks/>
        NAME_CAN_NOT_BE_SUPERUSER

        '''<remarks/>
        NAME_NOT_ALLOCATED_TO_APPLICATION

        '''<remarks/>
        PASSWORD_IS_INVALID

        '''<remarks/>
        PASSWORD_IS_MANDATORY

        '''<remarks/>
        PASSWORD_TOO_MANY_ATTEMPTS

        '''<remarks/>
        PASSWORD_HAS_EXPIRED

        '''<remarks/>
        CORRUPT_DATA

        '''<remarks/>
        SERIALISATION_KEY_INVALID

        '''<remarks/>
        SERIALISATION_EXPIRED

        '''<remarks/>
        SERIALISATION_ACCESS_DENIED_TO_APPLICATION

        '''<remarks/>
        SERIALISATION_LICENSEE_NO_IS_NOT_UNIFORM

        '''<remarks/>
        SERIALISATION_EXPIRES_SOON

        '''<remarks/>
        INTERNAL_ERROR
    End Enum

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Serializable(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_USER_VALIDATE_MODE

        '''<remarks/>
        NORMAL

        '''<remarks/>
        ADMIN_ONLY

        '''<remarks/>
        ADMIN_OR_NORMAL

        '''<remarks/>
        ST_ADMIN_REQUEST

        '''<remarks/>
        ST_SYSTEM_SERVICE
    End Enum

    ''' <summary>
    ''' Completion data for the QuerySuperFiltersGet asynchronous request. The reply arrives as one
    ''' object array whose slots are fixed by position: the feedback list at index 0 and the field
    ''' list at index 1. The debugger steps over this type, and it opens as code rather than in a
    ''' designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QuerySuperFiltersGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Held exactly as received. The two properties below read slots 0 and 1, so the array must
        ''' have at least two elements once the call has succeeded.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly builds these arguments; handlers receive them
        ''' through the completed event. The array is not checked here: Nothing or a short array
        ''' only shows up later, as an exception when a property is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the error, the cancelled flag and the caller's state object.
            ' RaiseExceptionIfNecessary and the Error, Cancelled and UserState properties rely on
            ' them.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference rather than a copy, so later changes to that array by
            ' whoever passed it are visible through the properties.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                ' Throws a TargetInvocationException wrapping Error when the request failed, and
                ' an InvalidOperationException when it was cancelled, so handlers should test
                ' Error and Cancelled before reading Result. It must run before the array read,
                ' because after a failure the array may hold no data.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 must hold a csDtoQueryFeedBackList or Nothing. A value of any other type
                ' throws InvalidCastException, and Nothing is returned as Nothing.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property

        '''<remarks/>
        Public ReadOnly Property pFieldList() As csDtoFieldList
            Get
                ' Same guard as Result: a failed or cancelled request throws here instead of
                ' returning a field list.
                Me.RaiseExceptionIfNecessary
                ' Slot 1 holds the field list. An array shorter than two entries throws
                ' IndexOutOfRangeException here, and Nothing throws NullReferenceException.
                Return CType(Me.results(1),csDtoFieldList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion data for QueryMandatoryFiltersGet. Its slot layout is the same as the
    ''' super-filters arguments, with the feedback list at 0 and the field list at 1, so handlers
    ''' can read both replies the same way.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryMandatoryFiltersGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Needs at least two elements after a successful call, matching the two properties below.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Only code in this assembly can create this; the array is not validated when it is passed
        ''' in.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the error, cancel flag and user state for the guard calls
            ' below.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array reference, not a copy.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                ' Throws if the request failed or was cancelled, before any slot is touched.
                Me.RaiseExceptionIfNecessary
                ' Slot 0 holds the feedback list; a value of another type throws
                ' InvalidCastException.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property

        '''<remarks/>
        Public ReadOnly Property pFieldList() As csDtoFieldList
            Get
                ' Same failure and cancellation check as Result.
                Me.RaiseExceptionIfNecessary
                ' Slot 1 holds the field list; a shorter array throws IndexOutOfRangeException.
                Return CType(Me.results(1),csDtoFieldList)
            End Get
        End Property
    End Class




    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageGetCompletedEventHandler(ByVal sender As Object, ByVal e As LanguageGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageListGetCompletedEventHandler(ByVal sender As Object, ByVal e As LanguageListGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageSetCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageTransKeysGetCompletedEventHandler(ByVal sender As Object, ByVal e As LanguageTransKeysGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageTransMesCompletedEventHandler(ByVal sender As Object, ByVal e As LanguageTransMesCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub PingCompletedEventHandler(ByVal sender As Object, ByVal e As PingCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryComparisonCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryComparisonCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryDetailsGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryImageGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryImageGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryImageSetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryImageSetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryListGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryListGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductFindCompletedEventHandler(ByVal sender As Object, ByVal e As ProductFindCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As ProductIsValidCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductListGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductListGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertDescriptionsToCodePathsCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertDescriptionsToCodePathsCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertFilterValuesToLanguageCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertFilterValuesToLanguageCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertFilterValuesToNeutralCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertFilterValuesToNeutralCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertQueryToSQLCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertQueryToSQLCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertSQLToQueryBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertSQLToQueryBatchCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryBufferGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryBufferGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryBufferSetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryBufferSetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub DictionaryDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As DictionaryDeleteCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub DictionaryListGetCompletedEventHandler(ByVal sender As Object, ByVal e As DictionaryListGetCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub DictionaryUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As DictionaryUpdateCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub DinctionaryFindDescriptionCompletedEventHandler(ByVal sender As Object, ByVal e As DinctionaryFindDescriptionCompletedEventArgs)

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)

End Namespace
