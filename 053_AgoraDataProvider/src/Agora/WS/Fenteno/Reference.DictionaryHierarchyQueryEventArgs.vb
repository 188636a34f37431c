' Each class below carries the outcome of one asynchronous operation to a completion handler. Its
' constructor hands the error, the cancellation flag and the user state to AsyncCompletedEventArgs
' and keeps the positional results array. Every property reads one fixed slot of that array after
' calling RaiseExceptionIfNecessary. Slot 0 always feeds Result, and any later slots feed the
' extra properties in order, first slot 1 and then slot 2. Because every getter checks first,
' reading a value after a failed or cancelled operation throws instead of returning data, while
' Error, Cancelled and UserState from the base class stay readable. The classes share no state,
' and each instance holds only the array reference it was given.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Agora.WS.Fenteno
    
    ''' <summary>
    ''' Holds a two-slot outcome: a string in slot 0 read as Result and a second string in slot 1
    ''' read as LanguageKey. The three attributes only affect tooling: the debugger steps over these
    ''' members and designers open the class as code rather than as a visual surface.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageTransMesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Positional values of the completed call. Only the reference is stored, so the array is
        ''' not copied, and any later change to it by whoever built it shows through the properties.
        ''' Nothing reassigns it after construction.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build these arguments. The base constructor
        ''' stores exception, cancelled and userState. These back Error, Cancelled and UserState,
        ''' and they decide whether the getters below throw.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As String
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed, or an
                ' InvalidOperationException when it was cancelled. The failure check comes first,
                ' so a call that both failed and was cancelled reports the failure. The read below
                ' runs only when neither applies.
                Me.RaiseExceptionIfNecessary
                ' CType of a Nothing slot to String gives Nothing, so an absent value comes back
                ' as Nothing rather than throwing.
                Return CType(Me.results(0),String)
            End Get
        End Property
        
        Public ReadOnly Property LanguageKey() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Needs an array of at least two elements. With a one-element array this read
                ' throws IndexOutOfRangeException, even though Result still works.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot outcome whose only value is the csDtoLanguageList in slot 0. Any elements past
    ''' index 0 are ignored.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class LanguageListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' If results were Nothing, the guard in Result would still pass on success, and the
            ' index would then throw NullReferenceException. The array must therefore be
            ' non-Nothing whenever the call succeeded.
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As csDtoLanguageList
            Get
                ' Because of this guard, a handler must check Error or Cancelled before reading
                ' Result, or wrap the read. Otherwise a failed call surfaces here as an exception.
                Me.RaiseExceptionIfNecessary
                ' CType to a class type either returns the same reference or throws
                ' InvalidCastException. Nothing passes through, so a handler should test the list
                ' for Nothing.
                Return CType(Me.results(0),csDtoLanguageList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Wraps a single LS_LANGUAGE value read from slot 0.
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
                ' Returns the object held in the array, not a copy. Changes made through it are
                ' visible to every other holder of the same arguments.
                Return CType(Me.results(0),LS_LANGUAGE)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome holding one csDtoDictionaryList in slot 0.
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
                ' Nothing is cached. Reading Result twice runs the guard and the cast twice and
                ' returns the same reference both times.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoDictionaryList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Holds a single string in slot 0. As in the language outcome above, a Nothing slot reads back
    ''' as Nothing.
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
                ' A non-string in slot 0 is converted with VB string rules rather than rejected.
                ' For example, a boxed Integer 42 reads back as "42".
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Pairs a Boolean in slot 0 with a csDtoDictionaryItem in slot 1, read as pDictionaryItem.
    ''' Both reads share the same guard, so neither is available after a failure.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DictionaryUpdateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Needs at least two elements for both properties to be readable. Result uses index 0 and
        ''' pDictionaryItem uses index 1.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing to Boolean gives False, so an empty slot 0 cannot be told apart
                ' from an explicit False. A boxed string "True" converts to True under VB rules.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        Public ReadOnly Property pDictionaryItem() As csDtoDictionaryItem
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 1 must hold a csDtoDictionaryItem or Nothing; any other object type throws
                ' InvalidCastException here.
                Return CType(Me.results(1),csDtoDictionaryItem)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single Boolean outcome in slot 0.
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
                ' Reads False both when slot 0 holds False and when it holds Nothing.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Outcome holding one csDtoTreeHierarchyItem in slot 0.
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
    ''' Three-slot outcome: the csDtoTreeHierarchyList in slot 0, then two integers, Category from
    ''' slot 1 and ParentID from slot 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class TreeHierarchyFindSiblingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Every property is readable only if the array has at least three elements. With two
        ''' elements, Result and Category work and ParentID throws.
        ''' </summary>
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
                ' CType of Nothing to Integer gives 0, so a missing Category reads as 0. A boxed
                ' Double is rounded to even, so 2.5 becomes 2, and a boxed Long outside the
                ' Integer range throws OverflowException.
                Return CType(Me.results(1),Integer)
            End Get
        End Property
        
        Public ReadOnly Property ParentID() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' Slot 2 is the highest index this class reads. It is also the only read that
                ' fails when the array is one element short.
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Same three-slot layout as the siblings outcome: list in slot 0, Category in slot 1 and
    ''' ParentID in slot 2. The two classes are separate types, so a handler typed for one cannot
    ''' receive the other.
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
                ' A Nothing slot reads as ParentID 0, so a parent id of 0 and an absent value look
                ' the same to the handler.
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Boolean in slot 0 and a csDtoTreeHierarchyList in slot 1, read as List.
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
                ' The two slots are read independently and never checked against each other. List
                ' may be non-Nothing while Result is False, or the reverse.
                Return CType(Me.results(1),csDtoTreeHierarchyList)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Only a Boolean outcome in slot 0, with no list slot, unlike the single-delete outcome above.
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
    
    ''' <summary>
    ''' Same Boolean-plus-list layout as the delete outcome: slot 0 is Result and slot 1 is List.
    ''' </summary>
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
    
    ''' <summary>
    ''' Boolean in slot 0 and csDtoTreeHierarchyList in slot 1. This matches the add and delete
    ''' outcomes, so handlers can read all three the same way, though the types stay distinct.
    ''' </summary>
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
    ''' Outcome with a csDtoQueryFeedBackList in slot 0 and a csDtoRecordSet in slot 1, read as
    ''' pRecordSet.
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
                ' Error and Cancelled are fixed at construction, so this guard gives the same
                ' verdict as the one in Result. Either both reads succeed or both throw, subject
                ' only to the slot contents.
                Return CType(Me.results(1),csDtoRecordSet)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single-slot outcome: a csDtoRecordSetList in slot 0, with no feedback list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryExecuteBatchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' Only index 0 is ever read, so a one-element array is enough here.
        ''' </summary>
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
    
    ''' <summary>
    ''' Same feedback-plus-record-set layout as the execute outcome: a csDtoQueryFeedBackList in
    ''' slot 0 and a csDtoRecordSet in slot 1.
    ''' </summary>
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
    ''' Slot 0 holds a csDtoRecordSetList and slot 1 a csDtoQuerySqlList, read as QuerySqlList.
    ''' Unlike most query outcomes, Result here is not a feedback list.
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
    ''' Slot 0 holds a csDtoQueryLookupSQLGroupingList and slot 1 a csDtoQuerySqlList, read as
    ''' pQuerySqlList.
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
    ''' Three slots: a feedback list in slot 0, a csDtoRecordSet in slot 1 and a Boolean in slot 2,
    ''' read as PageWasReady.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class QueryPageGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        Private results() As Object
        
        ''' <summary>
        ''' The array must have at least three elements before PageWasReady can be read. Result and
        ''' pRecordSet need only two.
        ''' </summary>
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
                ' A Nothing slot 2 reads as False, the same as a page reported as not ready.
                Return CType(Me.results(2),Boolean)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Only a feedback list in slot 0.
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
    
    ''' <summary>
    ''' A feedback list in slot 0 and a csDtoRecordSet in slot 1, the same layout as the execute
    ''' outcome.
    ''' </summary>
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
    ''' A feedback list in slot 0 and a csDtoQueryItem in slot 1, read as Query.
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
    ''' Only the feedback list in slot 0.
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
    ''' A feedback list in slot 0 and a csDtoQueryItem in slot 1. The property is spelled query in
    ''' lower case, but VB name lookup ignores case, so VB callers can write Query as well.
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
    ''' Feedback list alone in slot 0.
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
    ''' Three slots: a feedback list in slot 0, a csDtoQueryItem in slot 1 read as pQueryItem, and a
    ''' String in slot 2 read as SQLstatement.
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
                ' An empty slot reads as Nothing, not as an empty string. A caller testing for no
                ' statement should check for both.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' A feedback list in slot 0 and a csDtoQueryItem in slot 1, read as Query.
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
    ''' Three slots: a feedback list in slot 0, a csDtoQuerySqlList in slot 1 and a csDtoQueryList
    ''' in slot 2.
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
    ''' A feedback list in slot 0, a String in slot 1 read as sql, and a csDtoQueryItem in slot 2
    ''' read as query. The slot order is the reverse of the query-to-SQL outcome, where the item
    ''' comes before the string.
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
    ''' Array form of the outcome above: a feedback list in slot 0, a String() in slot 1 and a
    ''' csDtoQueryItem() in slot 2.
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
                ' Slot 1 must hold a real String() or Nothing. An Object() that happens to contain
                ' strings does not convert and throws InvalidCastException. The stored array
                ' itself is returned, not a copy.
                Return CType(Me.results(1),String())
            End Get
        End Property
        
        Public ReadOnly Property query() As csDtoQueryItem()
            Get
                Me.RaiseExceptionIfNecessary
                ' The whole array is cast at once and its elements are never checked, so the
                ' result may still contain Nothing entries.
                Return CType(Me.results(2),csDtoQueryItem())
            End Get
        End Property
    End Class
    
    ''' <summary>
    ''' Single csDtoLookupDynamicList in slot 0.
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
    ''' Single csDtoLookupFixedList in slot 0.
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
    ''' Single csDtoLookupPeriodList in slot 0.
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
    ''' Single csDtoLookupDateList in slot 0. Like the other lookup outcomes, it offers nothing
    ''' beyond Result and the base members.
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
        
        Public ReadOnly Property Result() As csDtoLookupDateList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoLookupDateList)
            End Get
        End Property
    End Class
    
End Namespace
