' Specializes the lookup list for a hierarchy, with the same current index, default filter code
' and column layout as the fixed list. Its rows carry ID, parent and depth fields, and they sit in
' a flat array, so any tree shape is encoded only in each item's own values.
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
Public Class csDtoLookupHierarchyList
    Inherits csDtoLookupList
    
    ''' <summary>
    ''' An unchecked Integer index into Item that defaults to 0. No bound is enforced, so with four
    ''' rows a value of 4 would point past the end.
    ''' </summary>
    Private currentIndexField As Integer
    
    Private defaultFilterCodeField As String
    
    Private columnsField As csDtoLookupColumnList
    
    Private itemField() As csDtoLookupHierarchyListItem
    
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
    
    Public Property Item() As csDtoLookupHierarchyListItem()
        Get
            Return Me.itemField
        End Get
        Set
            Me.itemField = value
        End Set
    End Property
End Class
End Namespace
