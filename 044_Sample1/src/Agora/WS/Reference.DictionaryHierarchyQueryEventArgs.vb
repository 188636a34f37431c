' Hands the outcome of asynchronous web service calls to the handlers of their completion events,
' with one event-args type per operation. Each type gets an object array of reply values plus the
' error, cancellation flag and caller state. It passes the last three to AsyncCompletedEventArgs
' and keeps the array. Every typed property first calls RaiseExceptionIfNecessary, so a failed or
' cancelled call throws instead of yielding values. The property then casts one fixed slot: slot 0
' for Result, and slots 1 and 2 for any further values. Those slot indexes must match the order in
' which whoever calls the Friend constructor filled the array; nothing here checks it.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Sample1.Agora.WS
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class DinctionaryFindDescriptionCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The reply values, kept as the same array reference the constructor received and not
        ''' copied. If its owner changes elements later, the properties show those changes. Only
        ''' slot 0 is read by this type.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build these args. A non-Nothing exception or a
        ''' True cancelled marks the call as failed. userState comes back unchanged through
        ''' UserState, which lets a handler tell concurrent calls apart.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                ' Throws before the array is touched. If a failed call is given Nothing for
                ' results, the handler still sees the original failure and not a
                ' NullReferenceException.
                Me.RaiseExceptionIfNecessary
                ' A slot holding Nothing is returned as Nothing, so handlers must allow for a null
                ' string. Other boxed values go through the Visual Basic string conversion: a
                ' boxed Integer 5 comes back as "5".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class DictionaryUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Two slots are read: slot 0 as the Boolean outcome and slot 1 as the dictionary item.
        ''' With fewer than two elements, reading pDictionaryItem raises IndexOutOfRangeException.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 converts to False, so an empty slot looks exactly like an
                ' explicit False. Visual Basic conversion also applies to other values: a boxed
                ' Integer 1 reads as True, and the string "abc" raises InvalidCastException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pDictionaryItem() As csDtoDictionaryItem
            Get
                ' Each getter repeats the failure check on its own. Reading pDictionaryItem after
                ' Result on a failed call therefore throws again and never falls through to slot
                ' 1.
                Me.RaiseExceptionIfNecessary
                ' The item is returned by reference. A handler that changes it also changes what
                ' every other handler of the same event reads.
                Return CType(Me.results(1),csDtoDictionaryItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class DictionaryDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read; any further elements the array may hold cannot be reached through
        ''' this type.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Converts like the Boolean Result of DictionaryUpdateCompletedEventArgs: Nothing
                ' gives False, and a value with no Boolean conversion raises InvalidCastException.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class TreeHierarchyFindCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read, as a single tree hierarchy item.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoTreeHierarchyItem
            Get
                Me.RaiseExceptionIfNecessary
                ' For a class type CType does no conversion. The slot must hold a
                ' csDtoTreeHierarchyItem, a type derived from it, or Nothing (returned as
                ' Nothing); any other value raises InvalidCastException.
                Return CType(Me.results(0),csDtoTreeHierarchyItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class TreeHierarchyFindSiblingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Three slots: 0 is the list, 1 is Category and 2 is ParentID. The array needs at least
        ''' three elements before ParentID can be read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 comes back as Nothing, so iterate only after checking for it.
                Return CType(Me.results(0),csDtoTreeHierarchyList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Category() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 1 reads as 0. Visual Basic conversion applies, so a boxed Long 7
                ' and the string "7" both read as 7. A value outside the Integer range raises
                ' OverflowException.
                Return CType(Me.results(1),Integer)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ParentID() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Converts like Category but reads slot 2. For example, results = {list, 3, 12}
                ' gives Category 3 and ParentID 12.
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class TreeHierarchyFindChildrenCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same three-slot layout as TreeHierarchyFindSiblingsCompletedEventArgs, but the two types
        ''' share no code. A change to the slot order has to be made in each type separately.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                ' The list may be Nothing if slot 0 held Nothing; no empty list is put in its
                ' place.
                Return CType(Me.results(0),csDtoTreeHierarchyList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Category() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),Integer)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property ParentID() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Category and ParentID differ only by slot index, and both are Integer. Swapping
                ' values 1 and 2 in the array swaps the two properties and raises no error.
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class TreeHierarchyDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the Boolean outcome and slot 1 a tree hierarchy list. The Add and Update
        ''' args below use the same layout.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' If Error is set, this throws TargetInvocationException with that error as
                ' InnerException. Otherwise, if Cancelled is True, it throws
                ' InvalidOperationException. An error therefore takes precedence over
                ' cancellation.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property List() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                ' Does not depend on Result, so the list in slot 1 is returned even when Result is
                ' False.
                Return CType(Me.results(1),csDtoTreeHierarchyList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class TreeHierarchyDeleteAllCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Reads only the Boolean in slot 0. Unlike TreeHierarchyDeleteCompletedEventArgs, this
        ''' type exposes no list.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 reads as False, the same as a reported failure.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class TreeHierarchyAddCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same layout as TreeHierarchyDeleteCompletedEventArgs: Boolean in slot 0, list in slot 1.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' The Boolean and the list are independent reads. For example, results = {False,
                ' list} gives Result False and List still returns list.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property List() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                ' Returned by reference from the stored array. Edits a handler makes to the list
                ' are visible to every later reader of this args object.
                Return CType(Me.results(1),csDtoTreeHierarchyList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class TreeHierarchyUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same two-slot layout as the Add and Delete args; the array needs two elements before
        ''' List can be read.
        ''' </summary>
        Private results() As Object
        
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
        Public ReadOnly Property List() As csDtoTreeHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 must hold a csDtoTreeHierarchyList or Nothing. Because this is a class
                ' type, any other value raises InvalidCastException instead of being converted.
                Return CType(Me.results(1),csDtoTreeHierarchyList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryExecuteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the feedback list and slot 1 the record set. The ExecuteSQL, PageGet and
        ''' ExecuteTemplate args read the same pair of types at the same indexes.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' Feedback is returned as it was stored. Nothing here inspects it or turns it into
                ' an exception, so server-side problems reported in it reach the handler only
                ' through this property.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pRecordSet() As csDtoRecordSet
            Get
                Me.RaiseExceptionIfNecessary
                ' Read regardless of the feedback in slot 0. To know whether the record set can be
                ' used, a handler has to examine Result itself.
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryExecuteBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read, as a list of record sets. Unlike QueryExecuteCompletedEventArgs,
        ''' this type exposes no feedback list.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoRecordSetList
            Get
                Me.RaiseExceptionIfNecessary
                ' The list object is returned as stored, and Nothing stays Nothing.
                Return CType(Me.results(0),csDtoRecordSetList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryExecuteSQLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same slot layout and types as QueryExecuteCompletedEventArgs: feedback in slot 0, record
        ''' set in slot 1.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pRecordSet() As csDtoRecordSet
            Get
                Me.RaiseExceptionIfNecessary
                ' With fewer than two elements in the array, this raises IndexOutOfRangeException.
                ' That only happens after the failure check has passed.
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryExecuteSQLBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the record set list and slot 1 a query SQL list. No feedback list is
        ''' exposed.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoRecordSetList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoRecordSetList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property QuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads the second slot. For example, results = {sets, sqls} gives Result sets and
                ' QuerySqlList sqls.
                Return CType(Me.results(1),csDtoQuerySqlList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryLookupSQLGroupingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the grouping list and slot 1 a query SQL list. The same two-slot shape
        ''' holds for the conversion batch args, with a feedback list in slot 0 there.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryLookupSQLGroupingList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryLookupSQLGroupingList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pQuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary
                ' Class-type cast: only a csDtoQuerySqlList, a derived type or Nothing is accepted
                ' from slot 1.
                Return CType(Me.results(1),csDtoQuerySqlList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryPageGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Three slots: feedback in 0, record set in 1, and the PageWasReady flag in 2.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pRecordSet() As csDtoRecordSet
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property PageWasReady() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 2 reads as False, the same as a page reported not ready. For
                ' example, results = {feedback, rs, Nothing} gives PageWasReady False while
                ' pRecordSet still returns rs.
                Return CType(Me.results(2),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryPageHandleCloseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only the feedback list in slot 0 is read.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' The failure check runs first, so a cancelled call raises
                ' InvalidOperationException here even when slot 0 holds a list.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryExecuteTemplateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same feedback and record set layout as QueryExecuteCompletedEventArgs.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pRecordSet() As csDtoRecordSet
            Get
                Me.RaiseExceptionIfNecessary
                ' No link to the feedback is checked, so the record set can be Nothing while
                ' Result reports no problem, or the other way round.
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryTemplateLoadCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the feedback list and slot 1 the loaded query item.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' The query item is returned by reference. Changing it changes the object in the
                ' stored array.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryValidateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only the feedback list in slot 0 is read; the outcome is carried in that list alone.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' A cast to a class type: a value of another type in slot 0 raises
                ' InvalidCastException and is not converted.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryValidateAndCleanCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the feedback list and slot 1 the query item. The property for slot 1 is
        ''' named query and differs only in case from Query on other types, which Visual Basic
        ''' treats as the same name.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads slot 1 after the same failure check that every other getter here performs.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryValidateSQLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read, like QueryValidateCompletedEventArgs.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                ' Nothing in slot 0 is returned as Nothing; handlers must not assume a list is
                ' always present.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryConvertQueryToSQLCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Three slots: feedback in 0, query item in 1, SQL text in 2.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pQueryItem() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads the query item from slot 1. The SQL text sits in slot 2, not slot 1.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property SQLstatement() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Visual Basic string conversion: Nothing stays Nothing, and a boxed Integer 5 in
                ' slot 2 would read as "5".
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryConvertSQLToQueryCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the feedback list and slot 1 the resulting query item.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property Query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' A class-type cast on slot 1, so only a csDtoQueryItem or Nothing is accepted.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryConvertSQLToQueryBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Three slots: feedback in 0, query SQL list in 1, query list in 2.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pQuerySqlList() As csDtoQuerySqlList
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads slot 1, so the array must have at least two elements.
                Return CType(Me.results(1),csDtoQuerySqlList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pQueryList() As csDtoQueryList
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads slot 2, so the array must have at least three elements or this raises
                ' IndexOutOfRangeException.
                Return CType(Me.results(2),csDtoQueryList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryConvertSQLToQueryNoValidationCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot order here is feedback, SQL text, query item. The last two are reversed compared
        ''' with QueryConvertQueryToSQLCompletedEventArgs, so a property copied from that type needs
        ''' its index changed.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property sql() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' String from slot 1. Nothing stays Nothing; other scalars are converted to text.
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Query item from slot 2; a class-type cast with no conversion.
                Return CType(Me.results(2),csDtoQueryItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryConvertSQLToQueryNoValidationBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Three slots: feedback in 0, a String array in 1, a csDtoQueryItem array in 2.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property sql() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' For an array type CType converts no elements. Slot 1 must hold a String() or
                ' Nothing; an Object() that merely contains strings raises InvalidCastException.
                Return CType(Me.results(1),String())
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property query() As csDtoQueryItem()
            Get
                Me.RaiseExceptionIfNecessary
                ' Returns the stored array itself. Writing to an element changes what every later
                ' reader of this args object gets.
                Return CType(Me.results(2),csDtoQueryItem())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class StubsQueryLookupDynamicListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read, as a dynamic lookup list.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoLookupDynamicList
            Get
                Me.RaiseExceptionIfNecessary
                ' Class-type cast; Nothing comes back as Nothing.
                Return CType(Me.results(0),csDtoLookupDynamicList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class StubsQueryLookupFixedListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read, as a fixed lookup list.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoLookupFixedList
            Get
                Me.RaiseExceptionIfNecessary
                ' Same failure check and cast pattern as the other single-slot lookup args.
                Return CType(Me.results(0),csDtoLookupFixedList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class StubsQueryLookupPeriodListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read, as a period lookup list.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoLookupPeriodList
            Get
                Me.RaiseExceptionIfNecessary
                ' A value of another type in slot 0 raises InvalidCastException, but only after
                ' the failure check passes.
                Return CType(Me.results(0),csDtoLookupPeriodList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class StubsQueryLookupDateListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read, as a date lookup list.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoLookupDateList
            Get
                Me.RaiseExceptionIfNecessary
                ' Returned by reference, so changes a handler makes are shared with other handlers
                ' of the same event.
                Return CType(Me.results(0),csDtoLookupDateList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class StubsQueryLookupHierarchyListCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only slot 0 is read, as a hierarchy lookup list.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoLookupHierarchyList
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 0 must hold a csDtoLookupHierarchyList or Nothing.
                Return CType(Me.results(0),csDtoLookupHierarchyList)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryFieldDetailsGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 0 holds the feedback list and slot 1 a single field item.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property FieldItem() As csDtoFieldItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Reads slot 1. With a one-element array, this raises IndexOutOfRangeException
                ' after the failure check.
                Return CType(Me.results(1),csDtoFieldItem)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThrough(),  _
     System.ComponentModel.DesignerCategory("code"),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Class QueryFieldDetailsListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Three slots: feedback in 0, field code path list in 1, field list in 2.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property CodePathList() As csDtoFieldCodePathList
            Get
                Me.RaiseExceptionIfNecessary
                ' Code path list from slot 1, with a class-type cast and no conversion.
                Return CType(Me.results(1),csDtoFieldCodePathList)
            End Get
        End Property
        
        '''<remarks/>
        Public ReadOnly Property pFieldList() As csDtoFieldList
            Get
                Me.RaiseExceptionIfNecessary
                ' Field list from slot 2. For example, results = {feedback, paths, fields} gives
                ' Result feedback, CodePathList paths and pFieldList fields.
                Return CType(Me.results(2),csDtoFieldList)
            End Get
        End Property
    End Class
End Namespace
