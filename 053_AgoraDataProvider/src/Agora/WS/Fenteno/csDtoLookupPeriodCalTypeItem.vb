' Describes one calendar type for a period lookup: a code, a description, three visibility flags
' and an enum selection mode. The calendar type list gathers these items in an array.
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
Public Class csDtoLookupPeriodCalTypeItem
    
    ''' <summary>
    ''' Code is a free string. The period current block also carries a CalType string, but this type
    ''' does not link the two.
    ''' </summary>
    Private codeField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' Each flag is an independent Boolean that defaults to False. All three are always serialized,
    ''' and none depends on the others.
    ''' </summary>
    Private plus1VisibleField As Boolean
    
    Private plus2VisibleField As Boolean
    
    Private plus3VisibleField As Boolean
    
    ''' <summary>
    ''' This is a value-type enum, so an item that was never set still sends the enum's zero value
    ''' rather than leaving the element out.
    ''' </summary>
    Private selectionModeField As LS_LOOKUP_PERIOD_SELECTION
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property Plus1Visible() As Boolean
        Get
            Return Me.plus1VisibleField
        End Get
        Set
            Me.plus1VisibleField = value
        End Set
    End Property
    
    Public Property Plus2Visible() As Boolean
        Get
            Return Me.plus2VisibleField
        End Get
        Set
            Me.plus2VisibleField = value
        End Set
    End Property
    
    Public Property Plus3Visible() As Boolean
        Get
            Return Me.plus3VisibleField
        End Get
        Set
            Me.plus3VisibleField = value
        End Set
    End Property
    
    Public Property SelectionMode() As LS_LOOKUP_PERIOD_SELECTION
        Get
            Return Me.selectionModeField
        End Get
        Set
            Me.selectionModeField = value
        End Set
    End Property
End Class
End Namespace
