' Holds one lookup as an XML-serializable message: scalar settings (category, title, selection
' mode, data type, code path), the chosen values as a string array, the selection rows, and a
' details block. Every property is a plain get/set over one private field with no validation, so
' the object is only as consistent as the caller makes it.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Agora.WS.Fenteno
''' <summary>
''' DebuggerStepThrough makes the debugger step over these accessors. XmlType puts the type in the
''' service's XML namespace, and deserializing fails to match elements if the peer uses another
''' namespace.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoLookup
    
    Private categoryField As LS_LOOKUP_CATEGORY
    
    Private titleField As String
    
    Private selectionModeField As LS_LOOKUP_SELECT_MODE
    
    Private dataTypeField As LS_LOOKUP_DATATYPE
    
    Private codePathField As String
    
    ''' <summary>
    ''' The getter returns this same array and the setter stores the caller's array, so changing
    ''' elements afterwards changes this object. Nothing is allowed, and the element is then left
    ''' out of the XML.
    ''' </summary>
    Private valueField() As String
    
    Private selectionListField As csDtoLookupSelectionList
    
    Private detailsField As csDtoLookupList
    
    Public Property Category() As LS_LOOKUP_CATEGORY
        Get
            Return Me.categoryField
        End Get
        Set
            Me.categoryField = value
        End Set
    End Property
    
    Public Property Title() As String
        Get
            Return Me.titleField
        End Get
        Set
            Me.titleField = value
        End Set
    End Property
    
    Public Property SelectionMode() As LS_LOOKUP_SELECT_MODE
        Get
            Return Me.selectionModeField
        End Get
        Set
            Me.selectionModeField = value
        End Set
    End Property
    
    Public Property DataType() As LS_LOOKUP_DATATYPE
        Get
            Return Me.dataTypeField
        End Get
        Set
            Me.dataTypeField = value
        End Set
    End Property
    
    Public Property CodePath() As String
        Get
            Return Me.codePathField
        End Get
        Set
            Me.codePathField = value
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
    
    Public Property SelectionList() As csDtoLookupSelectionList
        Get
            Return Me.selectionListField
        End Get
        Set
            Me.selectionListField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Typed as the MustInherit base, so at run time it holds one of the subclasses registered
    ''' there with XmlInclude. The serializer marks which one with an xsi:type attribute.
    ''' </summary>
    Public Property Details() As csDtoLookupList
        Get
            Return Me.detailsField
        End Get
        Set
            Me.detailsField = value
        End Set
    End Property
End Class
End Namespace
