' Holds one selectable period as a numeric period and its display text.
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
Public Class csDtoLookupPeriodValueItem
    
    ''' <summary>
    ''' Period defaults to 0 and is always serialized. PeriodDisplay is not derived from it, so the
    ''' two stay in step only if they are set together.
    ''' </summary>
    Private periodField As Integer
    
    ''' <summary>
    ''' Nothing omits the display element, while Period is still written.
    ''' </summary>
    Private periodDisplayField As String
    
    Public Property Period() As Integer
        Get
            Return Me.periodField
        End Get
        Set
            Me.periodField = value
        End Set
    End Property
    
    Public Property PeriodDisplay() As String
        Get
            Return Me.periodDisplayField
        End Get
        Set
            Me.periodDisplayField = value
        End Set
    End Property
End Class
End Namespace
