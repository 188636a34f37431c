Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
    ''' <summary>
    ''' Holds the outcome of one asynchronous translation call: Result reads slot 0 and LanguageKey
    ''' reads slot 1. Every class below follows the same pattern, so these rules apply to all of
    ''' them. DebuggerStepThrough makes the debugger step over these members, so a throw from a
    ''' getter shows up at the caller's line. DesignerCategory("code") makes Visual Studio open the
    ''' file in the code editor instead of a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageTransMesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Index 0 holds the operation's return value. Later indexes hold values the service hands
        ''' back by reference, in the order the operation lists them, which is the usual ASMX client
        ''' layout. If a property reads the wrong index, fields of the same type are swapped
        ''' silently; a cast error appears only when the types differ.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The array is kept as passed in, so it is shared with whoever built it. Because the
        ''' constructor is Friend, only this assembly can create instances; callers only read them.
        ''' The exception and cancelled arguments go to the base class, and they decide whether the
        ''' getters below can reach the array at all.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' This must run before any indexing. After a failed call it throws a
                ' TargetInvocationException that wraps the stored error. After a cancelled call it
                ' throws InvalidOperationException. Either way, a failed or cancelled call never
                ' reaches the array access below.
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot comes back as Nothing. CType to String uses Visual Basic's string
                ' conversion, so a primitive value would arrive as its text, and other types throw
                ' InvalidCastException.
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        Public ReadOnly Property LanguageKey() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1. If the array holds only one element, this throws
                ' IndexOutOfRangeException even though the call itself succeeded.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holder for the language list call, with one slot exposed through Result.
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
                ' A Nothing slot returns Nothing. A slot of any other type throws
                ' InvalidCastException here, not at construction.
                Return CType(Me.results(0),csDtoLanguageList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holder with one slot that returns a single LS_LANGUAGE record.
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
                Return CType(Me.results(0),LS_LANGUAGE)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holder with one slot for the dictionary list.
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
                Return CType(Me.results(0),csDtoDictionaryList)
            End Get
        End Property
    End Class
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
End Namespace
