Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace Agora.WS.Fenteno
''' <summary>
''' Version and VersionBuild are plain text, not System.Version. Parse them before comparing
''' numerically, since ordinal string comparison puts "10" before "9".
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Public Class csDtoSystemAssembly
    
    ''' <summary>
    ''' Backing store for Version. The setter keeps any string it gets, including Nothing or empty,
    ''' with no trimming or format check.
    ''' </summary>
    Private versionField As String
    
    Private versionBuildField As String
    
    ''' <summary>
    ''' XmlSerializer writes this public property as an element named Version in the type's
    ''' namespace, so renaming it changes the XML.
    ''' </summary>
    Public Property Version() As String
        Get
            Return Me.versionField
        End Get
        Set
            Me.versionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Works like Version. A Nothing value is left out of the serialized XML rather than written as
    ''' an empty element.
    ''' </summary>
    Public Property VersionBuild() As String
        Get
            Return Me.versionBuildField
        End Get
        Set
            Me.versionBuildField = value
        End Set
    End Property
End Class
End Namespace
