' Holds the mail configuration: an enum choosing the mail system, a tested flag, user name,
' password, reply address, timeout, and one settings block for each of four mail system kinds. All
' four blocks can be present at once. The class does not tie MailSystem to the filled block or
' clear the others when MailSystem changes.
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
Public Class csDtoSystemEmail
    
    Private mailSystemField As LS_EMAIL_SYSTEM
    
    ''' <summary>
    ''' A plain Boolean with no link to the other fields. Changing any setting leaves it as it was
    ''' until the caller resets it.
    ''' </summary>
    Private passedTestField As Boolean
    
    Private userNameField As String
    
    ''' <summary>
    ''' Carried as a plain string element in the serialized XML, like every other field here.
    ''' </summary>
    Private passwordField As String
    
    Private replyAddressField As String
    
    ''' <summary>
    ''' TimeOut has no unit or range in this class, so 0 and negative values are stored as given.
    ''' </summary>
    Private timeOutField As Integer
    
    ''' <summary>
    ''' Each settings block is a separate reference that is Nothing by default and then omitted from
    ''' the XML.
    ''' </summary>
    Private sMTPField As csDtoSystemEmailSMTP
    
    Private mAPIField As csDtoSystemEmailMAPI
    
    Private pOPField As csDtoSystemEmailPOP
    
    Private lOTUSField As csDtoSystemEmailLOTUS
    
    Public Property MailSystem() As LS_EMAIL_SYSTEM
        Get
            Return Me.mailSystemField
        End Get
        Set
            Me.mailSystemField = value
        End Set
    End Property
    
    Public Property PassedTest() As Boolean
        Get
            Return Me.passedTestField
        End Get
        Set
            Me.passedTestField = value
        End Set
    End Property
    
    Public Property UserName() As String
        Get
            Return Me.userNameField
        End Get
        Set
            Me.userNameField = value
        End Set
    End Property
    
    Public Property Password() As String
        Get
            Return Me.passwordField
        End Get
        Set
            Me.passwordField = value
        End Set
    End Property
    
    Public Property ReplyAddress() As String
        Get
            Return Me.replyAddressField
        End Get
        Set
            Me.replyAddressField = value
        End Set
    End Property
    
    Public Property TimeOut() As Integer
        Get
            Return Me.timeOutField
        End Get
        Set
            Me.timeOutField = value
        End Set
    End Property
    
    Public Property SMTP() As csDtoSystemEmailSMTP
        Get
            Return Me.sMTPField
        End Get
        Set
            Me.sMTPField = value
        End Set
    End Property
    
    Public Property MAPI() As csDtoSystemEmailMAPI
        Get
            Return Me.mAPIField
        End Get
        Set
            Me.mAPIField = value
        End Set
    End Property
    
    Public Property POP() As csDtoSystemEmailPOP
        Get
            Return Me.pOPField
        End Get
        Set
            Me.pOPField = value
        End Set
    End Property
    
    Public Property LOTUS() As csDtoSystemEmailLOTUS
        Get
            Return Me.lOTUSField
        End Get
        Set
            Me.lOTUSField = value
        End Set
    End Property
End Class
End Namespace
