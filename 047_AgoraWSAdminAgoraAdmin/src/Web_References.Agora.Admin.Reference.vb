' Defines the XML shapes a SOAP client uses for an admin web service: a result wrapper for a
' data-table query and enumerations for connection kinds, languages and startup status.
' XmlSerializer matches these types by the namespace in each XmlType attribute.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Namespace Agora.Admin

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.renverex.example/Agora.WS/Admin")>  _
Partial Public Class QueryDataTableWithConnectionResponseQueryDataTableWithConnectionResult

  ''' <summary>
  ''' Collects every element of the result that has no fixed member, such as a table schema.
  ''' </summary>
  <System.Xml.Serialization.XmlAnyElementAttribute()>  _
  Public Any() As System.Xml.XmlElement

  ''' <summary>
  ''' Takes the element in the diffgram namespace, where a serialized DataSet carries its rows.
  ''' </summary>
  <System.Xml.Serialization.XmlAnyElementAttribute(Namespace:="urn:schemas-microsoft-com:xml-diffgram-v1")>  _
  Public Any1 As System.Xml.XmlElement
End Class



<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.renverex.example/Agora.WS/Admin")> _
Public Enum LS_CONNECTION

  IS_NONE

  IS_MSSQL

  IS_MSOLAP

  IS_ORACLE

  IS_ACCESS

  IS_DBASE

  IS_FOXPRO

  IS_SYBASE

  IS_CACHE

  IS_CONCORDE

  IS_DB2

  IS_BTRIEVE

  IS_RETRIEVE

  IS_MICROFOCUS

  IS_MISAG

  IS_MYSQL

  IS_OTHER

  IS_XL

  IS_TEXT

  IS_PLUGIN
End Enum

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.renverex.example/Agora.WS/Admin")> _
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

  MAX_COUNT

  USE_DEFAULT
End Enum

<System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://www.renverex.example/Agora.WS/Admin")> _
Public Enum LS_START

  IS_OK

  IS_CONNECTION_ERROR

  IS_OTHER_ERROR

  IS_PERMISSIONS_PROBLEM

  IS_RUNTIME_ERROR

  IS_INSTALL_REQUIRED
End Enum
End Namespace
