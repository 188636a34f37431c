' Defines the argument objects handed to completion handlers of asynchronous web-service calls,
' one class per operation, all built on AsyncCompletedEventArgs. Each class keeps the raw Object
' array it is constructed with and exposes typed read-only properties that cast fixed slots of
' that array. Slot 0 always feeds Result, and any further properties read slots 1 and 2 by
' position, so whoever fills the array must keep that order. Every property getter first calls
' RaiseExceptionIfNecessary, so a failed or cancelled call surfaces as an exception on first
' access instead of returning stale or empty data.
Namespace Agora.Alrivik

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these trivial members, and DesignerCategory
    ''' "code" opens the class in the code editor rather than a visual designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageTransMesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the values returned by the call, indexed by position; this class only reads it and
        ''' never resizes or replaces it after construction.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend limits construction to code in the same assembly. The array reference is stored
        ''' as is, not copied, so later changes to it by the caller show through the properties.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the error, cancel flag and caller token that Error, Cancelled
            ' and UserState report and that RaiseExceptionIfNecessary inspects.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Works only after a successful completion; on error or cancel the getter throws before
        ''' touching the array.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                ' If Error is set this throws a TargetInvocationException wrapping it; otherwise,
                ' if Cancelled is true, it throws InvalidOperationException. Skipping it would let
                ' a handler read an array that may be Nothing or incomplete.
                Me.RaiseExceptionIfNecessary
                ' CType on an Object slot returns Nothing when the slot is Nothing and throws
                ' InvalidCastException when the slot holds a non-String. A missing slot throws
                ' IndexOutOfRangeException, and a Nothing array throws NullReferenceException.
                Return CType(Me.results(0),String)
            End Get
        End Property

        ''' <summary>
        ''' Reads slot 1, so the array must hold at least two entries; with a one-entry array Result
        ''' works but this getter throws IndexOutOfRangeException.
        ''' </summary>
        Public ReadOnly Property LanguageKey() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class















    ''' <summary>
    ''' Single-value variant: only slot 0 is read, so extra entries in the array are ignored.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryExecuteBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Cast to csDtoRecordSetList succeeds for that type or any subclass, and yields Nothing
        ''' for an empty slot.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoRecordSetList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoRecordSetList)
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Two-value variant: slot 0 carries the record sets and slot 1 the csDtoQuerySqlList that came
    ''' back with them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryExecuteSQLBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoRecordSetList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoRecordSetList)
            End Get
        End Property

        ''' <summary>
        ''' Shares the slot-1 convention with the other two-value classes; swapping the order in the
        ''' array would make each cast throw InvalidCastException.
        ''' </summary>
        Public ReadOnly Property QuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQuerySqlList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape as the batch class above, but slot 0 is cast to the grouping list type instead of
    ''' record sets.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryLookupSQLGroupingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryLookupSQLGroupingList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryLookupSQLGroupingList)
            End Get
        End Property

        ''' <summary>
        ''' Reads slot 1 as a csDtoQuerySqlList; calling it repeatedly returns the same stored
        ''' object, not a fresh copy.
        ''' </summary>
        Public ReadOnly Property pQuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQuerySqlList)
            End Get
        End Property
    End Class






    ''' <summary>
    ''' Two-value variant pairing feedback in slot 0 with a csDtoQueryItem in slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryValidateAndCleanCompletedEventArgs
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
        ''' The lowercase property name does not affect binding; handlers reference it exactly as
        ''' declared.
        ''' </summary>
        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class


    ''' <summary>
    ''' Three-value variant: feedback at slot 0, query item at slot 1, SQL text at slot 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryConvertQueryToSQLCompletedEventArgs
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

        Public ReadOnly Property pQueryItem() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property

        ''' <summary>
        ''' Needs a three-entry array. For example, with a two-entry array Result and pQueryItem
        ''' both succeed, but this getter throws IndexOutOfRangeException when it reads index 2.
        ''' </summary>
        Public ReadOnly Property SQLstatement() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Two-value variant mirroring QueryValidateAndClean: feedback in slot 0, query item in slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryConvertSQLToQueryCompletedEventArgs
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

        Public ReadOnly Property Query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Three-value batch variant: feedback at slot 0, the SQL list at slot 1, the converted query
    ''' list at slot 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryConvertSQLToQueryBatchCompletedEventArgs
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

        Public ReadOnly Property pQuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQuerySqlList)
            End Get
        End Property

        ''' <summary>
        ''' Reads the last slot, index 2; each getter checks errors on its own, so a handler may
        ''' read this without reading Result first.
        ''' </summary>
        Public ReadOnly Property pQueryList() As csDtoQueryList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),csDtoQueryList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Three-value variant where slot 1 is plain SQL text and slot 2 a single query item, the
    ''' reverse position order of QueryConvertQueryToSQL.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryConvertSQLToQueryNoValidationCompletedEventArgs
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
        ''' Position matters more than the name: a String at slot 2 and a query item at slot 1 would
        ''' make both this and query throw InvalidCastException.
        ''' </summary>
        Public ReadOnly Property sql() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Batch counterpart of the class above; slots 1 and 2 hold arrays instead of single values.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryConvertSQLToQueryNoValidationBatchCompletedEventArgs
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
        ''' The cast needs the slot's runtime type to be String(); an Object() that merely contains
        ''' strings throws InvalidCastException, because arrays convert only along their element
        ''' type's hierarchy.
        ''' </summary>
        Public ReadOnly Property sql() As String()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String())
            End Get
        End Property

        ''' <summary>
        ''' Same array rule as sql: the slot must be a csDtoQueryItem() or an array of a subclass
        ''' element type.
        ''' </summary>
        Public ReadOnly Property query() As csDtoQueryItem()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),csDtoQueryItem())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-value lookup variant; the following three classes share this exact shape and differ
    ''' only in the list type cast from slot 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class StubsQueryLookupDynamicListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoLookupDynamicList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoLookupDynamicList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Slot 0 is cast to csDtoLookupFixedList; nothing else in the array is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class StubsQueryLookupFixedListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoLookupFixedList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoLookupFixedList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Slot 0 is cast to csDtoLookupPeriodList; nothing else in the array is read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class StubsQueryLookupPeriodListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoLookupPeriodList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoLookupPeriodList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Last lookup variant, cast to csDtoLookupDateList; like every class here it exposes nothing
    ''' until the call completes without error or cancel.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class StubsQueryLookupDateListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Result is read-only and recomputed on each access by the same check-then-cast, so it
        ''' always reflects the current contents of slot 0.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoLookupDateList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoLookupDateList)
            End Get
        End Property
    End Class

End Namespace
