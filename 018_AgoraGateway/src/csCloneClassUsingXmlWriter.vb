' Acts as an XmlTextWriter that rewrites namespaces while a serializer writes through it. With no
' target namespace, it strips namespaces from elements and attributes and drops xmlns and xsi
' attributes. With a target namespace, the root element stays unqualified, while later elements
' and ordinary attributes move into that namespace. A skip flag links WriteStartAttribute,
' WriteString and WriteEndAttribute.
Imports System.Xml
Imports System.Runtime.InteropServices
Imports System.IO
Public Class csCloneClassUsingXmlWriter
    Inherits XmlTextWriter
    'The XmlTextWriter class derives from XmlWriter and implements the abstract methods and properties of the XmlWriter class.

    Dim SkipAttribute As Boolean = False
    ''' <summary>
    ''' Holds the target namespace; an empty value means namespaces are stripped rather than
    ''' replaced.
    ''' </summary>
    Private mNameSpace As String = ""
    Dim FirstElement As Boolean = True
    Public Sub New(ByVal writer As TextWriter, Optional ByVal xNameSpace As String = "")
        MyBase.New(writer)
        mNameSpace = xNameSpace
    End Sub
    Public Sub New(ByVal w As Stream, Optional ByVal xNameSpace As String = "")
        MyBase.New(w, Nothing)
        mNameSpace = xNameSpace
        FirstElement = True
    End Sub
    ''' <summary>
    ''' Ends the attribute only if its start was written, then clears the flag so the next attribute
    ''' is handled normally.
    ''' </summary>
    Public Overrides Sub WriteEndAttribute()
        If Not SkipAttribute Then
            MyBase.WriteEndAttribute()
        End If
        SkipAttribute = False
    End Sub
    ''' <summary>
    ''' Passes Nothing as the namespace, so the caller's namespace is not used for the name.
    ''' </summary>
    Public Overrides Sub WriteQualifiedName(ByVal localName As String, ByVal ns As String)
        MyBase.WriteQualifiedName(localName, Nothing)
    End Sub
    Public Overrides Sub WriteStartAttribute(ByVal prefix As String, ByVal localName As String, ByVal ns As String)

        If mNameSpace <> "" Then
            If prefix Is Nothing Then
                MyBase.WriteStartAttribute(Nothing, localName, mNameSpace)
            Else
                ' xmlns and xsi attributes keep their own prefix and namespace; any other prefix
                ' is dropped and the attribute moves to the target namespace.
                If prefix.CompareTo("xmlns") = 0 Or prefix.CompareTo("xsi") = 0 Then
                    MyBase.WriteStartAttribute(prefix, localName, ns)
                Else
                    MyBase.WriteStartAttribute(Nothing, localName, mNameSpace)
                End If
            End If
        Else
            If prefix Is Nothing Then
                MyBase.WriteStartAttribute(Nothing, localName, Nothing)
            Else
                If prefix.CompareTo("xmlns") = 0 Or prefix.CompareTo("xsi") = 0 Then
                    ' No attribute start is written here; the flag makes WriteString and
                    ' WriteEndAttribute skip this attribute's value and end.
                    SkipAttribute = True
                Else
                    MyBase.WriteStartAttribute(Nothing, localName, Nothing)
                End If
            End If
        End If
    End Sub
    Public Overrides Sub WriteStartElement(ByVal prefix As String, ByVal localName As String, ByVal ns As String)
        If mNameSpace = "" Then
            MyBase.WriteStartElement(Nothing, localName, Nothing)
        Else
            ' Only the first element on this writer stays unqualified; later ones keep the
            ' caller's prefix but take the target namespace.
            If FirstElement Then
                FirstElement = False
                MyBase.WriteStartElement(Nothing, localName, Nothing)
            Else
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
