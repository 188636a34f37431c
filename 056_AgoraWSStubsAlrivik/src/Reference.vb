' Carries the outcome of asynchronous web-service calls to their completion handlers, one argument
' class per remote operation. Each class keeps the reply as a positional Object array and exposes
' typed read-only properties over it: slot 0 is always Result, and any further slots back extra
' properties such as a query item, a SQL string or a row index. The constructor takes the array
' together with the exception, the cancelled flag and the user state, and passes the last three to
' AsyncCompletedEventArgs. Every typed getter calls RaiseExceptionIfNecessary before touching the
' array. A handler should therefore check Error and Cancelled first, because reading any typed
' property after a failed or cancelled call throws rather than returning data.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryConvertDescriptionsToCodePathsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the reply values in positional order. The constructor stores the caller's array
    ''' reference rather than a copy, so any later change to that array shows through these
    ''' properties.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Only code in the same assembly can create this object. Exception, cancelled and userState go
    ''' to the base class, which exposes them as Error, Cancelled and UserState without any check.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            ' If Error is set, this throws a TargetInvocationException that wraps it. If the call
            ' was cancelled, it throws an InvalidOperationException. The array is read only when
            ' neither applies.
            Me.RaiseExceptionIfNecessary
            ' Slot 0 feeds Result. A Nothing or empty array makes this read throw. A slot holding
            ' some other class makes the cast throw InvalidCastException, while a Nothing slot
            ' simply returns Nothing.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    Public ReadOnly Property ConvertList() As csDtoQueryConvertDescriptonList
        Get
            Me.RaiseExceptionIfNecessary
            ' ConvertList reads slot 1, so the reply needs at least two entries. For example, a
            ' reply of {feedback, list} returns the list here, while a one-element reply throws
            ' IndexOutOfRangeException.
            Return CType(Me.results(1),csDtoQueryConvertDescriptonList)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryConvertFilterValuesToLanguageCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The layout matches the other query classes: slot 0 holds the feedback list and slot 1 holds
    ''' a csDtoQueryItem.
    ''' </summary>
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
            ' pQueryItem casts slot 1. CType of Nothing to a class type yields Nothing, so an
            ' empty slot comes back as Nothing rather than failing.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryFieldLookupGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Two slots are read from this array: the feedback list at index 0 and the lookup at index 1.
    ''' </summary>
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
    ''' Each getter repeats the error check on its own. A handler that catches the exception from
    ''' Result will get the same failure again from pLookup.
    ''' </summary>
    Public ReadOnly Property pLookup() As csDtoLookup
        Get
            Me.RaiseExceptionIfNecessary
            ' Slot 1 must hold a csDtoLookup or Nothing. Anything else fails the cast when the
            ' property is read, not when the object is built.
            Return CType(Me.results(1),csDtoLookup)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryBufferGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Index 0 carries the feedback list and index 1 carries the buffer text.
    ''' </summary>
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
    
    Public ReadOnly Property Buffer() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' CType from Object to String uses the Visual Basic conversion routines. A boxed
            ' number would come back as its text, for example 42 as "42", and a Nothing slot gives
            ' Nothing.
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryBufferSetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The two-slot layout is the same as the buffer-get reply, except that slot 1 holds a
    ''' csDtoQueryItem instead of a String.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            Me.RaiseExceptionIfNecessary
            ' Result is not cached. Every read re-runs the error check and the cast on slot 0, and
            ' returns the same stored object each time.
            Return CType(Me.results(0),csDtoQueryFeedBackList)
        End Get
    End Property
    
    Public ReadOnly Property pQueryItem() As csDtoQueryItem
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemAddCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Same layout as the other query classes: slot 0 holds the feedback, slot 1 holds the query
    ''' item.
    ''' </summary>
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
    ''' The property is named query but reads the same slot that pQueryItem reads in the other
    ''' classes, index 1.
    ''' </summary>
    Public ReadOnly Property query() As csDtoQueryItem
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemsAddCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The layout matches the single-item add reply: feedback at 0 and the query item at 1.
    ''' </summary>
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
            ' A handler that only wants the item must still pass the error check. Reading this on
            ' a cancelled call throws InvalidOperationException.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryFilterItemAddCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' This reply has three slots: feedback at 0, query item at 1 and row index at 2. An array
    ''' shorter than three makes only rowIndex fail.
    ''' </summary>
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
    
    ''' <summary>
    ''' rowIndex is the only Integer-typed property among the query replies, and it is read from
    ''' slot 2.
    ''' </summary>
    Public ReadOnly Property rowIndex() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' CType from Object to Integer converts rather than requiring an exact box. A boxed 7
            ' or the string "7" both give 7, while a Nothing slot gives 0, which looks the same as
            ' a real row 0.
            Return CType(Me.results(2),Integer)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryFilterItemDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The delete reply uses the same two-slot layout as the add reply: feedback at 0 and query
    ''' item at 1.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' Because the base check runs first, a failed delete never exposes a partial feedback list.
    ''' The handler sees only the exception.
    ''' </summary>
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Slot 0 holds the feedback list and slot 1 holds the query item, as in the other output-item
    ''' replies.
    ''' </summary>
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
            ' The returned item is the object stored in the array, not a fresh instance. Changes
            ' made to it by one handler are seen by later readers of the same event args.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemsDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The plural delete reply shares the two-slot layout of the single-item delete.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' UserState can be read without this check. Only the typed getters such as this one throw on
    ''' error or cancellation.
    ''' </summary>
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemSortNewCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The sort-start reply stores feedback at index 0 and the query item at index 1.
    ''' </summary>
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
            ' Slot 1 is cast to csDtoQueryItem on every read. No conversion is cached, so a reply
            ' array altered after construction changes what this returns.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemSortModeChangeCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The sort-mode reply uses the same two-slot layout: feedback first, then the query item.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As csDtoQueryFeedBackList
        Get
            ' When Error is non-null, this throws even if Cancelled is also true. The exception
            ' wrapper is checked before the cancellation flag.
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemSortMoveNextCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Feedback sits at index 0 and the query item at index 1, the same as the other sort-move
    ''' replies.
    ''' </summary>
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
            ' A Nothing in slot 1 returns Nothing, so a handler should test the item before using
            ' it.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemSortMoveNextMultipleCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' This reply shares the two-slot layout of the single-step move-next reply.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' Result and query each run the error check before reading. Reading both after a failure
    ''' throws twice, once per property read.
    ''' </summary>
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemSortMovePreviousCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The move-previous reply mirrors the move-next layout: feedback at 0 and the query item at 1.
    ''' </summary>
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
            ' The cast here fails with InvalidCastException only when slot 1 holds a different
            ' class. A Nothing slot passes through as Nothing.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemSortMovePreviousMultipleCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The multi-step move-previous reply keeps the same two-slot order.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' Reading Result on a cancelled call throws InvalidOperationException. The handler should test
    ''' Cancelled first to avoid it.
    ''' </summary>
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

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryOutputItemSortCancelCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The sort-cancel reply also keeps feedback at index 0 and the query item at index 1.
    ''' </summary>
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
            ' The Cancelled flag checked here belongs to the asynchronous call itself. It says
            ' nothing about the content of slot 1.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryUpdateSqlWithReferenceValuesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Slot 0 holds the feedback list and slot 1 holds the SQL text.
    ''' </summary>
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
            ' The sql property converts slot 1 through the Visual Basic string conversion. A
            ' Nothing slot gives Nothing rather than an empty string.
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryUpdateSqlWithReferenceNamesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The layout is the same as the reference-values reply: feedback at 0 and SQL text at 1.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' Both getters depend on the base check, so neither the feedback nor the SQL can be read after
    ''' a failed call.
    ''' </summary>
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
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class QueryGetReferenceNamesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Three slots are used here: feedback at 0, SQL text at 1 and the reference-name array at 2.
    ''' </summary>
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
    
    ''' <summary>
    ''' referenceName reads slot 2, so a two-element reply makes only this property throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public ReadOnly Property referenceName() As String()
        Get
            Me.RaiseExceptionIfNecessary
            ' Casting Object to String() is a reference cast. An array with another element type
            ' throws InvalidCastException, and the returned array is the stored instance, so edits
            ' to it affect later reads.
            Return CType(Me.results(2),String())
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class ServerRegisterRecordSetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Slot 0 holds the Boolean outcome and slot 1 holds the csDtoStoreServerItem.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' CType from Object to Boolean converts the value. A boxed True gives True, the string
            ' "True" gives True, and a Nothing slot gives False, which cannot be told apart from a
            ' real False.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property pItem() As csDtoStoreServerItem
        Get
            Me.RaiseExceptionIfNecessary
            ' pItem reads slot 1, so the reply must carry two entries even when the caller only
            ' needs the flag.
            Return CType(Me.results(1),csDtoStoreServerItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class ServerRegisterRecordGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' A single slot carries the whole reply, a csDtoStoreServerItem at index 0.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As csDtoStoreServerItem
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing at index 0 returns Nothing, so absence of a record reaches the handler as
            ' a null Result rather than as an exception.
            Return CType(Me.results(0),csDtoStoreServerItem)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class ServerRegisterListGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Only index 0 is used, and it holds the csDtoStoreServerList.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As csDtoStoreServerList
        Get
            Me.RaiseExceptionIfNecessary
            ' A failed call throws here before the cast. A successful call with an empty slot
            ' returns Nothing.
            Return CType(Me.results(0),csDtoStoreServerList)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class ServerRegisterValueGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' One slot is used: the register value text at index 0.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot gives Nothing, and a boxed non-string is converted to its text rather
            ' than rejected.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class ServerRegisterValueSetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Only slot 0 is read; it holds the Boolean outcome of the set.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot converts to False, so a missing outcome reads the same as a refused
            ' set.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class ServerRegisterDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The delete reply uses a single Boolean slot at index 0.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' As with the other Boolean replies, False here may mean either a False value or an
            ' empty slot.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class HelloWorldCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' One slot is used: the reply text at index 0.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' A handler that ignores Error will get a TargetInvocationException from this getter
            ' whenever the call failed.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class PingCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Only index 0 is used; it holds the reply text.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' The check runs on every read, so a handler can read Result repeatedly on success
            ' without re-running the call.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class VersionBuildCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' A single string slot carries the reply.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot returns Nothing. Handlers that display the text should allow for
            ' that.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class VersionFentenoBaseCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Outcome of the VersionFentenoBase query. It has a single slot holding a string.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Same construction path as the other classes: the array is kept by reference, and the other
    ''' three values go to the base class.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' The cast goes through the Visual Basic string conversion, so a non-string value in
            ' slot 0 is turned into text rather than rejected.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class SessionStartCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' The session-start reply has three slots: the LS_SESSION_START value at 0, the session id at
    ''' 1 and the error message at 2.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As LS_SESSION_START
        Get
            Me.RaiseExceptionIfNecessary
            ' Result casts slot 0 to LS_SESSION_START. A slot of another type throws
            ' InvalidCastException when read.
            Return CType(Me.results(0),LS_SESSION_START)
        End Get
    End Property
    
    Public ReadOnly Property SessionID() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' SessionID reads slot 1. A reply with only one entry fails here and in ErrorMessage
            ' but not in Result.
            Return CType(Me.results(1),String)
        End Get
    End Property
    
    ''' <summary>
    ''' ErrorMessage is reply data from slot 2 and is separate from the base Error property. It also
    ''' throws on a failed or cancelled call, so it cannot describe a transport failure; Error holds
    ''' that.
    ''' </summary>
    Public ReadOnly Property ErrorMessage() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class SessionIsValidCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' One slot is used: the validity answer as a string at index 0.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' The answer comes back as text, not Boolean. A Nothing slot stays Nothing instead of
            ' becoming False.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class SessionIdGetCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Only slot 0 is read; it holds the session id text.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' A failed call throws here, so a handler reading the id must check Error first to
            ' avoid the TargetInvocationException.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Partial Public Class SessionTerminateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' A single slot carries the LS_SESSION_TERMINATE value at index 0.
    ''' </summary>
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As LS_SESSION_TERMINATE
        Get
            Me.RaiseExceptionIfNecessary
            ' The cast runs only after the error check. A cancelled terminate call therefore
            ' throws InvalidOperationException instead of returning a value.
            Return CType(Me.results(0),LS_SESSION_TERMINATE)
        End Get
    End Property
End Class
