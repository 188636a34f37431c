' Declares the enumerations and completion types used by the Agora.WS client in the
' Sample1.Agora.WS namespace. Every enum carries XmlType with the same XML namespace, so
' XmlSerializer writes and reads each member as its name inside the message rather than as a
' number. Renaming a member changes the XML text, while reordering changes only the integer values
' seen in local code. The two CompletedEventArgs classes wrap the object array handed over when an
' asynchronous call finishes and expose its slots as typed properties behind an error and
' cancellation check. The delegates give the handler signatures for the ...Completed events, each
' taking the sender and that operation's event-args object.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sample1.Agora.WS
    
    ''' <summary>
    ''' Members take default numbering from 0 in declaration order, so IS_STRING is 0 and IS_NODE is
    ''' 15, and an unset value of this type reads as IS_STRING. There is no Flags attribute, so a
    ''' value names one type rather than a combination.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Enum LS_ALCHEMY_FIELD_VARTYPE
        IS_STRING
        IS_DATE
        IS_CURRENCY
        IS_LONG
        IS_SINGLE
        IS_INTEGER
        IS_DOUBLE
        IS_PERCENT
        IS_PERIOD
        IS_DATETIME
        IS_DATETIME_SEC
        IS_TIME
        IS_TIME_SEC
        ''' <summary>
        ''' The two condition-filter members sit at 13 and 14, between IS_TIME_SEC and IS_NODE;
        ''' inserting a member above them shifts their integers but not their XML text.
        ''' </summary>
        IS_CONDITION_FILTER_INCLUDE
        IS_CONDITION_FILTER_EXCLUDE
        IS_NODE
    End Enum
    
    ''' <summary>
    ''' IS_NONE is 0, so it is the value held until something assigns IS_UPDATE.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Enum LS_ALCHEMY_PRODUCT_DIR_ACTION
        IS_NONE
        IS_UPDATE
    End Enum
    
    ''' <summary>
    ''' Numbered 0 to 3 in the order shown, with IS_STANDARD as the zero default.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Enum LS_ALCHEMY_PRODUCT_DIR_CATEGORY
        IS_STANDARD
        IS_CUSTOM
        IS_EXTENSION
        IS_NO_SERIAL_REQUIRED
    End Enum
    
    ''' <summary>
    ''' IS_NONE is 0 and the default; the comparison outcomes follow as 1 to 5.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_ALCHEMY_PRODUCT_DIR_COMPARE
        IS_NONE
        IS_NEW_VERSION
        IS_SAME_VERSION
        IS_OLD_VERSION
        IS_NOT_INSTALLED
        ''' <summary>
        ''' The member name is the serialized text, so its spelling must match what the service
        ''' sends letter for letter, or XmlSerializer rejects the value while reading.
        ''' </summary>
        IS_INCOMPATIABLE
    End Enum
    
    ''' <summary>
    ''' Shares member names with LS_QUERY_MODE but not their order: IS_DATA_LINK is 0 here and 4
    ''' there, and IS_NONE is 6 here but 0 there. A numeric cast from this enum to that one would
    ''' turn IS_DATA_LINK (0) into IS_NONE (0), so values must move between them by name.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Enum LS_ALCHEMY_QUERY_MODE
        IS_DATA_LINK
        IS_SUMMARY_LINK
        IS_SUMMARY_REPORT
        IS_DETAIL_REPORT
        IS_TASK
        IS_PROMPT
        ''' <summary>
        ''' IS_NONE comes last, so unlike most enums in this namespace the zero default is
        ''' IS_DATA_LINK, not IS_NONE.
        ''' </summary>
        IS_NONE
    End Enum
    
    ''' <summary>
    ''' Counting from 0, IS_F9 is 18 and MAX_COUNT is 19, equal to the number of members declared
    ''' before it.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_APPLICATION
        IS_NONE
        IS_SETUP
        IS_XL
        IS_EXECUTIVE
        IS_WORD
        IS_ALERT
        IS_REPORT_DESK
        IS_CUBE_ANALYSIS
        IS_REPORT_WRITER
        IS_FENTENO_QUERY_SERVICES
        IS_GENERATOR
        IS_WAREHOUSE
        IS_RALBETEC_VBM
        IS_GENERIC_VBM
        IS_ETL
        IS_NET_ENTERPRISE
        IS_SERIAL_POOLED
        IS_OTHER
        IS_F9
        ''' <summary>
        ''' MAX_COUNT is an ordinary member, so if assigned it serializes as its own name. Adding a
        ''' member above it raises its value by one, while adding one below it leaves its value
        ''' short of the member count.
        ''' </summary>
        MAX_COUNT
    End Enum
    
    ''' <summary>
    ''' IS_MAPI is 0 and the default; the other three follow as 1 to 3.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_EMAIL_SYSTEM
        IS_MAPI
        IS_SMTP
        IS_VIM
        IS_LOTUS
    End Enum
    
    ''' <summary>
    ''' Uses the same names as LS_TREE_NODE_CATEGORY in a different order: IS_SUPER_FIELD is 3 here
    ''' and 5 there, and IS_GROUP_START is 7 here and 3 there. A numeric cast between the two enums
    ''' therefore changes the meaning, so values move between them by name only.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_FIELD_CATEGORY
        IS_NORMAL
        IS_JOIN
        IS_JOIN_LOOKUP
        IS_SUPER_FIELD
        ''' <summary>
        ''' IS_TABLE_MODIFIER has no counterpart in LS_TREE_NODE_CATEGORY, so a name-based mapping
        ''' into that enum has no target for it.
        ''' </summary>
        IS_TABLE_MODIFIER
        IS_HIERARCHY
        IS_UDO
        IS_GROUP_START
        IS_GROUP_END
    End Enum
    
    ''' <summary>
    ''' IS_NONE is 0, IS_PLUS_ONLY 1 and IS_PLUS_MINUS 2. Without Flags, the last member is a value
    ''' of its own and not a combination of the others.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_FIELD_CONSOLIDATION
        IS_NONE
        IS_PLUS_ONLY
        IS_PLUS_MINUS
    End Enum
    
    ''' <summary>
    ''' IS_RANGE is 0 and IS_SINGLE is 1 here, while LS_LOOKUP_SELECT_MODE reverses them. Equal
    ''' numbers across the two enums do not mean the same mode.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_FIELD_FILTER_MODE
        IS_RANGE
        IS_SINGLE
        IS_NOT_ALLOWED
    End Enum
    
    ''' <summary>
    ''' Numbered from 0: ENGLISH to PORTUGUESE run 0 to 11, OTHER_1 to OTHER_4 are 12 to 15, IS_ALL
    ''' is 16, MAX_COUNT 17 and USE_DEFAULT 18.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LANGUAGE
        ENGLISH
        JAPANESE
        SPANISH
        GERMAN
        FRENCH
        ITALIAN
        CHINESE_S
        CHINESE_T
        KOREAN
        INDONESIAN
        GREEK
        PORTUGUESE
        OTHER_1
        OTHER_2
        OTHER_3
        OTHER_4
        IS_ALL
        ''' <summary>
        ''' MAX_COUNT is not the last member. USE_DEFAULT follows at 18, so any loop that stops
        ''' below MAX_COUNT still visits IS_ALL at 16 and skips USE_DEFAULT.
        ''' </summary>
        MAX_COUNT
        USE_DEFAULT
    End Enum
    
    ''' <summary>
    ''' IS_NONE is 0 and the default; IS_STRING comes last at 9.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_CATEGORY
        IS_NONE
        IS_DYNAMIC_LIST
        IS_FIXED_LIST
        IS_FIXED_HIERARCHY
        IS_DYNAMIC_HIERARCHY
        IS_PERIOD
        IS_DATE
        IS_TIME
        IS_NUMBER
        IS_STRING
    End Enum
    
    ''' <summary>
    ''' Shares the names IS_STRING, IS_PERIOD, IS_DATE and IS_TIME with LS_LOOKUP_CATEGORY but not
    ''' their values. For example, IS_STRING is 0 here and 9 there.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_DATATYPE
        IS_STRING
        IS_NUMBER
        IS_PERIOD
        IS_TABLE
        IS_PRODUCT
        IS_DATE
        IS_TIME
    End Enum
    
    ''' <summary>
    ''' IS_RANGE is 0 and IS_SINGLE is 1, the same numbering as LS_LOOKUP_PERIOD_SELECTION, while
    ''' LS_LOOKUP_SELECT_MODE puts IS_SINGLE first.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_DATE_SELECTION
        IS_RANGE
        IS_SINGLE
    End Enum
    
    ''' <summary>
    ''' IS_NORMAL is 0 and the default; IS_HEADER_ONLY is 1.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_HIERARCHY_ITEM_CATEGORY
        IS_NORMAL
        IS_HEADER_ONLY
    End Enum
    
    ''' <summary>
    ''' Same two names and values as LS_LOOKUP_DATE_SELECTION, but a distinct type, so XmlSerializer
    ''' treats the two separately.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_PERIOD_SELECTION
        IS_RANGE
        IS_SINGLE
    End Enum
    
    ''' <summary>
    ''' IS_SINGLE is 0, IS_RANGE 1 and IS_MULIPLE 2. IS_RANGE and IS_SINGLE hold the reverse numbers
    ''' in LS_FIELD_FILTER_MODE and the two selection enums.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_LOOKUP_SELECT_MODE
        IS_SINGLE
        IS_RANGE
        ''' <summary>
        ''' Serialized exactly as spelled, so the XML text sent or received must carry this
        ''' spelling.
        ''' </summary>
        IS_MULIPLE
    End Enum
    
    ''' <summary>
    ''' IS_FENTENO is 0 and the default; IS_APPLICATION is 1.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_PRODUCT_SERIAL_MODULE_CAT
        IS_FENTENO
        IS_APPLICATION
    End Enum
    
    ''' <summary>
    ''' NONE is 0, so a feedback item whose category was never set reads as no error. The ERROR_
    ''' members run 1 to 17, and RESET_SERVICE_REQUEST is 18.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_FEEDBACK_CAT
        NONE
        ERROR_QUERY_MODE
        ERROR_PRODUCT_CODE
        ERROR_TABLE_CODE
        ERROR_CODEPATH
        ERROR_FILTER_CODEPATH
        ERROR_FILTER_VALUE
        ERROR_OUTPUT_CODEPATH
        ERROR_OUTPUT_FIELD_REQUIRED
        ERROR_OUTPUT_SEGMENT
        ERROR_TEMPLATE_NOT_FOUND
        ERROR_TEMPLATE
        ERROR_SQL
        ERROR_INTERNAL
        ERROR_CONNECTION_FAILED
        ERROR_PAGE
        ERROR_USER_NOT_LOGGED_ON
        ERROR_USER_KILLED
        ''' <summary>
        ''' This is the only member without a NONE or ERROR_ name. Code that treats any non-zero
        ''' category as an error also counts this one as an error.
        ''' </summary>
        RESET_SERVICE_REQUEST
    End Enum
    
    ''' <summary>
    ''' IS_NONE is 0. Equality, between and like each sit directly before their negation: IS_EQUAL 1
    ''' and IS_NOT_EQUAL 2, IS_BETWEEN 3 and IS_NOT_BETWEEN 4, IS_LIKE 9 and IS_NOT_LIKE 10. The
    ''' four ordering comparisons fill 5 to 8.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_FILTER_ACTION
        IS_NONE
        IS_EQUAL
        IS_NOT_EQUAL
        IS_BETWEEN
        IS_NOT_BETWEEN
        IS_LESS_THAN
        IS_LESS_THAN_OR_EQUAL_TO
        IS_GREATER_THAN
        IS_GREATER_THAN_EQUAL_TO
        IS_LIKE
        IS_NOT_LIKE
    End Enum
    
    ''' <summary>
    ''' Same names and values as LS_QUERY_OUTPUT_FUNCTION (IS_NONE 0, IS_UPPER 1, IS_LOWER 2), yet a
    ''' distinct type. A direct cast between them maps correctly only while both keep this order.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_FILTER_FUNCTION
        IS_NONE
        IS_UPPER
        IS_LOWER
    End Enum
    
    ''' <summary>
    ''' IS_NONE is 0 here, unlike LS_ALCHEMY_QUERY_MODE, where it is 6. IS_SHOW_HIDDEN at 7 has no
    ''' counterpart in that enum.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_MODE
        IS_NONE
        IS_SUMMARY_LINK
        IS_SUMMARY_REPORT
        IS_DETAIL_REPORT
        IS_DATA_LINK
        IS_TASK
        IS_PROMPT
        IS_SHOW_HIDDEN
    End Enum
    
    ''' <summary>
    ''' Numbered 0 to 29 in order. IS_SUM to IS_DISTINCT_AVERAGE are 1 to 8,
    ''' IS_RANGE_BALANCE_CAL_END is 9, the IS_LOOKUP_ members are 10 to 12, the hierarchy members
    ''' are 13 to 24, the IS_ON_COLUMNS_ members are 25 to 28, and IS_SEGMENT is 29.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_OUTPUT_EXTRACT_TYPE
        IS_NONE
        IS_SUM
        IS_COUNT
        IS_AVERAGE
        IS_MIN
        IS_MAX
        IS_DISTINCT_SUM
        IS_DISTINCT_COUNT
        IS_DISTINCT_AVERAGE
        IS_RANGE_BALANCE_CAL_END
        IS_LOOKUP_CODE
        IS_LOOKUP_DESC
        IS_LOOKUP_SHORT_DESC
        ''' <summary>
        ''' IS_HIERARCHY_LEVEL_1 to _9 are 13 to 21, so member _k equals 12 + k; for example, _4 is
        ''' 16. The _N and _X members follow at 22 and 23, outside that rule.
        ''' </summary>
        IS_HIERARCHY_LEVEL_1
        IS_HIERARCHY_LEVEL_2
        IS_HIERARCHY_LEVEL_3
        IS_HIERARCHY_LEVEL_4
        IS_HIERARCHY_LEVEL_5
        IS_HIERARCHY_LEVEL_6
        IS_HIERARCHY_LEVEL_7
        IS_HIERARCHY_LEVEL_8
        IS_HIERARCHY_LEVEL_9
        IS_HIERARCHY_LEVEL_N
        IS_HIERARCHY_LEVEL_X
        IS_HIERARCHY_DRILL_MODE
        ''' <summary>
        ''' The four IS_ON_COLUMNS_ members hold 25 to 28. Any member inserted above them shifts
        ''' these integers, though their XML names stay the same.
        ''' </summary>
        IS_ON_COLUMNS_NONE
        IS_ON_COLUMNS_LOOKUP_CODE
        IS_ON_COLUMNS_LOOKUP_DESC
        IS_ON_COLUMNS_LOOKUP_SHORT_DESC
        IS_SEGMENT
    End Enum
    
    ''' <summary>
    ''' Mirrors LS_QUERY_FILTER_FUNCTION member for member, with IS_NONE at 0.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_OUTPUT_FUNCTION
        IS_NONE
        IS_UPPER
        IS_LOWER
    End Enum
    
    ''' <summary>
    ''' IS_ASCENDING is 0, so an unset sort direction reads as ascending.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_OUTPUT_SORT
        IS_ASCENDING
        IS_DESCENDING
    End Enum
    
    ''' <summary>
    ''' IS_NONE is 0 and the default, IS_ROWS is 1 and IS_PERCENT is 2.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_QUERY_TOP
        IS_NONE
        IS_ROWS
        IS_PERCENT
    End Enum
    
    ''' <summary>
    ''' IS_NORMAL is 0 and IS_GRAND_TOTAL is 1. IS_SUB_TOTAL_1 to _5 sit at 2 to 6, so sub-total
    ''' member n equals n + 1; for example, IS_SUB_TOTAL_3 is 4.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_RECORDSET_ROW_CATAGORY
        IS_NORMAL
        IS_GRAND_TOTAL
        IS_SUB_TOTAL_1
        IS_SUB_TOTAL_2
        IS_SUB_TOTAL_3
        IS_SUB_TOTAL_4
        IS_SUB_TOTAL_5
    End Enum
    
    ''' <summary>
    ''' USE_COOKIE is 0 and the default; ASSIGN_ID is 1.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_SESSION_CONTROL
        USE_COOKIE
        ASSIGN_ID
    End Enum
    
    ''' <summary>
    ''' OK is 0, so a result that was never assigned reads as success. Every other member, 1 to 10,
    ''' carries an INVALID_ or ERROR_ name.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_SESSION_START
        OK
        INVALID_SESSION_COOKIE_ID
        INVALID_SESSION_ID_ALREADY_IN_USE
        ERROR_START
        ERROR_CONNECTION_FAILED
        ERROR_PERMISSIONS
        ERROR_RUNTIME
        ERROR_INSTALL_REQUIRED
        ERROR_SERVER_LIMIT_REACHED
        ERROR_CREATING_WORKER_OBJECT
        ERROR_OTHER
    End Enum
    
    ''' <summary>
    ''' OK is 0 here as in LS_SESSION_START, but ERROR_OTHER is 3 here and 10 there. The two result
    ''' enums cannot be compared by number.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_SESSION_TERMINATE
        OK
        SESSION_ID_IS_INVALID
        SESSION_ID_WAS_NOT_ACTIVE
        ERROR_OTHER
    End Enum
    
    ''' <summary>
    ''' Holds the names of LS_FIELD_CATEGORY except IS_TABLE_MODIFIER, with IS_GROUP_START and
    ''' IS_GROUP_END moved up to 3 and 4. Numbers differ between the two from IS_GROUP_START on.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_TREE_NODE_CATEGORY
        IS_NORMAL
        IS_JOIN
        IS_JOIN_LOOKUP
        IS_GROUP_START
        IS_GROUP_END
        IS_SUPER_FIELD
        IS_HIERARCHY
        IS_UDO
    End Enum
    
    ''' <summary>
    ''' NORMAL is 0 and ADMIN is 1, the reverse of LS_USER_REMOTE_SEC_CATEGORY. A numeric cast from
    ''' one enum to the other swaps the two members.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_USER_CATEGORY
        NORMAL
        ADMIN
    End Enum
    
    ''' <summary>
    ''' ADMIN is 0, so a default-initialized value of this type reads as ADMIN, not NORMAL.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_USER_REMOTE_SEC_CATEGORY
        ADMIN
        NORMAL
    End Enum
    
    ''' <summary>
    ''' OK is 0 and the default. The NAME_ members are 1 to 5, the PASSWORD_ members 6 to 9,
    ''' CORRUPT_DATA is 10, the SERIALISATION_ members are 11 to 15, and INTERNAL_ERROR is 16.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_USER_VALIDATE
        OK
        NAME_IS_BLANK
        NAME_NOT_FOUND
        NAME_MUST_BE_SUPERUSER
        NAME_CAN_NOT_BE_SUPERUSER
        NAME_NOT_ALLOCATED_TO_APPLICATION
        PASSWORD_IS_INVALID
        PASSWORD_IS_MANDATORY
        PASSWORD_TOO_MANY_ATTEMPTS
        PASSWORD_HAS_EXPIRED
        CORRUPT_DATA
        SERIALISATION_KEY_INVALID
        SERIALISATION_EXPIRED
        SERIALISATION_ACCESS_DENIED_TO_APPLICATION
        SERIALISATION_LICENSEE_NO_IS_NOT_UNIFORM
        ''' <summary>
        ''' This is a value distinct from OK, so a success test written as result = OK treats it as
        ''' a failure.
        ''' </summary>
        SERIALISATION_EXPIRES_SOON
        INTERNAL_ERROR
    End Enum
    
    ''' <summary>
    ''' NORMAL is 0, ADMIN_ONLY 1 and ADMIN_OR_NORMAL 2. Without Flags, ADMIN_OR_NORMAL is its own
    ''' value: NORMAL Or ADMIN_ONLY gives 0 Or 1 = 1, which is ADMIN_ONLY, not ADMIN_OR_NORMAL.
    ''' </summary>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Public Enum LS_USER_VALIDATE_MODE
        NORMAL
        ADMIN_ONLY
        ADMIN_OR_NORMAL
    End Enum
    
    ''' <summary>
    ''' Event data for a finished asynchronous call. The base AsyncCompletedEventArgs holds the
    ''' error, the cancelled flag and the caller's state, and the results array holds the returned
    ''' values by position.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryMandatoryFiltersGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 is read as csDtoQueryFeedBackList and slot 1 as csDtoFieldList. The array
        ''' reference is stored as passed, so whoever builds it fixes that order, and later changes
        ''' to its elements show through both properties.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in the same assembly can create this object. The exception,
        ''' cancelled flag and user state go straight to AsyncCompletedEventArgs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                ' RaiseExceptionIfNecessary runs before the array is touched. It throws
                ' TargetInvocationException wrapping Error when the call failed, or
                ' InvalidOperationException when the call was cancelled, so a failed call never
                ' reaches the cast.
                Me.RaiseExceptionIfNecessary
                ' CType throws InvalidCastException if slot 0 holds another type, and a Nothing
                ' slot comes back as Nothing. An empty array raises IndexOutOfRangeException, and
                ' a Nothing array raises NullReferenceException.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        Public ReadOnly Property pFieldList() As csDtoFieldList
            Get
                Me.RaiseExceptionIfNecessary
                ' Runs the same guard as Result and then reads slot 1. Either property on its own
                ' is enough to surface the call's error.
                Return CType(Me.results(1),csDtoFieldList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same layout and rules as QueryMandatoryFiltersGetCompletedEventArgs: the feedback list is in
    ''' slot 0 and the field list in slot 1, behind the same error and cancellation check.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QuerySuperFiltersGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Passes the error, cancellation and state to the base class and keeps the results array
        ''' by reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                ' Throws for a failed or cancelled call before slot 0 is read, so callers must
                ' handle that exception rather than expect Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        Public ReadOnly Property pFieldList() As csDtoFieldList
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 must exist and hold a csDtoFieldList or Nothing, or the read throws after
                ' the guard passes.
                Return CType(Me.results(1),csDtoFieldList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' From here on, each delegate is the handler shape for one ...Completed event: the sender plus
    ''' the event-args type named for that operation. A handler attached through AddressOf must
    ''' accept that event-args type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub DictionaryDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As DictionaryDeleteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub DictionaryListGetCompletedEventHandler(ByVal sender As Object, ByVal e As DictionaryListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub DictionaryUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As DictionaryUpdateCompletedEventArgs)
    
    ''' <summary>
    ''' The handler and its event-args type share this exact spelling, so every reference to either
    ''' must use it as written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub DinctionaryFindDescriptionCompletedEventHandler(ByVal sender As Object, ByVal e As DinctionaryFindDescriptionCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub HelloWorldCompletedEventHandler(ByVal sender As Object, ByVal e As HelloWorldCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageGetCompletedEventHandler(ByVal sender As Object, ByVal e As LanguageGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageListGetCompletedEventHandler(ByVal sender As Object, ByVal e As LanguageListGetCompletedEventArgs)
    
    ''' <summary>
    ''' Unlike the other delegates here, this one takes plain AsyncCompletedEventArgs. Its
    ''' completion therefore carries only the error, cancellation flag and user state, with no
    ''' result values to read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageSetCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageTransKeysGetCompletedEventHandler(ByVal sender As Object, ByVal e As LanguageTransKeysGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub LanguageTransMesCompletedEventHandler(ByVal sender As Object, ByVal e As LanguageTransMesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub PingCompletedEventHandler(ByVal sender As Object, ByVal e As PingCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryComparisonCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryComparisonCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryDetailsGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryImageGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryImageGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryImageSetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryImageSetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductDirectoryListGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductDirectoryListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductFindCompletedEventHandler(ByVal sender As Object, ByVal e As ProductFindCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As ProductIsValidCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ProductListGetCompletedEventHandler(ByVal sender As Object, ByVal e As ProductListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryBufferGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryBufferGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryBufferSetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryBufferSetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertDescriptionsToCodePathsCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertDescriptionsToCodePathsCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertFilterValuesToLanguageCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertFilterValuesToLanguageCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertFilterValuesToNeutralCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertFilterValuesToNeutralCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertQueryToSQLCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertQueryToSQLCompletedEventArgs)
    
    ''' <summary>
    ''' The batch and single conversions each have their own handler and event-args type, so each
    ''' event needs a handler written for its own type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertSQLToQueryBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertSQLToQueryBatchCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertSQLToQueryCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertSQLToQueryCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertSQLToQueryNoValidationBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertSQLToQueryNoValidationBatchCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertSQLToQueryNoValidationCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertSQLToQueryNoValidationCompletedEventArgs)
    
    ''' <summary>
    ''' The batch and single execute operations likewise each get a separate handler type and
    ''' event-args type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteBatchCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteSQLBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteSQLBatchCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteSQLCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteSQLCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteTemplateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFieldDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFieldDetailsGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFieldDetailsListGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFieldDetailsListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFieldLookupGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFieldLookupGetCompletedEventArgs)
    
    ''' <summary>
    ''' Follows the same pattern: the event-args object arrives as e.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFilterItemAddCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFilterItemAddCompletedEventArgs)
    
End Namespace
