' Declares the data types exchanged with an XML web service in a single namespace: filter options
' for queries, a product directory list made of directory items, and enums for item category,
' version comparison, pending action, date selection and filter operators. Each class holds only
' public fields, so XmlSerializer writes every field as an element, and the types carry no
' behaviour or call order. The list pairs one application version string with an array of items,
' and each item embeds three of the enums and a branding object.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Namespace Agora.Alrivik











''' <summary>
''' Every type carries the same XML namespace, and it must match the one the service uses, or the
''' elements will not bind when serialized.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoQueryFilterOptions
    
    Public ExtensionsMode As Boolean
    
    Public Transform As Boolean
    
    Public LookupCode As String
    
    Public LookupMode As String
End Class

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoProductDirectoryItem
    
    ''' <summary>
    ''' Value-type fields such as these enums and the Date and Integer fields are always written, so
    ''' an unset one is sent as its default: the zero member, the minimum date or 0.
    ''' </summary>
    Public Category As LS_ALCHEMY_PRODUCT_DIR_CATEGORY
    
    Public Compare As LS_ALCHEMY_PRODUCT_DIR_COMPARE
    
    Public Action As LS_ALCHEMY_PRODUCT_DIR_ACTION
    
    Public Code As String
    
    Public Version As String
    
    Public Description As String
    
    Public BuildDate As Date
    
    Public Comments As String
    
    Public Author As String
    
    Public BaseApplicationVersion As String
    
    Public Platforms As String
    
    Public SerialIndex As Integer
    
    Public Directory As String
    
    Public ProductFilename As String
    
    Public Flags As String
    
    Public ExtensionDependences As String
    
    Public ExtensionMasterFentenoCode As String
    
    ''' <summary>
    ''' Sent as base64 text; a Nothing array leaves the element out.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")>  _
    Public ZippedDirectoryImage() As Byte
    
    Public Branding As csDtoProductBranding
    
    Public Reserved() As String
    
    Public ReservedDate As Date
End Class

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoProductDirectoryList
    
    Public CurrentApplicationVersion As String
    
    ''' <summary>
    ''' With no items, callers can receive either Nothing or an empty array.
    ''' </summary>
    Public Item() As csDtoProductDirectoryItem
End Class

''' <summary>
''' XmlSerializer writes enum members by name, not by number, so renaming a member changes what is
''' sent.
''' </summary>
<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Enum LS_ALCHEMY_PRODUCT_DIR_ACTION
    
    IS_NONE = 0
    
    IS_UPDATE = 1
End Enum

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Enum LS_ALCHEMY_PRODUCT_DIR_CATEGORY
    
    IS_STANDARD = 0
    
    IS_CUSTOM = 1
    
    IS_EXTENSION = 2
    
    IS_NO_SERIAL_REQUIRED = 3
End Enum

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Enum LS_ALCHEMY_PRODUCT_DIR_COMPARE
    
    IS_NONE = 0
    
    IS_NEW_VERSION = 1
    
    IS_SAME_VERSION = 2
    
    IS_OLD_VERSION = 3
    
    IS_NOT_INSTALLED = 4
    
    ''' <summary>
    ''' Because the name is the serialized value, this spelling must stay as written.
    ''' </summary>
    IS_INCOMPATIABLE = 5
End Enum

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Enum LS_LOOKUP_DATE_SELECTION
    
    IS_RANGE = 0
    
    IS_SINGLE = 1
End Enum

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Enum LS_QUERY_FILTER_ACTION
    
    IS_NONE = 0
    
    IS_EQUAL = 1
    
    IS_BETWEEN = 2
    
    IS_NOT_EQUAL = 3
    
    IS_LESS_THAN = 4
    
    IS_LESS_THAN_OR_EQUAL_TO = 5
    
    IS_GREATER_THAN = 6
    
    IS_GREATER_THAN_EQUAL_TO = 7
    
    IS_LIKE = 8
    
    IS_NOT_LIKE = 9
End Enum
End Namespace
