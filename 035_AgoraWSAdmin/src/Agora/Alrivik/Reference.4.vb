Namespace Agora.Alrivik

    ''' <summary>
    ''' Wraps the completion of the LanguageTransMes call: Result is slot 0 and LanguageKey is slot
    ''' 1. DebuggerStepThrough makes the debugger step over these members. DesignerCategory("code")
    ''' makes Visual Studio open the file in the code editor rather than a designer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageTransMesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Slot 0 holds the call's return value, and later slots hold the other values passed back
        ''' with it. Each property reads one fixed slot, so the slot numbers must stay in step with
        ''' the order in which the proxy fills this array.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly can build these wrappers. The exception, cancelled
        ''' and userState arguments go straight to AsyncCompletedEventArgs, which exposes them as
        ''' Error, Cancelled and UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' The array is kept by reference, not copied, so any change made to it after
            ' construction shows through these properties.
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' RaiseExceptionIfNecessary runs before the array is read. A failed call then
                ' throws a TargetInvocationException carrying the service error as InnerException,
                ' and a cancelled call throws InvalidOperationException, instead of handing back
                ' whatever the slot holds or failing on the index or cast. It runs on every read,
                ' so each property access on a failed or cancelled call throws again. Callers that
                ' catch it should inspect InnerException for the real cause.
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot comes back as Nothing, so callers must handle a missing string
                ' without an exception.
                Return CType(Me.results(0),String)
            End Get
        End Property

        Public ReadOnly Property LanguageKey() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' LanguageKey is read from slot 1. If the array holds fewer than two elements,
                ' this read throws IndexOutOfRangeException even when the call succeeded.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-slot wrapper: the language list is slot 0.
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
                Return CType(Me.results(0),csDtoLanguageList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-slot wrapper: the LS_LANGUAGE value is slot 0.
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

    ''' <summary>
    ''' Single-slot wrapper: the description string is slot 0. A Nothing slot yields Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DinctionaryFindDescriptionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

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
    ''' The Boolean is slot 0 and the dictionary item passed back with it is slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DictionaryUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Converting an Object slot to Boolean turns Nothing into False. An empty slot and
                ' a returned False therefore look the same to the caller.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property pDictionaryItem() As csDtoDictionaryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Reference-type slots pass Nothing through unchanged. A slot holding any other
                ' type throws InvalidCastException here, not in the proxy.
                Return CType(Me.results(1),csDtoDictionaryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Only the Boolean in slot 0 is exposed. A Nothing slot reads as False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DictionaryDeleteCompletedEventArgs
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
    ''' Single-slot wrapper: the hierarchy item is slot 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeHierarchyFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoTreeHierarchyItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoTreeHierarchyItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Layout shared with TreeHierarchyFindChildren: the list is slot 0, Category is slot 1 and
    ''' ParentID is slot 2. The two Integer slots read as 0 when empty.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeHierarchyFindSiblingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoTreeHierarchyList)
            End Get
        End Property

        Public ReadOnly Property Category() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Converting an Object slot to Integer turns Nothing into 0. A Category or
                ' ParentID of 0 cannot be told apart from an empty slot; the same holds for
                ' ParentID in slot 2.
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property ParentID() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same three-slot layout as TreeHierarchyFindSiblings. A change to one slot order applies to
    ''' both classes only if both are edited.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeHierarchyFindChildrenCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoTreeHierarchyList)
            End Get
        End Property

        Public ReadOnly Property Category() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property

        Public ReadOnly Property ParentID() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Delete, Add and Update share one layout: the Boolean is slot 0 and the hierarchy list is
    ''' slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeHierarchyDeleteCompletedEventArgs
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

        Public ReadOnly Property List() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoTreeHierarchyList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Only the Boolean in slot 0 is exposed. Unlike TreeHierarchyDelete, no list comes back here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeHierarchyDeleteAllCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeHierarchyAddCompletedEventArgs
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

        Public ReadOnly Property List() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoTreeHierarchyList)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeHierarchyUpdateCompletedEventArgs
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

        Public ReadOnly Property List() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoTreeHierarchyList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' QueryExecute, QueryExecuteSQL and QueryExecuteTemplate share one layout: the feedback list
    ''' is slot 0 and the record set is slot 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryExecuteCompletedEventArgs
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

        Public ReadOnly Property pRecordSet() As csDtoRecordSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-slot wrapper: the list of record sets is slot 0. The SQL list is exposed only by
    ''' QueryExecuteSQLBatch.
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

        Public ReadOnly Property Result() As csDtoRecordSetList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoRecordSetList)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryExecuteSQLCompletedEventArgs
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

        Public ReadOnly Property pRecordSet() As csDtoRecordSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The record-set list is slot 0 and the SQL list is slot 1.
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

        Public ReadOnly Property QuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQuerySqlList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The grouping list is slot 0 and the query SQL list is slot 1.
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

        Public ReadOnly Property pQuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQuerySqlList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This is the QueryExecute layout plus PageWasReady in slot 2. An empty slot reads as False,
    ''' the same as a page that was not ready.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryPageGetCompletedEventArgs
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

        Public ReadOnly Property pRecordSet() As csDtoRecordSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property

        Public ReadOnly Property PageWasReady() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-slot wrapper: only the feedback list in slot 0 is exposed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryPageHandleCloseCompletedEventArgs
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
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryExecuteTemplateCompletedEventArgs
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

        Public ReadOnly Property pRecordSet() As csDtoRecordSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The feedback list is slot 0 and the query item is slot 1. QueryValidateAndClean and
    ''' QueryConvertSQLToQuery use the same layout.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryTemplateLoadCompletedEventArgs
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
    ''' Single-slot wrapper: only the feedback list in slot 0 is exposed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryValidateCompletedEventArgs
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
    End Class

    ''' <summary>
    ''' The feedback list is slot 0 and the query item is slot 1. The property name differs only in
    ''' case from Query elsewhere, which Visual Basic treats as the same identifier.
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

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-slot wrapper: only the feedback list in slot 0 is exposed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryValidateSQLCompletedEventArgs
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
    End Class

    ''' <summary>
    ''' The feedback list is slot 0, the query item is slot 1 and the SQL text is slot 2.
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

        Public ReadOnly Property SQLstatement() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The feedback list is slot 0 and the converted query item is slot 1.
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
    ''' The feedback list is slot 0, the SQL list is slot 1 and the query list is slot 2. These are
    ''' list objects, unlike the plain arrays in the NoValidation batch wrapper.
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

        Public ReadOnly Property pQueryList() As csDtoQueryList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),csDtoQueryList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The layout differs from QueryConvertQueryToSQL. Here the SQL text is slot 1 and the query
    ''' item is slot 2, while there the item is slot 1 and the text is slot 2. Copying slot numbers
    ''' between the two classes swaps the values, and the cast to csDtoQueryItem then throws
    ''' InvalidCastException on a string.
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
    ''' The feedback list is slot 0, the SQL strings are slot 1 and the query items are slot 2, the
    ''' last two as plain arrays.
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

        Public ReadOnly Property sql() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' Both sql and query are plain arrays, not list objects. Each cast succeeds only
                ' if the slot holds Nothing or an array of exactly that element type. An Object
                ' array that merely contains strings or items throws InvalidCastException. Nothing
                ' in this class checks that the two arrays have the same length or line up element
                ' by element.
                Return CType(Me.results(1),String())
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem()
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(2),csDtoQueryItem())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The Stubs lookup wrappers each expose one list in slot 0: dynamic, fixed, period or date.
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

        Public ReadOnly Property Result() As csDtoLookupDateList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoLookupDateList)
            End Get
        End Property
    End Class

End Namespace
