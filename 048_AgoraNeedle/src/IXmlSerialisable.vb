' Contract for types that write themselves to XML and read themselves back, given a version
' number.
Imports System.Xml
Imports System.Xml.XPath
Imports system.IO

Public Interface IXmlSerialisable
  Sub Persist(ByVal Writer As XmlTextWriter)
  Sub Restore(ByVal Reader As XmlTextReader, ByVal BackupVersion As Integer)
End Interface
