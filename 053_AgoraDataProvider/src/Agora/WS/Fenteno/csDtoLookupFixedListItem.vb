' Holds one row of a fixed list: a filter code, an optional icon as raw bytes, and the row's cell
' texts.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Agora.WS.Fenteno
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLookupFixedListItem
    
    Private filterCodeField As String
    
    ''' <summary>
    ''' The byte array is kept by reference, so later changes to its bytes show through Icon.
    ''' </summary>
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
    ''' DataType base64Binary makes the serializer write the bytes as one base64 text element, where
    ''' every 3 bytes become 4 characters. Nothing omits the element.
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
End Namespace
