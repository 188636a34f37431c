' An XmlTextWriter subclass rewrites namespaces as XML is written. With no namespace given,
' elements and ordinary attributes lose their prefix and namespace, and xmlns and xsi attributes
' are dropped. With a namespace given, the first element is written unqualified, and later
' elements and ordinary attributes are placed in that namespace. Dropping an attribute relies on
' SkipAttribute: WriteStartAttribute sets it, WriteString discards text while it is set, and
' WriteEndAttribute clears it.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math
Imports System.IO
Imports System.Xml

Public Class csCloneClassUsingXmlWriter
	Inherits System.Xml.XmlTextWriter
	
	Private SkipAttribute As Boolean = False
	Dim mNameSpace As String = ""
	''' <summary>
	''' FirstElement lets only the root element escape the supplied namespace.
	''' </summary>
	Dim FirstElement As Boolean = True
	
	
	Public Sub New(ByVal writer As System.IO.TextWriter, Optional ByVal xNameSpace As String = "")
		MyBase.New(writer)
		mNameSpace = xNameSpace
	End Sub
	
	
	Public Sub New(ByVal w As System.IO.Stream, Optional ByVal xNameSpace As String = "")
		MyBase.New(w, Nothing)
		mNameSpace = xNameSpace
		FirstElement = True
	End Sub
	
    Public Overrides Sub WriteEndAttribute()
        If Not SkipAttribute Then
            MyBase.WriteEndAttribute()
        End If
        SkipAttribute = False
    End Sub
	
	'UPGRADE_WARNING: 'WriteQualifiedName' has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEC3D8FDEEB"'
	Overrides Sub WriteQualifiedName(ByVal localName As String, ByVal ns As String)
		' The namespace argument is always discarded for qualified names.
		MyBase.WriteQualifiedName(localName, vbNullString)
	End Sub
	
	'UPGRADE_WARNING: 'WriteStartAttribute' has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEC3D8FDEEB"'
	Overrides Sub WriteStartAttribute(ByVal prefix As String, ByVal localName As String, ByVal ns As String)
		If mNameSpace <> "" Then
			If prefix Is Nothing Then
				MyBase.WriteStartAttribute(vbNullString, localName, mNameSpace)
				Return 
			End If
			' xmlns and xsi declarations keep their own prefix and namespace, while all other
			' attributes are moved into mNameSpace.
			If prefix.CompareTo("xmlns") = 0 Or prefix.CompareTo("xsi") = 0 Then
				MyBase.WriteStartAttribute(prefix, localName, ns)
			Else
				MyBase.WriteStartAttribute(vbNullString, localName, mNameSpace)
			End If
		Else
			If prefix Is Nothing Then
				MyBase.WriteStartAttribute(vbNullString, localName, vbNullString)
			ElseIf prefix.CompareTo("xmlns") = 0 Or prefix.CompareTo("xsi") = 0 Then 
				' No attribute is started here, so the following WriteString and WriteEndAttribute
				' calls must be swallowed through the flag.
				SkipAttribute = True
			Else
				MyBase.WriteStartAttribute(vbNullString, localName, vbNullString)
			End If
		End If
	End Sub
	
	'UPGRADE_WARNING: 'WriteStartElement' has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A36C-6DEC3D8FDEEB"'
	Overrides Sub WriteStartElement(ByVal prefix As String, ByVal localName As String, ByVal ns As String)
		If Len(mNameSpace) = 0 Then
			MyBase.WriteStartElement(vbNullString, localName, vbNullString)
			Return 
		Else
			If FirstElement Then
				FirstElement = False
				MyBase.WriteStartElement(vbNullString, localName, vbNullString)
			Else
				' After the root, elements keep the caller's prefix but take mNameSpace.
				MyBase.WriteStartElement(prefix, localName, mNameSpace)
			End If
		End If
	End Sub
	
    Public Overrides Sub WriteString(ByVal text As String)
        If Not SkipAttribute Then
            MyBase.WriteString(text)
        End If
    End Sub
End Class
