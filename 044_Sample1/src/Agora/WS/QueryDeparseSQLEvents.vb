Imports System

Namespace Sample1.Agora.WS

    ''' <summary>
    ''' Handlers receive the sender and the event args that carry the finished call's outputs.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>
    Public Delegate Sub QueryDeparseSQLCompletedEventHandler(ByVal sender As Object, ByVal e As QueryDeparseSQLCompletedEventArgs)

    ''' <summary>
    ''' Holds the outputs of a completed asynchronous DeparseSQL call in a positional object array,
    ''' with the feedback list in slot 0 and the query item in slot 1.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerStepThroughAttribute(),
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),
     Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class QueryDeparseSQLCompletedEventArgs
        Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Each getter casts its own slot, so an object of the wrong type in a slot throws
        ''' InvalidCastException on read.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Only code in the same assembly can construct this. The base class keeps the error, the
        ''' cancel flag and the user state, which RaiseExceptionIfNecessary checks.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                ' Throws if the call failed or was cancelled, so check Error and Cancelled before
                ' reading this property.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property Query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                ' Applies the same failure check as Result, then reads the query item from slot 1.
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")>
    Public Delegate Sub QueryDeparseSQLBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryDeparseSQLBatchCompletedEventArgs)

    ''' <summary>
    ''' This is the batch counterpart and has three result slots instead of two.
    ''' </summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),
     Global.System.Diagnostics.DebuggerStepThroughAttribute(),
     Global.System.ComponentModel.DesignerCategoryAttribute("code")>
    Public Class QueryDeparseSQLBatchCompletedEventArgs
        Inherits Global.System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Slot 0 holds the feedback list, slot 1 the SQL list and slot 2 the query list.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        ''' <summary>
        ''' Applies the same failure check, then reads the SQL list from slot 1.
        ''' </summary>
        Public ReadOnly Property pQuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQuerySqlList)
            End Get
        End Property

        Public ReadOnly Property pQueryList() As csDtoQueryList
            Get
                ' Like the other getters, this throws on failure or cancellation before reading
                ' the array.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(2), csDtoQueryList)
            End Get
        End Property
    End Class
End Namespace
