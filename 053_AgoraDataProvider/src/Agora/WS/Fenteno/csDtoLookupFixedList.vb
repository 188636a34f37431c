' Specializes the lookup list for a fixed set of rows, carrying a current index, a default filter
' code, the column layout and the row array. Its members match the hierarchy list's apart from the
' row type.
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
Public Class csDtoLookupFixedList
    Inherits csDtoLookupList
    
    ''' <summary>
    ''' CurrentIndex is an unchecked Integer that defaults to 0, and the type never compares it
    ''' against Item. A value of 5 with three rows is stored as given, so indexing Item with it
    ''' would go out of range.
    ''' </summary>
    Private currentIndexField As Integer
    
    Private defaultFilterCodeField As String
    
    Private columnsField As csDtoLookupColumnList
    
    Private itemField() As csDtoLookupFixedListItem
    
    Public Property CurrentIndex() As Integer
        Get
            Return Me.currentIndexField
        End Get
        Set
            Me.currentIndexField = value
        End Set
    End Property
    
    Public Property DefaultFilterCode() As String
        Get
            Return Me.defaultFilterCodeField
        End Get
        Set
            Me.defaultFilterCodeField = value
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
    
    Public Property Item() As csDtoLookupFixedListItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class
End Namespace
