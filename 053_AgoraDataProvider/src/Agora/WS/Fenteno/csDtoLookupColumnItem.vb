' Describes one column of a lookup list as a caption text and a width.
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
Public Class csDtoLookupColumnItem
    
    Private descriptionField As String
    
    ''' <summary>
    ''' Short limits the width to -32768..32767. With Option Strict Off, assigning an Integer such
    ''' as 40000 compiles but throws OverflowException at run time.
    ''' </summary>
    Private widthField As Short
    
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    Public Property Width() As Short
        Get
            Return Me.widthField
        End Get
        Set
            Me.widthField = value
        End Set
    End Property
End Class
End Namespace
