' Holds one node of a hierarchy list kept in a flat array: an enum category, a filter code, a
' numeric ID, a depth, a parent ID with parent and child codes, and the node's cell texts. Links
' between nodes exist only as these values. The type never resolves ParentID or ParentCode to
' another item and checks nothing about cycles or depth.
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
Public Class csDtoLookupHierarchyListItem
    
    Private categoryField As LS_LOOKUP_HIERARCHY_ITEM_CATEGORY
    
    Private filterCodeField As String
    
    ''' <summary>
    ''' ID and ParentID default to 0 and are always serialized. From the XML alone, a node whose
    ''' parent was never set cannot be told apart from one whose ParentID is 0.
    ''' </summary>
    Private idField As Integer
    
    ''' <summary>
    ''' Depth is a Short with a range of -32768 to 32767. It is stored apart from the parent chain,
    ''' so nothing forces a child of a depth-2 node to have depth 3.
    ''' </summary>
    Private depthField As Short
    
    Private parentIDField As Integer
    
    Private parentCodeField As String
    
    Private childCodeField As String
    
    Private valueField() As String
    
    Public Property Category() As LS_LOOKUP_HIERARCHY_ITEM_CATEGORY
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property
    
    Public Property FilterCode() As String
        Get
            Return Me.filterCodeField
        End Get
        Set
            Me.filterCodeField = value
        End Set
    End Property
    
    Public Property ID() As Integer
        Get
            Return Me.idField
        End Get
        Set
            Me.idField = value
        End Set
    End Property
    
    Public Property Depth() As Short
        Get
            Return Me.depthField
        End Get
        Set
            Me.depthField = value
        End Set
    End Property
    
    Public Property ParentID() As Integer
        Get
            Return Me.parentIDField
        End Get
        Set
            Me.parentIDField = value
        End Set
    End Property
    
    Public Property ParentCode() As String
        Get
            Return Me.parentCodeField
        End Get
        Set
            Me.parentCodeField = value
        End Set
    End Property
    
    Public Property ChildCode() As String
        Get
            Return Me.childCodeField
        End Get
        Set
            Me.childCodeField = value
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
