' Pairs a reporting code with a Date value as one serializable item.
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
Public Class csDtoLookupDateReportingCodeItem
    
    ''' <summary>
    ''' No uniqueness of Code is checked across the list.
    ''' </summary>
    Private codeField As String
    
    ''' <summary>
    ''' Date is a value type, so an item that was never set still carries Date.MinValue. The
    ''' serializer writes that value as a dateTime element rather than omitting it.
    ''' </summary>
    Private dateValueField As Date
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property DateValue() As Date
        Get
            Return Me.dateValueField
        End Get
        Set
            Me.dateValueField = value
        End Set
    End Property
End Class
End Namespace
