' Defines the completion results for asynchronous calls on the Agora.Admin client, one
' AsyncCompletedEventArgs subclass per operation. Each instance receives an Object array of
' returned values, plus any exception, a cancelled flag and the caller's state token. Each typed
' property first lets the base class throw if the call failed or was cancelled, then casts one
' fixed position of that array to the declared type. Position 0 holds the main Result. Positions 1
' and 2, where present, hold further values such as an updated item or an ErrorMessage. Readers
' must go through these properties, because the array itself is private.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Agora.Admin
    
    ''' <summary>
    ''' VersionBuild completion arguments: one String value at position 0. DebuggerStepThrough makes
    ''' the debugger step over these members, and DesignerCategory("code") opens the class in the
    ''' code view rather than a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VersionBuildCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the values of the finished call. Every typed property reads a fixed index of this
        ''' array, so the index order is the only contract between the code that fills it and the
        ''' properties that read it.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The constructor is Friend, so only code in the same assembly can create these arguments.
        ''' Nothing here checks the array's length or contents; a short array only fails later, with
        ''' IndexOutOfRangeException, when a property reads a missing index.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps exception, cancelled and userState, exposing them as Error,
            ' Cancelled and UserState, and uses them in RaiseExceptionIfNecessary.
            MyBase.New(exception, cancelled, userState)
            ' Arrays are reference types, so this shares the caller's array rather than copying
            ' it; changes the caller makes afterwards are visible through Result.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' If Error is set, this throws TargetInvocationException with Error as the inner
                ' exception. Otherwise, if Cancelled is true, it throws InvalidOperationException.
                ' The check runs on every read, because nothing is cached, so a failed call never
                ' yields a value.
                Me.RaiseExceptionIfNecessary
                ' When position 0 is Nothing, this returns Nothing. Otherwise the VB String
                ' conversion is applied, so a boxed non-String value is converted rather than
                ' rejected.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class VersionFentenoBaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' VersionFentenoBase arguments use the same layout as VersionBuild: one String at position
        ''' 0, with no further values.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only this assembly can construct the arguments. The array is stored as given, without
        ''' checks.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' A failed or cancelled call throws here instead of returning a String, so a
                ' handler that reads Result without checking Error first must be ready to catch.
                Me.RaiseExceptionIfNecessary
                ' Nothing at position 0 comes back as Nothing, not as an empty string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' HelloWorld arguments carry a single String reply at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor contract as the other classes: Friend access and an unvalidated array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws on Error first, then on Cancelled. UserState stays readable through the
                ' base class even when this throws.
                Me.RaiseExceptionIfNecessary
                ' Reads only position 0; any extra elements in the array are ignored.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AdminSessionReportGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' AdminSessionReportGet arguments return one csDtoAdminReportList at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Keeps the array reference so that Result can read it later, on the thread where the
        ''' completion handler runs.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoAdminReportList
            Get
                ' Guards the read so that a failed report request surfaces as an exception and is
                ' never mistaken for a null list.
                Me.RaiseExceptionIfNecessary
                ' This is a reference-type cast: Nothing passes through as Nothing, and an object
                ' of any other class throws InvalidCastException.
                Return CType(Me.results(0),csDtoAdminReportList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AdminTuneSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' AdminTuneSet arguments hold two values: a Boolean at position 0 and a csSessionControl
        ''' at position 1.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array must have at least two elements, or reading pSessionControl throws
        ''' IndexOutOfRangeException.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Each of the two properties repeats this guard, so either one throws for a failed
                ' call, whichever is read first.
                Me.RaiseExceptionIfNecessary
                ' A Boolean cast of Nothing gives False in VB, so a missing value reads the same
                ' as an explicit False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pSessionControl() As csSessionControl
            Get
                ' For a successful call, this returns the second array element. For example, with
                ' results {True, ctl}, Result is True and this property returns ctl.
                Me.RaiseExceptionIfNecessary
                ' Reads position 1. A non-csSessionControl object there throws
                ' InvalidCastException.
                Return CType(Me.results(1),csSessionControl)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AdminWorkersMaxGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' AdminWorkersMaxGet arguments carry one Integer at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same Friend constructor; the array is stored by reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws before any numeric value is produced, so a failure is never reported as
                ' 0.
                Me.RaiseExceptionIfNecessary
                ' Converts with VB rules: a boxed 8 gives 8, but Nothing gives 0, so a missing
                ' value cannot be told apart from a real zero.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ServiceStartedAtCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' ServiceStartedAt arguments carry one Date at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the values without validation, like every constructor in this namespace.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Date
            Get
                ' A cancelled call throws InvalidOperationException here instead of returning a
                ' date.
                Me.RaiseExceptionIfNecessary
                ' If position 0 is Nothing, the cast yields Date's default of 1/1/0001 at
                ' midnight, not an error.
                Return CType(Me.results(0),Date)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ProductListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' ProductListGet arguments return one csDtoProductList at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only this assembly can build these arguments.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoProductList
            Get
                ' Error wins over Cancelled when both are set: the TargetInvocationException is
                ' thrown first.
                Me.RaiseExceptionIfNecessary
                ' Nothing is passed through unchanged, so the handler must check for an absent
                ' list itself.
                Return CType(Me.results(0),csDtoProductList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserListGet arguments return one csDtoUserAdminList at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Keeps the caller's array, not a copy.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserAdminList
            Get
                ' The guard runs on every access; reading Result twice after a failure throws
                ' twice.
                Me.RaiseExceptionIfNecessary
                ' Reference cast: Nothing stays Nothing, and another class raises
                ' InvalidCastException.
                Return CType(Me.results(0),csDtoUserAdminList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserFindMappingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserFindMapping arguments return one csDtoUserAdminProductMapping at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor contract: Friend access and the array stored unchecked.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserAdminProductMapping
            Get
                ' Turns a failed lookup into an exception instead of returning a value.
                Me.RaiseExceptionIfNecessary
                ' A lookup that produced no mapping shows up here as Nothing.
                Return CType(Me.results(0),csDtoUserAdminProductMapping)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserFind arguments return one csDtoUserAdminItem at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Shares the array reference passed in.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserAdminItem
            Get
                ' Throws TargetInvocationException wrapping Error when the call failed.
                Me.RaiseExceptionIfNecessary
                ' Returns Nothing when position 0 is Nothing; callers must handle that case.
                Return CType(Me.results(0),csDtoUserAdminItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserPasswordChangeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserPasswordChange arguments hold a Boolean at position 0 and an ErrorMessage String at
        ''' position 1.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array needs two elements for ErrorMessage to be readable.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' The guard applies before the flag is read, so a transport-level failure throws
                ' here and is never returned as False.
                Me.RaiseExceptionIfNecessary
                ' Nothing converts to False, just as an explicit False does.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' ErrorMessage is a value returned by the call itself, separate from the base
                ' class's Error exception, and it is still guarded by the same check.
                Me.RaiseExceptionIfNecessary
                ' Reads position 1. For example, results {False, msg} gives Result False and
                ' ErrorMessage msg.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserCreateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserCreate arguments hold three values in order: Boolean Result, csDtoUserAdminItem
        ''' pUserAdminItem, String ErrorMessage.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array must have at least three elements, or reading ErrorMessage fails with
        ''' IndexOutOfRangeException.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' All three properties share this guard; none of them returns data from a failed
                ' or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Position 0; Nothing gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pUserAdminItem() As csDtoUserAdminItem
            Get
                ' The item comes from position 1, alongside the flag at position 0.
                Me.RaiseExceptionIfNecessary
                ' Reference cast of position 1; Nothing passes through.
                Return CType(Me.results(1),csDtoUserAdminItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' For example, results {False, Nothing, msg} gives Result False, pUserAdminItem
                ' Nothing and ErrorMessage msg.
                Me.RaiseExceptionIfNecessary
                ' Position 2 is the last value read by this class.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserUpdate arguments use the same three-slot layout as UserCreate: flag, item, message.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array by reference without checking its length.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A failed call throws here and in each of the other two properties.
                Me.RaiseExceptionIfNecessary
                ' Position 0, read as a Boolean; Nothing gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pUserAdminItem() As csDtoUserAdminItem
            Get
                ' Returns the item at position 1 only after the call is known to have succeeded.
                Me.RaiseExceptionIfNecessary
                ' A value at position 1 that is not a csDtoUserAdminItem throws
                ' InvalidCastException.
                Return CType(Me.results(1),csDtoUserAdminItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Guarded the same way as Result.
                Me.RaiseExceptionIfNecessary
                ' Position 2, read as a String; Nothing stays Nothing.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserDelete arguments carry only a Boolean at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same Friend constructor as the other classes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws for a failed or cancelled delete, so False here means the call finished
                ' and returned False, or returned nothing at all.
                Me.RaiseExceptionIfNecessary
                ' Position 0 converted to Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserAllocationListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserAllocationListGet arguments return a String array at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Keeps the outer array by reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String()
            Get
                ' The guard runs before the inner array is handed out.
                Me.RaiseExceptionIfNecessary
                ' The returned array is the same object stored in the results, so changes the
                ' caller makes to it change what later reads return; Nothing stays Nothing.
                Return CType(Me.results(0),String())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserAllocationListSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserAllocationListSet arguments hold a Boolean at position 0 and a String array UserList
        ''' at position 1.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' A two-element array is required for UserList to be readable.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Guards the flag read.
                Me.RaiseExceptionIfNecessary
                ' Position 0; Nothing gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property UserList() As String()
            Get
                ' Guards the list read separately, so reading only UserList still throws after a
                ' failure.
                Me.RaiseExceptionIfNecessary
                ' Position 1, cast to String(); an array of another element type throws
                ' InvalidCastException.
                Return CType(Me.results(1),String())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserAllocationAdjustCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserAllocationAdjust arguments carry one Boolean at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array as given.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Error is checked before Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Position 0 read as a Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserProfileListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserProfileListGet arguments return one csDtoUserProfileList at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor; the array is not copied.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserProfileList
            Get
                ' Throws instead of returning a list when the call failed.
                Me.RaiseExceptionIfNecessary
                ' Nothing at position 0 is returned as Nothing.
                Return CType(Me.results(0),csDtoUserProfileList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserProfileFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserProfileFind arguments return one csDtoUserProfileItem at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same unvalidated constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserProfileItem
            Get
                ' Guard before the read.
                Me.RaiseExceptionIfNecessary
                ' Reference cast; a missing profile shows up as Nothing.
                Return CType(Me.results(0),csDtoUserProfileItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserProfileCreateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserProfileCreate arguments hold three values: flag, csDtoUserProfileItem, ErrorMessage.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Needs a three-element array.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Shared guard for all three properties.
                Me.RaiseExceptionIfNecessary
                ' Position 0; Nothing gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pUserProfileItem() As csDtoUserProfileItem
            Get
                ' The profile item comes from position 1.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through; another class throws InvalidCastException.
                Return CType(Me.results(1),csDtoUserProfileItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Guarded like the other two properties.
                Me.RaiseExceptionIfNecessary
                ' Position 2 holds the message String.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserProfileUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserProfileUpdate arguments use the same flag, item and message layout as
        ''' UserProfileCreate.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on Error or Cancelled before reading.
                Me.RaiseExceptionIfNecessary
                ' Position 0 converted to Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pUserProfileItem() As csDtoUserProfileItem
            Get
                ' Guard for the item read.
                Me.RaiseExceptionIfNecessary
                ' Position 1 as csDtoUserProfileItem.
                Return CType(Me.results(1),csDtoUserProfileItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Guard for the message read.
                Me.RaiseExceptionIfNecessary
                ' Position 2 as String.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserProfileDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserProfileDelete arguments have two slots: a Boolean at 0 and ErrorMessage at 1, with
        ''' no item slot, unlike Create and Update.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Needs at least two elements.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Guard before the flag.
                Me.RaiseExceptionIfNecessary
                ' Position 0; Nothing gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Guard before the message.
                Me.RaiseExceptionIfNecessary
                ' The message sits at position 1 here, not at position 2 as in UserProfileCreate.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityFind arguments return one csDtoUserRemoteSecItem at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserRemoteSecItem
            Get
                ' Throws for a failed or cancelled find.
                Me.RaiseExceptionIfNecessary
                ' Reference cast; Nothing passes through.
                Return CType(Me.results(0),csDtoUserRemoteSecItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityListGet arguments return one csDtoUserRemoteSecList at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Array stored by reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserRemoteSecList
            Get
                ' Guard before reading the list.
                Me.RaiseExceptionIfNecessary
                ' Nothing is returned as Nothing.
                Return CType(Me.results(0),csDtoUserRemoteSecList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityCreateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityCreate arguments hold three values: flag, UserRemoteSecItem,
        ''' ErrorMessage.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Needs three elements.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Shared guard.
                Me.RaiseExceptionIfNecessary
                ' Position 0 as Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property UserRemoteSecItem() As csDtoUserRemoteSecItem
            Get
                ' The item at position 1.
                Me.RaiseExceptionIfNecessary
                ' Mismatched type throws InvalidCastException.
                Return CType(Me.results(1),csDtoUserRemoteSecItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Guard for the message.
                Me.RaiseExceptionIfNecessary
                ' Position 2 as String.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityUpdate arguments use the same three-slot layout as
        ''' UserRemoteSecurityCreate.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array unchecked.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Guard before the flag.
                Me.RaiseExceptionIfNecessary
                ' Position 0; Nothing gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property UserRemoteSecItem() As csDtoUserRemoteSecItem
            Get
                ' Guard before the item.
                Me.RaiseExceptionIfNecessary
                ' Position 1 as csDtoUserRemoteSecItem.
                Return CType(Me.results(1),csDtoUserRemoteSecItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Guard before the message.
                Me.RaiseExceptionIfNecessary
                ' Position 2 as String.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityDelete arguments carry one Boolean at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same constructor contract.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on failure or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Position 0 read as a Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityGroupFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityGroupFind arguments return one csDtoUserRemoteSecGroupItem at position
        ''' 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor; the array is not copied.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserRemoteSecGroupItem
            Get
                ' Guard before the read.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through unchanged.
                Return CType(Me.results(0),csDtoUserRemoteSecGroupItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityGroupListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityGroupListGet arguments return one csDtoUserRemoteSecGroupList at
        ''' position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoUserRemoteSecGroupList
            Get
                ' Throws instead of returning a list after a failure.
                Me.RaiseExceptionIfNecessary
                ' Reference cast of position 0.
                Return CType(Me.results(0),csDtoUserRemoteSecGroupList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityGroupCreateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityGroupCreate arguments hold three values: flag, UserRemoteSecGroupItem,
        ''' ErrorMessage.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Needs three elements.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Shared guard for the three properties.
                Me.RaiseExceptionIfNecessary
                ' Position 0; Nothing gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property UserRemoteSecGroupItem() As csDtoUserRemoteSecGroupItem
            Get
                ' The group item at position 1.
                Me.RaiseExceptionIfNecessary
                ' Mismatched type throws InvalidCastException.
                Return CType(Me.results(1),csDtoUserRemoteSecGroupItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Guard before the message.
                Me.RaiseExceptionIfNecessary
                ' Position 2 as String.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityGroupUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityGroupUpdate arguments use the same layout as
        ''' UserRemoteSecurityGroupCreate.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the array unchecked.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Guard before the flag.
                Me.RaiseExceptionIfNecessary
                ' Position 0 as Boolean.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property UserRemoteSecGroupItem() As csDtoUserRemoteSecGroupItem
            Get
                ' Guard before the item.
                Me.RaiseExceptionIfNecessary
                ' Position 1 as csDtoUserRemoteSecGroupItem.
                Return CType(Me.results(1),csDtoUserRemoteSecGroupItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' Guard before the message.
                Me.RaiseExceptionIfNecessary
                ' Position 2 as String.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UserRemoteSecurityGroupDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' UserRemoteSecurityGroupDelete arguments carry one Boolean at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Same Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Throws on Error or Cancelled.
                Me.RaiseExceptionIfNecessary
                ' Position 0; Nothing gives False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SecurityViewFindByCodeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' SecurityViewFindByCode arguments return one csDtoSecurityViewItem at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Array stored by reference.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoSecurityViewItem
            Get
                ' Guard before the read.
                Me.RaiseExceptionIfNecessary
                ' Nothing passes through as Nothing.
                Return CType(Me.results(0),csDtoSecurityViewItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SecurityViewFindByBitPositionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' SecurityViewFindByBitPosition arguments return the same item type as
        ''' SecurityViewFindByCode, also at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor without checks.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoSecurityViewItem
            Get
                ' Throws for a failed or cancelled lookup.
                Me.RaiseExceptionIfNecessary
                ' Reference cast of position 0.
                Return CType(Me.results(0),csDtoSecurityViewItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SecurityViewListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' SecurityViewListGet arguments return one csDtoSecurityViewList at position 0.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Stores the caller's array as given.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoSecurityViewList
            Get
                ' Guard before the final read.
                Me.RaiseExceptionIfNecessary
                ' Nothing at position 0 is returned as Nothing; an object of another class throws
                ' InvalidCastException.
                Return CType(Me.results(0),csDtoSecurityViewList)
            End Get
        End Property
    End Class
    
End Namespace
