' Holds the outcomes of asynchronous web-service calls, with one event-args class per operation,
' each wrapping an object array that the producer fills and then exposing its slots through typed
' read-only properties. Every class hands the error, cancellation flag and user state to
' AsyncCompletedEventArgs and keeps the array it was given. Each property getter checks for
' failure before it touches the array, so reading a value after a failed or cancelled call throws
' instead of returning data. The fixed index a property reads must match the position at which the
' producer stored that value.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sample1.Agora.WS
    
    ''' <summary>
    ''' Wraps the completed result of a call whose only value is a csDtoSystemAssembly.
    ''' DebuggerStepThrough makes the debugger step over these members, and DesignerCategory "code"
    ''' keeps design views from opening the class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemAssemblyDetailsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values from the call, in slot order, with slot 0 feeding Result. The field holds the
        ''' same array object the constructor received, so later writes to that array by its owner
        ''' show through Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build these args. The base constructor stores
        ''' exception, cancelled and userState, which back the inherited Error, Cancelled and
        ''' UserState properties and drive RaiseExceptionIfNecessary.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoSystemAssembly
            Get
                ' Throws before any slot is read. A non-Nothing exception surfaces as a
                ' TargetInvocationException with it as the inner exception; otherwise a True
                ' cancelled flag raises InvalidOperationException. Check Error and Cancelled first
                ' to avoid the throw.
                Me.RaiseExceptionIfNecessary
                ' CType raises InvalidCastException if slot 0 holds an unrelated type and returns
                ' Nothing when the slot is Nothing; a Nothing or empty array fails here with
                ' NullReferenceException or IndexOutOfRangeException.
                Return CType(Me.results(0),csDtoSystemAssembly)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same single-slot layout for an operation returning a csDtoSystemSerialisation; only slot 0
    ''' is read, so any further slots are ignored.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemSerialisationDetailsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Error, cancellation and state go to the base class, and the values array is kept here;
        ''' nothing is validated at construction, so a short array only fails when Result is read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoSystemSerialisation
            Get
                ' Each read repeats the failure check, so every access of Result on a failed call
                ' throws again rather than caching the first outcome.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoSystemSerialisation)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion args for the email-settings fetch; Result hands back slot 0 as a
    ''' csDtoSystemEmail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemEmailSettingsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Construction never throws on bad input; an errored or cancelled instance is still valid
        ''' to raise, and only its Result access throws.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoSystemEmail
            Get
                Me.RaiseExceptionIfNecessary
                ' The cast is a reference conversion, so the caller gets the same csDtoSystemEmail
                ' object stored in the array, not a copy.
                Return CType(Me.results(0),csDtoSystemEmail)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion args for reading data-link settings; paired with the Set variant below, which
    ''' exposes the same type from the same slot.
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
                ' Throws for both error and cancellation, so handlers that only test Error must
                ' still test Cancelled before reading Result.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoSystemDataLinkSettings)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' The property here is named Settings instead of Result but still reads slot 0 as
    ''' csDtoSystemDataLinkSettings, so code that switches between the Get and Set args must use the
    ''' different property name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SystemDataLinkSettingsSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor contract as the other args classes: base state first, then the values
        ''' array stored by reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Settings() As csDtoSystemDataLinkSettings
            Get
                ' A Settings read on a cancelled call raises InvalidOperationException rather than
                ' returning Nothing.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoSystemDataLinkSettings)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Logon completion with three slots: 0 is the LS_USER_VALIDATE result, 1 the Message text, 2
    ''' the DeveloperMessage text. The array needs at least three elements for every property to be
    ''' readable.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserLogonCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot positions 0, 1 and 2 are fixed by the properties below; inserting a value earlier
        ''' in the array would shift Message into DeveloperMessage.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LS_USER_VALIDATE
            Get
                ' Every property, not only Result, runs the failure check, so Message and
                ' DeveloperMessage are also unreadable after an error or cancellation.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),LS_USER_VALIDATE)
            End Get
        End Property
        
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing to String gives Nothing, so an absent message reads as Nothing,
                ' not as an empty string.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property DeveloperMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads slot 2; a two-element array makes this getter throw
                ' IndexOutOfRangeException even though Result and Message still work.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Completion args for the single-sign-on hash call: slot 0 a Boolean outcome, slot 1 the Hash
    ''' string, slot 2 an ErrorMessage string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserSingleSignOnHashCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The three-slot layout is not checked here; a mismatched array only shows up when a
        ''' getter reads a missing or wrongly typed slot.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing to Boolean yields False, so an empty slot 0 cannot be told
                ' apart from a real False. For example, with results {Nothing, Nothing, Nothing},
                ' Result is False and Hash and ErrorMessage are both Nothing.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Hash() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Hash comes from slot 1 and ErrorMessage from slot 2; both are String, so
                ' swapping the indexes would still compile and silently exchange the values.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        Public ReadOnly Property ErrorMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Only reachable for calls that neither failed nor were cancelled; service-level
                ' failure text travels here, while transport failures arrive through Error
                ' instead.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Logoff completion uses the logon layout (Message at slot 1, DeveloperMessage at slot 2) but
    ''' with a Boolean in slot 0 instead of LS_USER_VALIDATE.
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
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot 0 reads as False, matching the CType rule for Boolean, so callers
                ' cannot use Result alone to detect a missing value.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 1 gives a Nothing Message.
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
    ''' Validation completion with two slots, the LS_USER_VALIDATE result and a Message; unlike the
    ''' logon args there is no DeveloperMessage, so a third slot, if present, is never read.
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
                ' InvalidCastException here means slot 0 does not hold an LS_USER_VALIDATE, for
                ' instance when the array was built for a different operation.
                Return CType(Me.results(0),LS_USER_VALIDATE)
            End Get
        End Property
        
        Public ReadOnly Property Message() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 must be a String or Nothing; any other type makes the CType throw
                ' InvalidCastException.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Password-change completion: slot 0 a Boolean outcome, slot 1 an ErrorMessage string.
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
                ' As with the other Boolean results, Nothing becomes False, so an unset outcome
                ' reads as a failed change.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property ErrorMessage() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads only index 1, so a longer array is accepted and its extra slots ignored.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying a csDtoUserItem for the user lookup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Base state is set before the array is stored; both happen once, and the class offers no
        ''' way to change either afterwards.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoUserItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing when slot 0 is Nothing, so a lookup that found nothing may reach
                ' the caller as a Nothing Result rather than an exception.
                Return CType(Me.results(0),csDtoUserItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying the csDtoUserList for the user-list call.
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
                ' The inherited UserState is still readable after a failure, unlike Result, which
                ' throws here.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying a csDtoUserRemoteSecItem for the remote-security lookup.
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
                ' The failure check runs on every getter call, so repeated reads of a cancelled
                ' result keep throwing InvalidOperationException.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserRemoteSecItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying the csDtoUserRemoteSecList for the remote-security list call.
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
                ' Same guard-then-cast sequence; reversing the two steps would let callers read
                ' data from a call that reported an error.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoUserRemoteSecList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying a csDtoUserRemoteSecGroupItem for the remote-security group
    ''' lookup.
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
                ' Slot 0 must hold a csDtoUserRemoteSecGroupItem or Nothing; any other object
                ' raises InvalidCastException.
                Return CType(Me.results(0),csDtoUserRemoteSecGroupItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying the csDtoUserRemoteSecGroupList for the group-list call.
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
                ' The returned list is the object stored in the array, so changes the handler
                ' makes to it are seen by anyone else holding that array.
                Return CType(Me.results(0),csDtoUserRemoteSecGroupList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying the csDtoProductList for the product-list call.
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
                ' An empty results array fails here with IndexOutOfRangeException, after the
                ' failure check has passed.
                Return CType(Me.results(0),csDtoProductList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying a csDtoProductItem for the product lookup.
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
                ' A Nothing slot yields a Nothing Result without any error.
                Return CType(Me.results(0),csDtoProductItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args whose result is only a Boolean validity flag for a product.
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
                ' Nothing in slot 0 converts to False, so a missing answer reads the same as "not
                ' valid".
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying the csDtoProductDirectoryList for the directory-list call.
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
                ' Same guard-then-cast as every other getter here; only the target type differs.
                Return CType(Me.results(0),csDtoProductDirectoryList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Directory-details completion with two slots: a Boolean outcome at 0 and the
    ''' csDtoProductDirectoryItem at 1.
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
                ' The Boolean is read independently of Item; a False Result does not stop Item
                ' from being read, so callers decide themselves whether Item is meaningful.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Item() As csDtoProductDirectoryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 holds the item; an array of length 1 makes this getter throw
                ' IndexOutOfRangeException while Result still works.
                Return CType(Me.results(1),csDtoProductDirectoryItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Comparison completion with three slots: a Boolean outcome at 0, InstalledList at 1 and
    ''' UpdateList at 2.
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
                ' As elsewhere, Nothing in slot 0 reads as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property InstalledList() As csDtoProductDirectoryList
            Get
                Me.RaiseExceptionIfNecessary
                ' InstalledList and UpdateList share the type csDtoProductDirectoryList, so
                ' swapping indexes 1 and 2 would compile and silently exchange the two lists.
                Return CType(Me.results(1),csDtoProductDirectoryList)
            End Get
        End Property
        
        Public ReadOnly Property UpdateList() As csDtoProductDirectoryList
            Get
                Me.RaiseExceptionIfNecessary
                ' Needs an array of at least three elements; a shorter one throws here only,
                ' leaving the first two properties readable.
                Return CType(Me.results(2),csDtoProductDirectoryList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Image-fetch completion using the same two-slot shape as the directory-details args: a
    ''' Boolean at 0, a csDtoProductDirectoryItem at 1.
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
                ' A Nothing slot 0 gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Item() As csDtoProductDirectoryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' The item object is passed through as stored, not copied.
                Return CType(Me.results(1),csDtoProductDirectoryItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Image-set completion, again a Boolean at slot 0 and a csDtoProductDirectoryItem at slot 1;
    ''' the layout matches the Get variant, so both args can be read the same way.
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
                ' The failure check comes first, so Result never reports False for a call that
                ' actually errored; that case throws instead.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property Item() As csDtoProductDirectoryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Item reads slot 1 and is subject to the same error and cancellation check as
                ' Result.
                Return CType(Me.results(1),csDtoProductDirectoryItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying the csDtoTableList for the table-list call.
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
                ' Slot 0 must be a csDtoTableList or Nothing.
                Return CType(Me.results(0),csDtoTableList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Table-details completion: slot 0 is a csDtoQueryFeedBackList and slot 1 the csDtoTableItem,
    ''' exposed as pTableItem.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TableDetailsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' Unlike most args here, Result is the feedback list rather than the requested
                ' data; the table item itself comes from slot 1.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        Public ReadOnly Property pTableItem() As csDtoTableItem
            Get
                Me.RaiseExceptionIfNecessary
                ' The table item comes from index 1; an array of length 1 throws
                ' IndexOutOfRangeException here.
                Return CType(Me.results(1),csDtoTableItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Lookup completion: a csDtoQueryFeedBackList at slot 0 and a csDtoLookup at slot 1, read
    ''' through pLookup.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TableLookupGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' Feedback is read from slot 0, the same position every feedback-returning args
                ' class here uses.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        Public ReadOnly Property pLookup() As csDtoLookup
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to csDtoLookup throws InvalidCastException if slot 1 holds a different
                ' type.
                Return CType(Me.results(1),csDtoLookup)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same two-slot layout as the lookup args above, for the hidden-lookup call; the two classes
    ''' are interchangeable in shape but not in type.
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
                ' Guarded cast of slot 0 to the feedback list.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        Public ReadOnly Property pLookup() As csDtoLookup
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing when slot 1 is Nothing.
                Return CType(Me.results(1),csDtoLookup)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Tree-list completion: feedback list at slot 0, csDtoTreeList at slot 1 through pTreeList.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' A cancelled call throws here before the feedback list is read.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        Public ReadOnly Property pTreeList() As csDtoTreeList
            Get
                Me.RaiseExceptionIfNecessary
                ' The tree list is the stored object itself.
                Return CType(Me.results(1),csDtoTreeList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Branch-list completion with the same two-slot layout and types as the tree-list args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeBranchListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' Same slot 0 feedback cast as the tree-list args.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        Public ReadOnly Property pTreeList() As csDtoTreeList
            Get
                Me.RaiseExceptionIfNecessary
                ' pTreeList reads index 1, as in the tree-list args.
                Return CType(Me.results(1),csDtoTreeList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Recursive-tree completion with three slots: feedback list at 0, csDtoQueryItem at 1,
    ''' csDtoTreeRecursiveList at 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeRecursiveGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 0 feedback, read after the failure check.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        Public ReadOnly Property pQueryItem() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' The query item sits at index 1, between the feedback and the list; reordering
                ' the array would break both this and the next getter.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
        
        Public ReadOnly Property pTreeRecursiveList() As csDtoTreeRecursiveList
            Get
                Me.RaiseExceptionIfNecessary
                ' Requires at least three elements; a two-element array throws
                ' IndexOutOfRangeException only here.
                Return CType(Me.results(2),csDtoTreeRecursiveList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Translation-keys completion: a Boolean outcome at slot 0 and a csDtoTranslateList at slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageTransKeysGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 becomes False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property pTransList() As csDtoTranslateList
            Get
                Me.RaiseExceptionIfNecessary
                ' pTransList is readable even when Result is False; nothing here links the two.
                Return CType(Me.results(1),csDtoTranslateList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Message-translation completion with two String slots: Result at 0 and LanguageKey at 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageTransMesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Both slots are String, so putting values in the wrong order compiles and returns
                ' the key as Result without any cast error.
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        Public ReadOnly Property LanguageKey() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 1 yields a Nothing LanguageKey.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying the csDtoLanguageList for the language-list call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoLanguageList
            Get
                Me.RaiseExceptionIfNecessary
                ' Guarded cast of slot 0; Nothing passes through as Nothing.
                Return CType(Me.results(0),csDtoLanguageList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args whose Result is an LS_LANGUAGE record.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As LS_LANGUAGE
            Get
                Me.RaiseExceptionIfNecessary
                ' InvalidCastException if slot 0 is not an LS_LANGUAGE.
                Return CType(Me.results(0),LS_LANGUAGE)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot args carrying the csDtoDictionaryList for the dictionary-list call.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DictionaryListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoDictionaryList
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads only slot 0 after the failure check, like every other single-value args
                ' class here.
                Return CType(Me.results(0),csDtoDictionaryList)
            End Get
        End Property
    End Class
    
End Namespace
