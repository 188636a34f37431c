' Specializes the lookup list for a dynamic list with two Boolean flags about a partial list, the
' column layout, and an array of rows, each with a filter code and values. It shares the Columns
' type with the fixed and hierarchy lists but has no current index or default filter code.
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
Public Class csDtoLookupDynamicList
    Inherits csDtoLookupList
    
    ''' <summary>
    ''' Both flags are value types that default to False and are always serialized. The class does
    ''' not relate them to each other or to the item count.
    ''' </summary>
    Private partialListStateField As Boolean
    
    Private partialListVisibleField As Boolean
    
    Private columnsField As csDtoLookupColumnList
    
    Private itemField() As csDtoLookupDynamicListItem
    
    Public Property PartialListState() As Boolean
        Get
            Return Me.partialListStateField
        End Get
        Set
            Me.partialListStateField = value
        End Set
    End Property
    
    Public Property PartialListVisible() As Boolean
        Get
            Return Me.partialListVisibleField
        End Get
        Set
            Me.partialListVisibleField = value
        End Set
    End Property
    
    Public Property Columns() As csDtoLookupColumnList
        Get
            Return Me.columnsField
        End Get
        Set
            Me.columnsField = value
        End Set
    End Property
    
    Public Property Item() As csDtoLookupDynamicListItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class
End Namespace
