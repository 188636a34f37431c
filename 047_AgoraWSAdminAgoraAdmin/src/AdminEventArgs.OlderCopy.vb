' Each class here carries the outcome of one asynchronous web-service call to its completion
' handler. Each derives from AsyncCompletedEventArgs, passes the error, the cancelled flag and the
' caller's user state to the base constructor, and keeps the reply values in a private Object
' array. Typed read-only properties each read one fixed slot and convert it with CType: slot 0
' backs Result, and higher slots back extra values such as a returned item or an ErrorMessage
' string. Every getter first calls RaiseExceptionIfNecessary, so a handler should test Error and
' Cancelled before reading values, or catch what the base class throws.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AdminWorkersMaxGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the reply values in the order they were passed in. Only slot 0 is read, so extra slots
    ''' are ignored. An empty array makes Result throw IndexOutOfRangeException once the error check
    ''' has passed.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Being Friend, this constructor can only be called from inside this assembly. The base
    ''' constructor records exception, cancelled and userState, and RaiseExceptionIfNecessary later
    ''' consults those values.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Integer
        Get
            ' Before any cast, this throws TargetInvocationException wrapping the stored exception
            ' if the call failed, or InvalidOperationException if it was cancelled. Result can
            ' therefore only be read after a successful completion.
            Me.RaiseExceptionIfNecessary
            ' CType turns a Nothing slot into 0 instead of throwing, so an empty slot and a real
            ' zero look the same. A slot holding something that cannot convert to Integer raises
            ' an exception here.
            Return CType(Me.results(0),Integer)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class PingCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' As in every class in this file, the constructor is the only code that assigns this field, so
    ''' the array seen by the getters never changes identity after construction.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' The array reference is kept as given, not duplicated. Any later change made through another
    ''' reference to the same array shows up in Result.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String
        Get
            ' This check runs before slot 0 is indexed, so a failed call reports its own error
            ' rather than an indexing or cast error from the array.
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot stays Nothing when converted to String, so Result can be Nothing even
            ' after a successful call.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class ProductListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Only slot 0 is used, for a csDtoProductList object.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoProductList
        Get
            Me.RaiseExceptionIfNecessary
            ' For a class type, CType performs a reference conversion. A Nothing slot returns
            ' Nothing, and an object of an unrelated type throws InvalidCastException rather than
            ' returning a partial value.
            Return CType(Me.results(0),csDtoProductList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' The same four arguments as every other constructor here. Only the results array is kept
    ''' locally, and the base class owns the other three.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserAdminList
        Get
            ' Nothing is cached. Each read of Result repeats the check and the conversion and
            ' returns the object currently in slot 0.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoUserAdminList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserFindMappingCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' The cancelled flag given here decides the outcome of every later read, whatever the array
    ''' holds.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserAdminProductMapping
        Get
            ' Example: if cancelled was True, reading Result throws InvalidOperationException even
            ' when slot 0 holds a csDtoUserAdminProductMapping.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoUserAdminProductMapping)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserFindCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 matters here, for a csDtoUserAdminItem.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserAdminItem
        Get
            ' If an exception was passed to the constructor, this call throws a
            ' TargetInvocationException whose InnerException is that exception, so a handler can
            ' unwrap it to find the cause.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoUserAdminItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserPasswordChangeCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This class expects two slots: a Boolean at index 0 and a String at index 1.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            ' Example: for a results array of {False, "text"}, Result gives False and ErrorMessage
            ' gives "text", provided the call neither failed nor was cancelled.
            Me.RaiseExceptionIfNecessary
            ' Converting Nothing to Boolean yields False, so an empty slot reads the same as an
            ' explicit False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            ' ErrorMessage runs its own check, so on a failed or cancelled call it throws just as
            ' Result does. It never exposes slot 1 of an unsuccessful call.
            Me.RaiseExceptionIfNecessary
            ' An array with a single element makes this index throw IndexOutOfRangeException, even
            ' though Result still works.
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserCreateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This class expects three slots: a Boolean at index 0, a csDtoUserAdminItem at index 1 and a
    ''' String at index 2.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            ' The three getters are independent. Reading them in any order gives the same values,
            ' and each one re-checks the completion state.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pUserAdminItem() As csDtoUserAdminItem
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the object at slot 1 by reference, so every read gives the same instance,
            ' and changes one handler makes to it are visible to other readers of this instance.
            Return CType(Me.results(1),csDtoUserAdminItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Example: {True, item, Nothing} gives Result True, pUserAdminItem item and
            ' ErrorMessage Nothing.
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserUpdateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' The slot layout matches UserCreateCompletedEventArgs: a Boolean, then a csDtoUserAdminItem,
    ''' then a String.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pUserAdminItem() As csDtoUserAdminItem
        Get
            Me.RaiseExceptionIfNecessary
            ' If slot 1 holds Nothing, this returns Nothing without error. Callers must allow for
            ' a null item even when Result is True.
            Return CType(Me.results(1),csDtoUserAdminItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 2 is read only here. A two-element array fails only when this property is read.
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only a Boolean at slot 0 is expected here. There is no item slot and no ErrorMessage slot.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot converts to False, so an empty reply cannot be told apart from an
            ' explicit False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserAllocationListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Slot 0 is expected to hold a String array.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As String()
        Get
            ' Under this check, a cancelled call throws InvalidOperationException before the array
            ' is touched.
            Me.RaiseExceptionIfNecessary
            ' The array instance in slot 0 is returned directly. Changing its elements changes
            ' what later reads of Result return. An empty array passes through unchanged, and a
            ' Nothing slot gives Nothing.
            Return CType(Me.results(0),String())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserAllocationListSetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This class expects two slots: a Boolean at index 0 and a String array at index 1.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Example: {True, names} gives Result True, and UserList returns the names array
            ' itself, not a duplicate.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property UserList() As String()
        Get
            Me.RaiseExceptionIfNecessary
            ' A slot that holds a single String instead of a String array throws
            ' InvalidCastException, because an array conversion cannot wrap a scalar.
            Return CType(Me.results(1),String())
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserAllocationAdjustCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, as a Boolean.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' A Boolean cast from Nothing gives False. Any other non-Boolean value goes through
            ' Visual Basic conversion rules; for example, a boxed 1 gives True and a boxed 0 gives
            ' False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserProfileListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, for a csDtoUserProfileList.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserProfileList
        Get
            Me.RaiseExceptionIfNecessary
            ' When neither an error nor cancellation was recorded, this returns slot 0 unchanged,
            ' including Nothing.
            Return CType(Me.results(0),csDtoUserProfileList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserProfileFindCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is used here, for a single csDtoUserProfileItem.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserProfileItem
        Get
            ' This throws before the array is read, so a handler that reads Result without first
            ' testing Error and Cancelled must be ready to catch.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoUserProfileItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserProfileCreateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This class expects three slots: a Boolean, then a csDtoUserProfileItem, then a String.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pUserProfileItem() As csDtoUserProfileItem
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns slot 1 by reference, so the same item instance comes back on every read.
            Return CType(Me.results(1),csDtoUserProfileItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' The String at slot 2 is returned as stored. A Nothing slot gives Nothing.
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserProfileUpdateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' The slot layout matches UserProfileCreateCompletedEventArgs, so an array built for one also
    ''' reads correctly through the other.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot converts to False here.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pUserProfileItem() As csDtoUserProfileItem
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),csDtoUserProfileItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' A three-element array is needed for this property. With fewer elements, only this
            ' getter throws.
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserProfileDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This class expects two slots: a Boolean at index 0 and a String at index 1. Unlike
    ''' UserDeleteCompletedEventArgs, it also reads an ErrorMessage slot.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Example: {False, "text"} gives Result False and ErrorMessage "text".
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Here ErrorMessage reads slot 1, not slot 2 as in the create and update classes.
            ' Copying a getter between these classes without adjusting the index would read the
            ' wrong value.
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityFindCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, for a csDtoUserRemoteSecItem.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserRemoteSecItem
        Get
            Me.RaiseExceptionIfNecessary
            ' A slot holding an object of an unrelated type fails here with InvalidCastException,
            ' not at construction.
            Return CType(Me.results(0),csDtoUserRemoteSecItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, for a csDtoUserRemoteSecList.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserRemoteSecList
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing in slot 0 gives Nothing, so an empty list and a missing list differ only if
            ' the reply distinguishes them.
            Return CType(Me.results(0),csDtoUserRemoteSecList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityCreateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This class expects three slots: a Boolean, then a csDtoUserRemoteSecItem, then a String.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Each getter in this class repeats the same guard, so the first read that touches a
            ' failed call is the one that throws.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property UserRemoteSecItem() As csDtoUserRemoteSecItem
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the item in slot 1 by reference, without converting it to any other form.
            Return CType(Me.results(1),csDtoUserRemoteSecItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' Example: {True, item, "text"} gives ErrorMessage "text". If cancelled is True, this
            ' throws instead.
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityUpdateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' The slot layout matches UserRemoteSecurityCreateCompletedEventArgs: a Boolean, then an item,
    ''' then a String.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot gives False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property UserRemoteSecItem() As csDtoUserRemoteSecItem
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot gives Nothing, so check for it even after a True Result.
            Return CType(Me.results(1),csDtoUserRemoteSecItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' The read of slot 2 happens only after the guard. An exception from the call is never
            ' masked by an indexing error.
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, as a Boolean.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' There is no ErrorMessage slot here. All a handler gets beyond this Boolean is the
            ' base Error and Cancelled values.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityGroupFindCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, for a csDtoUserRemoteSecGroupItem.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserRemoteSecGroupItem
        Get
            Me.RaiseExceptionIfNecessary
            ' This returns the object currently in slot 0 by reference on each read.
            Return CType(Me.results(0),csDtoUserRemoteSecGroupItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityGroupListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, for a csDtoUserRemoteSecGroupList.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoUserRemoteSecGroupList
        Get
            Me.RaiseExceptionIfNecessary
            ' Reading is repeatable. Each access re-runs the guard and returns the same slot 0
            ' reference.
            Return CType(Me.results(0),csDtoUserRemoteSecGroupList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityGroupCreateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This class expects three slots: a Boolean, then a csDtoUserRemoteSecGroupItem, then a
    ''' String.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Example: {False, Nothing, "text"} gives Result False, UserRemoteSecGroupItem Nothing
            ' and ErrorMessage "text".
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property UserRemoteSecGroupItem() As csDtoUserRemoteSecGroupItem
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),csDtoUserRemoteSecGroupItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' The String at slot 2 is returned unchanged, and Nothing stays Nothing.
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityGroupUpdateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' The slot layout matches the group create class, with the same three indices.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property UserRemoteSecGroupItem() As csDtoUserRemoteSecGroupItem
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 1 must hold a csDtoUserRemoteSecGroupItem or Nothing. Any other type throws
            ' InvalidCastException.
            Return CType(Me.results(1),csDtoUserRemoteSecGroupItem)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UserRemoteSecurityGroupDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, as a Boolean.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot and an explicit False both read as False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SecurityViewFindByCodeCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, for a csDtoSecurityViewItem.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoSecurityViewItem
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot gives Nothing.
            Return CType(Me.results(0),csDtoSecurityViewItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SecurityViewFindByBitPositionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This has the same single-slot layout and result type as
    ''' SecurityViewFindByCodeCompletedEventArgs. The two classes differ only in name.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoSecurityViewItem
        Get
            Me.RaiseExceptionIfNecessary
            ' The guard runs first, so a cancelled call throws InvalidOperationException here
            ' before the cast.
            Return CType(Me.results(0),csDtoSecurityViewItem)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SecurityViewListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, for a csDtoSecurityViewList.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoSecurityViewList
        Get
            Me.RaiseExceptionIfNecessary
            ' The list object is returned by reference from slot 0, and the same instance comes
            ' back on every read.
            Return CType(Me.results(0),csDtoSecurityViewList)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SecurityViewDeleteByCodeCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Only slot 0 is read here, as a Boolean.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' An empty slot converts to False here.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

'''<remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SecurityViewDeleteByBitPositionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' This has the same single Boolean slot as SecurityViewDeleteByCodeCompletedEventArgs.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' Example: {True} gives True. An empty array passes the guard and then throws
            ' IndexOutOfRangeException here.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class
