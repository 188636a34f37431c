' Holds one selected row as an array of strings.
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
Public Class csDtoLookupSelectionItem
    
    ''' <summary>
    ''' Kept by reference with no length check. Each string is written as its own child element, and
    ''' Nothing omits the element.
    ''' </summary>
    Private valueField() As String
    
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
