' Holds one row of a dynamic list: a filter code plus the row's cell texts as a string array.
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
Public Class csDtoLookupDynamicListItem
    
    Private filterCodeField As String
    
    ''' <summary>
    ''' Nothing ties the array length to the list's column count, so with three columns a
    ''' two-element array is stored as is. Each string is written as its own child element.
    ''' </summary>
    Private valueField() As String
    
    Public Property FilterCode() As String
        Get
            Return Me.filterCodeField
        End Get
        Set
            Me.filterCodeField = value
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
