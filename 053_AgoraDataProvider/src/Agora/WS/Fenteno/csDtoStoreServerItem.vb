' Holds one stored record identified by a group and a code, with one Integer and four text slots.
' The class gives the slots no meaning and checks nothing, so what each slot holds depends
' entirely on the code that fills and reads it. The server list type carries many of these
' records.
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
Public Class csDtoStoreServerItem
    
    ''' <summary>
    ''' Nothing enforces unique Group and Code pairs across a list, so two items with the same pair
    ''' are both kept and serialized.
    ''' </summary>
    Private groupField As String
    
    Private codeField As String
    
    ''' <summary>
    ''' A value type that defaults to 0 and is always written, so an unused integer slot cannot be
    ''' told apart from a stored 0.
    ''' </summary>
    Private dataIntegerField As Integer
    
    ''' <summary>
    ''' Text slots that are Nothing are omitted from the XML, while empty strings are written as
    ''' empty elements.
    ''' </summary>
    Private dataText1Field As String
    
    Private dataText2Field As String
    
    Private dataText3Field As String
    
    Private dataText4Field As String
    
    Public Property Group() As String
        Get
            Return Me.groupField
        End Get
        Set
            Me.groupField = value
        End Set
    End Property
    
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    Public Property DataInteger() As Integer
        Get
            Return Me.dataIntegerField
        End Get
        Set
            Me.dataIntegerField = value
        End Set
    End Property
    
    Public Property DataText1() As String
        Get
            Return Me.dataText1Field
        End Get
        Set
            Me.dataText1Field = value
        End Set
    End Property
    
    Public Property DataText2() As String
        Get
            Return Me.dataText2Field
        End Get
        Set
            Me.dataText2Field = value
        End Set
    End Property
    
    Public Property DataText3() As String
        Get
            Return Me.dataText3Field
        End Get
        Set
            Me.dataText3Field = value
        End Set
    End Property
    
    Public Property DataText4() As String
        Get
            Return Me.dataText4Field
        End Get
        Set
            Me.dataText4Field = value
        End Set
    End Property
End Class
End Namespace
