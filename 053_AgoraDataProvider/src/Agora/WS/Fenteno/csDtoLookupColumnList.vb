' Wraps an array of column descriptions. The Columns property of the fixed, dynamic and hierarchy
' lists uses it, and it exposes the array by reference with no copy or null check.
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
Public Class csDtoLookupColumnList
    
    ''' <summary>
    ''' When this is Nothing, no Item element is written.
    ''' </summary>
    Private itemField() As csDtoLookupColumnItem
    
    Public Property Item() As csDtoLookupColumnItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class
End Namespace
