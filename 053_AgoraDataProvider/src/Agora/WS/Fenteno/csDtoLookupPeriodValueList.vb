' A lookup list subclass that holds only an array of period value items. It can be nested in a
' period list or used directly as a lookup's Details.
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
Public Class csDtoLookupPeriodValueList
    Inherits csDtoLookupList
    
    ''' <summary>
    ''' Serialized after the inherited Dummy element. The array is kept by reference.
    ''' </summary>
    Private itemField() As csDtoLookupPeriodValueItem
    
    Public Property Item() As csDtoLookupPeriodValueItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class
End Namespace
