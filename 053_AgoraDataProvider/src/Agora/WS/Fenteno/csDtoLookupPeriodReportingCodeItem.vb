' Pairs a period reporting code with that code's current period, held both as an Integer and as
' display text.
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
Public Class csDtoLookupPeriodReportingCodeItem
    
    ''' <summary>
    ''' No uniqueness of Code is checked across the list.
    ''' </summary>
    Private codeField As String
    
    ''' <summary>
    ''' The number and the display text are set independently, and neither is derived from the
    ''' other. A CurrentPeriod of 3 can carry any display string.
    ''' </summary>
    Private currentPeriodField As Integer
    
    Private currentPeriodDisplayField As String
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property CurrentPeriod() As Integer
        Get
            Return Me.currentPeriodField
        End Get
        Set
            Me.currentPeriodField = value
        End Set
    End Property
    
    Public Property CurrentPeriodDisplay() As String
        Get
            Return Me.currentPeriodDisplayField
        End Get
        Set
            Me.currentPeriodDisplayField = value
        End Set
    End Property
End Class
End Namespace
