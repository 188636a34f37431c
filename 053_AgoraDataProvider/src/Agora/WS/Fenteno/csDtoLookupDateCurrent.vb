' Carries the current setting of a date lookup: whether time is shown, an enum selection mode, and
' an array of offset items. The date list reaches it through its Current property.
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
Public Class csDtoLookupDateCurrent
    
    Private showTimeField As Boolean
    
    Private selectionModeField As LS_LOOKUP_DATE_SELECTION
    
    ''' <summary>
    ''' The array is shared by reference with callers. When it is Nothing the serializer omits it,
    ''' while ShowTime and SelectionMode, as value types, are always written.
    ''' </summary>
    Private itemField() As csDtoLookupDateCurrentItem
    
    Public Property ShowTime() As Boolean
        Get
            Return Me.showTimeField
        End Get
        Set
            Me.showTimeField = value
        End Set
    End Property
    
    Public Property SelectionMode() As LS_LOOKUP_DATE_SELECTION
        Get
            Return Me.selectionModeField
        End Get
        Set
            Me.selectionModeField = value
        End Set
    End Property
    
    Public Property Item() As csDtoLookupDateCurrentItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class
End Namespace
