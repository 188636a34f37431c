' Carries licence details: licensee name and number, an expiry date, a supplier name, two mode
' flags and an invalid flag. The class only stores these values. It compares no date against the
' clock and derives IsInvalid from nothing, so the code that fills it decides what they mean.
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
Public Class csDtoSystemSerialisation
    
    Private licenseeField As String
    
    ''' <summary>
    ''' As a String, the number keeps its text exactly as given, including any leading zeros.
    ''' </summary>
    Private licenseeNoField As String
    
    ''' <summary>
    ''' Date is a value type, so an unset object still carries Date.MinValue and writes it. An
    ''' expiry that was never set cannot be told from one deliberately set to that value.
    ''' </summary>
    Private expiryDateField As Date
    
    Private softwareSupplierField As String
    
    ''' <summary>
    ''' The three flags are independent Booleans and are always serialized. Nothing stops ModeDemo
    ''' and ModeDeveloper from both being True.
    ''' </summary>
    Private modeDemoField As Boolean
    
    Private modeDeveloperField As Boolean
    
    Private isInvalidField As Boolean
    
    Public Property Licensee() As String
        Get
            Return Me.licenseeField
        End Get
        Set
            Me.licenseeField = value
        End Set
    End Property
    
    Public Property LicenseeNo() As String
        Get
            Return Me.licenseeNoField
        End Get
        Set
            Me.licenseeNoField = value
        End Set
    End Property
    
    Public Property ExpiryDate() As Date
        Get
            Return Me.expiryDateField
        End Get
        Set
            Me.expiryDateField = value
        End Set
    End Property
    
    Public Property SoftwareSupplier() As String
        Get
            Return Me.softwareSupplierField
        End Get
        Set
            Me.softwareSupplierField = value
        End Set
    End Property
    
    Public Property ModeDemo() As Boolean
        Get
            Return Me.modeDemoField
        End Get
        Set
            Me.modeDemoField = value
        End Set
    End Property
    
    Public Property ModeDeveloper() As Boolean
        Get
            Return Me.modeDeveloperField
        End Get
        Set
            Me.modeDeveloperField = value
        End Set
    End Property
    
    Public Property IsInvalid() As Boolean
        Get
            Return Me.isInvalidField
        End Get
        Set
            Me.isInvalidField = value
        End Set
    End Property
End Class
End Namespace
