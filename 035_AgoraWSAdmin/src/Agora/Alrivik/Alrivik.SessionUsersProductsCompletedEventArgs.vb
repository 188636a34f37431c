' Hands the outcome of asynchronous web-service operations to completion-event handlers. There is
' one event-argument class per operation, each deriving from AsyncCompletedEventArgs. The code
' raising the event builds an instance from an untyped object array of results plus the error, the
' cancelled flag and the user state. Each typed property first calls RaiseExceptionIfNecessary, so
' a failed or cancelled call surfaces as an exception. Only after that check does the property
' cast one fixed slot of the array. The slot numbers written into each property are the only link
' between the array's layout and its meaning.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Agora.Alrivik
    
    ''' <summary>
    ''' Carries three values from the session-start call: slot 0 as the typed Result, slot 1 as
    ''' SessionID and slot 2 as ErrorMessage. DebuggerStepThrough makes the debugger step over these
    ''' members. DesignerCategory("code") keeps Visual Studio from opening the class in a component
    ''' designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SessionStartCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Keeps a reference to the array passed in, not a copy, so later changes the caller makes
        ''' to that array show through the properties. No length check is made here. A property
        ''' whose slot is missing throws IndexOutOfRangeException, and a Nothing array throws
        ''' NullReferenceException once the base check has passed.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend limits construction to code in the same assembly. The base constructor stores
        ''' exception, cancelled and userState, which back the inherited Error, Cancelled and
        ''' UserState properties and drive RaiseExceptionIfNecessary.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LS_SESSION_START
            Get
                ' Runs before any slot is touched. If Error is set, it throws a
                ' TargetInvocationException wrapping that error. If Cancelled is True, it throws
                ' an InvalidOperationException. Otherwise it returns and the cast below runs, so a
                ' Nothing array is only ever indexed on the success path.
                Me.RaiseExceptionIfNecessary
                ' The cast throws InvalidCastException when slot 0 holds an incompatible object. A
                ' Nothing slot yields the default value of LS_SESSION_START.
                Return CType(Me.results(0),LS_SESSION_START)
            End Get
        End Property
        
        Public ReadOnly Property SessionID() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to String uses the Visual Basic runtime conversion, so a number stored in
                ' slot 1 comes back as its text form rather than failing, and a Nothing slot stays
                ' Nothing.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property ErrorMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Every getter repeats the base check on its own, so reading ErrorMessage after a
                ' failed call throws just as Result does. It does not return the text of the
                ' failure, which is found in the inherited Error property instead.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot variant whose slot 0 comes back as a String, not a Boolean. Any meaning of its
    ''' text is left to the handler, unlike ProductIsValidCompletedEventArgs, which casts its slot 0
    ''' to Boolean.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SessionIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Only slot 0 is ever read, so a longer array is accepted and its extra entries are
        ''' ignored.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' A handler reading Result on an event raised with an error gets the wrapped exception, not an
    ''' empty or Nothing string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SessionIdGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Checking Error and Cancelled first lets a handler skip this throw entirely. That
                ' is the usual pattern for every class in this namespace.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same shape as the session-start result but with one slot only. Slot 0 is cast to
    ''' LS_SESSION_TERMINATE, and no message slot is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SessionTerminateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LS_SESSION_TERMINATE
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),LS_SESSION_TERMINATE)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Only the error, the cancelled flag and slot 0 affect what Result returns. The userState
    ''' given to the constructor is exposed through the base UserState property, which lets a
    ''' handler match this completion to the request that started it when several calls are in
    ''' flight.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemAssemblyDetailsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoSystemAssembly
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoSystemAssembly)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Slot 0 is re-read and re-cast on every access rather than cached. Two reads of Result return
    ''' whatever the array holds at that moment, and each pays for the base check again.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemSerialisationDetailsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoSystemSerialisation
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoSystemSerialisation)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same one-slot shape, cast to csDtoSystemEmail. An array built for another operation, with an
    ''' object of a different type in slot 0, fails here with InvalidCastException rather than at
    ''' construction.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemEmailSettingsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoSystemEmail
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoSystemEmail)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Read counterpart of SystemDataLinkSettingsSetCompletedEventArgs. Both put a
    ''' csDtoSystemDataLinkSettings in slot 0, but this class names its property Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemDataLinkSettingsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoSystemDataLinkSettings
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoSystemDataLinkSettings)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The value in slot 0 is exposed as Settings rather than Result. Code that reads Result by
    ''' convention finds no such member on this class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemDataLinkSettingsSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Same check-then-cast order as the Result properties elsewhere, so a failed set operation
        ''' throws here instead of returning settings.
        ''' </summary>
        Public ReadOnly Property Settings() As csDtoSystemDataLinkSettings
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoSystemDataLinkSettings)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Uses the same result type as UserValidateCompletedEventArgs but reads a third slot for
    ''' DeveloperMessage. The two classes are not interchangeable: building this one from a
    ''' two-entry array makes DeveloperMessage throw IndexOutOfRangeException while Result and
    ''' Message still work.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserLogonCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LS_USER_VALIDATE
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),LS_USER_VALIDATE)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 holds the message and slot 2 the developer message. Swapping the indexes would
        ''' still compile and cast cleanly, since both are strings, but the texts would be crossed.
        ''' </summary>
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property DeveloperMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Slot 0 is a Boolean flag, slot 1 the Hash text and slot 2 ErrorMessage. The Hash value is
    ''' only as trustworthy as the flag beside it, so a handler should read Result before Hash.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserSingleSignOnHashCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to Boolean on a Nothing slot returns False rather than throwing, so a
                ' missing value looks the same as a reported failure. A string such as "True" in
                ' the slot converts to True through the runtime conversion.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Hash() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property ErrorMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Three slots in the same order as the logon class (outcome, Message, DeveloperMessage),
    ''' except that the outcome here is a Boolean rather than LS_USER_VALIDATE.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserLogoffCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A Nothing slot 0 reads as False here as well, so a logoff with no reported outcome is
        ''' indistinguishable from a refused one.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property DeveloperMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Two slots only: the LS_USER_VALIDATE outcome in slot 0 and Message in slot 1. This class has
    ''' no DeveloperMessage.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserValidateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LS_USER_VALIDATE
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),LS_USER_VALIDATE)
            End Get
        End Property
        
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' ErrorMessage here sits in slot 1, whereas the session-start and single-sign-on classes keep
    ''' it in slot 2. The index is specific to each class and must not be made uniform.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserPasswordChangeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' False can come either from a reported failure or from an empty slot.
                ' ErrorMessage in slot 1 is the only hint of which one occurred.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property ErrorMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Returns the single user record from slot 0. If the slot is Nothing, the handler receives
    ''' Nothing and must check for it before use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoUserItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The list object in slot 0 is passed through unchanged, so an empty list and a missing list
    ''' (Nothing) reach the handler as different values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoUserList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single record lookup for remote security, with the same one-slot pattern and the same
    ''' check-then-cast order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoUserRemoteSecItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserRemoteSecItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' List counterpart of the remote-security find class. Its slot 0 holds csDtoUserRemoteSecList
    ''' instead of a single item.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoUserRemoteSecList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserRemoteSecList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Group-level lookup. Its slot 0 must hold a csDtoUserRemoteSecGroupItem, otherwise reading
    ''' Result throws InvalidCastException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityGroupFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoUserRemoteSecGroupItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserRemoteSecGroupItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Group list result from slot 0. As with every class here, reading Result after cancellation
    ''' throws InvalidOperationException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityGroupListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoUserRemoteSecGroupList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserRemoteSecGroupList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Product list in slot 0, returned as the same object each time it is read, since only a cast
    ''' and no copy happens.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoProductList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoProductList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single product record from slot 0. A handler that ignores Error gets the wrapped exception
    ''' on its first read of Result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoProductItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoProductItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Unlike SessionIsValidCompletedEventArgs, the outcome is cast to Boolean, so a Nothing slot
    ''' reads as False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Directory list from slot 0, and the same csDtoProductDirectoryList type that the comparison
    ''' class returns in its slots 1 and 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductDirectoryListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoProductDirectoryList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoProductDirectoryList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Two slots: a Boolean success flag in slot 0 and the directory item in slot 1. The flag and
    ''' the item are read independently, so Item can be read even when Result is False and may then
    ''' be Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductDirectoryDetailsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Item() As csDtoProductDirectoryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoProductDirectoryItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Three slots: the Boolean flag, then two lists of the same type. Slots 1 and 2 share
    ''' csDtoProductDirectoryList, so putting them in the wrong order casts without error yet
    ''' returns the installed and update lists crossed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductDirectoryComparisonCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 only. The index alone separates this list from UpdateList.
        ''' </summary>
        Public ReadOnly Property InstalledList() As csDtoProductDirectoryList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoProductDirectoryList)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 2 only. An array of just two entries lets Result and InstalledList work while this
        ''' property throws IndexOutOfRangeException.
        ''' </summary>
        Public ReadOnly Property UpdateList() As csDtoProductDirectoryList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),csDtoProductDirectoryList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same two-slot layout as the directory-details class: the flag in slot 0 and the item in slot
    ''' 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductDirectoryImageGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Item() As csDtoProductDirectoryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoProductDirectoryItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same layout as the image-get class. The item in slot 1 is whatever the array holds after the
    ''' set call, read with the same cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductDirectoryImageSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Item() As csDtoProductDirectoryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoProductDirectoryItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Table list from slot 0, following the single-slot pattern.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TableListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoTableList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoTableList)
            End Get
        End Property
    End Class
    
    
    
    ''' <summary>
    ''' Two slots of different types: csDtoQueryFeedBackList in slot 0 as Result, and csDtoLookup in
    ''' slot 1 as pLookup. Because the types differ, an array with these two entries swapped fails
    ''' both reads with InvalidCastException rather than returning wrong data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TableLookupHiddenGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Reads slot 1 with the same base check first, so pLookup is unavailable after an error
        ''' even if the array still holds a lookup object.
        ''' </summary>
        Public ReadOnly Property pLookup() As csDtoLookup
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoLookup)
            End Get
        End Property
    End Class
    
    
    
    
End Namespace
