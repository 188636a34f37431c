Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' The proxy's completion EventArgs and delegates that the other Reference files lack (from 053's Agora/WS/Fenteno).
Namespace Sample1.Agora.WS

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QuerySuperFieldValuesGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Each property below reads a fixed index, so the array passed in must have the feedback
        ''' list at 0 and the super field value list at 1. A shorter array throws
        ''' IndexOutOfRangeException only when the property is read, not when this object is built.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend keeps construction inside this assembly. The results array is kept by reference,
        ''' so whoever built it must not reuse or change it after raising the event.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' MyBase.New must be the first statement of a VB constructor. Handing exception and
            ' cancelled to the base class is what lets RaiseExceptionIfNecessary fail later and
            ' lets Error, Cancelled and UserState report them.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                ' RaiseExceptionIfNecessary runs before the array is touched. If the call failed
                ' it throws a TargetInvocationException wrapping Error, and if the call was
                ' cancelled it throws InvalidOperationException. Handlers should test Error and
                ' Cancelled before reading any property here. Otherwise a failed call surfaces as
                ' an exception inside the event handler instead of a value.
                Me.RaiseExceptionIfNecessary
                ' CType throws InvalidCastException if slot 0 holds another type. A Nothing slot
                ' returns Nothing, so a missing feedback list is not an error here.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property pQuerySuperFieldValueList() As csDtoQuerySuperFieldValueList
            Get
                Me.RaiseExceptionIfNecessary
                ' Each getter repeats the failure check, so reading this property alone still
                ' surfaces an error or a cancellation.
                Return CType(Me.results(1),csDtoQuerySuperFieldValueList)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryConvertFilterValuesToNeutralCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Same layout as the other query results: the feedback list at 0 and the converted query
        ''' at 1.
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
                ' The query comes back in slot 1, separate from the feedback list. Read both,
                ' since the feedback list may describe problems with the returned query.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryConvertDescriptionsToCodePathsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The array must hold the feedback list at 0 and the description list at 1.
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

        Public ReadOnly Property ConvertList() As csDtoQueryConvertDescriptonList
            Get
                Me.RaiseExceptionIfNecessary
                ' Per-item Found and the list's FoundAll come as delivered in slot 1. No check
                ' against the items happens here.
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
        ''' The layout matches the neutral conversion: the feedback list at 0 and the query at 1.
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
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryFieldLookupGetCompletedEventArgs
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

        Public ReadOnly Property pLookup() As csDtoLookup
            Get
                Me.RaiseExceptionIfNecessary
                ' A slot that holds something other than csDtoLookup throws InvalidCastException
                ' when read, not when this object is built.
                Return CType(Me.results(1),csDtoLookup)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryBufferGetCompletedEventArgs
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

        Public ReadOnly Property Buffer() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of Nothing to String gives Nothing, so an absent buffer reads as Nothing
                ' and not as an empty string.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryBufferSetCompletedEventArgs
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
                ' The query returned here comes from slot 1, not from whatever the caller held
                ' before the call.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemAddCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemsAddCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryFilterItemAddCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' This call has three slots: the feedback list at 0, the query at 1 and the row index at
        ''' 2. An array of length 2 makes rowIndex throw IndexOutOfRangeException.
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
                ' Read query and rowIndex from the same event args, so both come from the same
                ' reply.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property

        Public ReadOnly Property rowIndex() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, CType converts whatever is boxed in slot 2. A Nothing
                ' slot gives 0 rather than an error, so row 0 cannot be told apart from a missing
                ' value. A boxed Long 3 reads as 3, but a boxed Long above 2147483647 throws
                ' OverflowException.
                Return CType(Me.results(2),Integer)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryFilterItemDeleteCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemDeleteCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemsDeleteCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemSortNewCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' The sort results below all share one layout: the feedback list at 0 and the query at 1.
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
                ' The query in slot 1 carries the sort state as returned. No ordering is checked
                ' here.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemSortModeChangeCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemSortMoveNextCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemSortMoveNextMultipleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Same two-slot layout as the single-step move.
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
                ' A Nothing slot returns Nothing without an error. Only the Error and Cancelled
                ' checks in RaiseExceptionIfNecessary guard this read.
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemSortMovePreviousCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemSortMovePreviousMultipleCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryOutputItemSortCancelCompletedEventArgs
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

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryUpdateSqlWithReferenceValuesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Two slots: the feedback list at 0 and the SQL text at 1.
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
                ' A Nothing slot reads as Nothing, so test for Nothing before using the text.
                Return CType(Me.results(1),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QueryUpdateSqlWithReferenceNamesCompletedEventArgs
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
                ' Same rule as the reference values result: a Nothing slot reads as Nothing.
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
        ''' Three slots: the feedback list at 0, the SQL text at 1 and the reference names at 2.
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
                ' The SQL and the names are separate slots. Nothing here checks that they agree.
                Return CType(Me.results(1),String)
            End Get
        End Property

        Public ReadOnly Property referenceName() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' The stored String array itself is returned, not a copy. A handler that changes
                ' its elements changes what every later reader of these event args sees. A Nothing
                ' slot returns Nothing, so check before indexing.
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
        ''' Here slot 0 is a Boolean rather than a feedback list, and slot 1 holds the server item.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot converts to False, so a missing result reads the same as a call
                ' that reported False. A boxed value that is not a Boolean is converted by CType,
                ' not rejected.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property

        Public ReadOnly Property pItem() As csDtoStoreServerItem
            Get
                Me.RaiseExceptionIfNecessary
                ' The item is read independently of Result. A False Result does not stop it being
                ' returned.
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
        ''' Only one slot. Failures show only through Error or Cancelled, since no feedback list
        ''' comes with this call.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoStoreServerItem
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot returns Nothing, so check before using the item.
                Return CType(Me.results(0),csDtoStoreServerItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServerRegisterListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoStoreServerList
            Get
                Me.RaiseExceptionIfNecessary
                ' Only one slot. CType throws InvalidCastException if it holds another type.
                Return CType(Me.results(0),csDtoStoreServerList)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServerRegisterValueGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot reads as Nothing rather than an empty string.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServerRegisterValueSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot converts to False, the same as a reported False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class ServerRegisterDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot converts to False, the same as a reported False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Only one slot, holding a String. A Nothing slot reads as Nothing.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class PingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Only one slot, holding a String. Error and Cancelled are checked first, as in
                ' every other result.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class VersionBuildCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Only one slot. The text is passed on as received, with no parsing or checking
                ' here.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class VersionFentenoBaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Only one slot. The text is passed on as received.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each class in this file holds one call's outcome. That is the results array, plus the error,
    ''' cancel flag and user state kept by the base class. DebuggerStepThrough makes the debugger
    ''' step over these members rather than into them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SessionStartCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Slots are read by position only, and each getter's index fixes what its slot means. The
        ''' array passed in must keep this order: session result at 0, session ID at 1, error
        ''' message at 2.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' This is Friend, so only code in this assembly can build these args; code elsewhere only
        ''' receives them.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class keeps the error, the cancel flag and the user state. Every getter
            ' below reads them back through RaiseExceptionIfNecessary.
            MyBase.New(exception, cancelled, userState)
            ' This stores the caller's array itself, not a copy, so later writes to that array
            ' show through every getter.
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As LS_SESSION_START
            Get
                ' This throws before any slot is read. If the call failed, it raises a
                ' TargetInvocationException whose InnerException holds the error. If the call was
                ' cancelled, it raises an InvalidOperationException. Check Error and Cancelled
                ' first when a throw is not wanted.
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot comes back as Nothing, and a slot of another type throws
                ' InvalidCastException. If the array holds fewer than three slots, the getters for
                ' the missing indexes throw IndexOutOfRangeException.
                Return CType(Me.results(0),LS_SESSION_START)
            End Get
        End Property

        '''<remarks/>
        Public ReadOnly Property SessionID() As String
            Get
                ' Every getter runs the same check, so even the session ID cannot be read after a
                ' failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property

        '''<remarks/>
        Public ReadOnly Property ErrorMessage() As String
            Get
                ' After a failed call this getter throws rather than returning text. The failure's
                ' detail is in Error, not in this slot.
                Me.RaiseExceptionIfNecessary
                ' This reads the third slot; the text is returned as sent, with Nothing when the
                ' slot is empty.
                Return CType(Me.results(2),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SessionIsValidCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' There is one slot; only index 0 is read.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' A Nothing slot yields Nothing, not an empty string, so test for both before
                ' using the reply.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SessionIdGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' There is one slot; the ID text is at index 0.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                ' Reading this after a failed or cancelled call throws, so there is no ID to fall
                ' back on in that case.
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class

    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SessionTerminateCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' There is one slot holding the terminate result at index 0.
        ''' </summary>
        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        '''<remarks/>
        Public ReadOnly Property Result() As LS_SESSION_TERMINATE
            Get
                Me.RaiseExceptionIfNecessary
                ' A slot holding anything but LS_SESSION_TERMINATE throws InvalidCastException
                ' here.
                Return CType(Me.results(0),LS_SESSION_TERMINATE)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFilterItemDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFilterItemDeleteCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryGetReferenceNamesCompletedEventHandler(ByVal sender As Object, ByVal e As QueryGetReferenceNamesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryLookupSQLGroupingCompletedEventHandler(ByVal sender As Object, ByVal e As QueryLookupSQLGroupingCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryMandatoryFiltersGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryMandatoryFiltersGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemAddCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemAddCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemDeleteCompletedEventArgs)

    ''' <summary>
    ''' Each sort step (cancel, mode change, move next or previous, single or multiple, new)
    ''' completes through its own handler type. A UI that chains these calls wires one handler per
    ''' step.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortCancelCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortCancelCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortModeChangeCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortModeChangeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortMoveNextCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortMoveNextCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortMoveNextMultipleCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortMoveNextMultipleCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortMovePreviousCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortMovePreviousCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortMovePreviousMultipleCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortMovePreviousMultipleCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortNewCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortNewCompletedEventArgs)

    ''' <summary>
    ''' The plural Add and Delete operations have their own handler types, separate from the
    ''' singular QueryOutputItemAdd and QueryOutputItemDelete.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemsAddCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemsAddCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemsDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemsDeleteCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryPageGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryPageGetCompletedEventArgs)

    ''' <summary>
    ''' Closing a page handle reports completion through its own handler, separate from
    ''' QueryPageGet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryPageHandleCloseCompletedEventHandler(ByVal sender As Object, ByVal e As QueryPageHandleCloseCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QuerySuperFieldValuesGetCompletedEventHandler(ByVal sender As Object, ByVal e As QuerySuperFieldValuesGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QuerySuperFiltersGetCompletedEventHandler(ByVal sender As Object, ByVal e As QuerySuperFiltersGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryTemplateLoadCompletedEventHandler(ByVal sender As Object, ByVal e As QueryTemplateLoadCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryUpdateSqlWithReferenceNamesCompletedEventHandler(ByVal sender As Object, ByVal e As QueryUpdateSqlWithReferenceNamesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryUpdateSqlWithReferenceValuesCompletedEventHandler(ByVal sender As Object, ByVal e As QueryUpdateSqlWithReferenceValuesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryValidateAndCleanCompletedEventHandler(ByVal sender As Object, ByVal e As QueryValidateAndCleanCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryValidateCompletedEventHandler(ByVal sender As Object, ByVal e As QueryValidateCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryValidateSQLCompletedEventHandler(ByVal sender As Object, ByVal e As QueryValidateSQLCompletedEventArgs)

    ''' <summary>
    ''' This is the only handler here whose e is the plain AsyncCompletedEventArgs, so the Reset
    ''' operation hands back no result value. A handler can tell success only from e.Error being
    ''' Nothing and e.Cancelled being False. e.UserState returns whatever token was supplied when
    ''' the call began, which is how overlapping Reset calls are told apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ResetCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' The ServerRegister operations pair a Get and a Set for both records and values, plus list
    ''' and delete. Every one has its own handler type, so a Set completion cannot land in a Get
    ''' handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterDeleteCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterListGetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterListGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterRecordGetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterRecordGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterRecordSetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterRecordSetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterValueGetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterValueGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterValueSetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterValueSetCompletedEventArgs)

    ''' <summary>
    ''' The session and user operations each complete independently. When a later call depends on an
    ''' earlier one finishing, that order must come from the handlers, because nothing in these
    ''' signatures enforces it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SessionIdGetCompletedEventHandler(ByVal sender As Object, ByVal e As SessionIdGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SessionIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As SessionIsValidCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SessionStartCompletedEventHandler(ByVal sender As Object, ByVal e As SessionStartCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SessionTerminateCompletedEventHandler(ByVal sender As Object, ByVal e As SessionTerminateCompletedEventArgs)

    ''' <summary>
    ''' The five lookup list handlers differ only in their args types. Each list kind needs its own
    ''' handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupDateListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupDateListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupDynamicListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupDynamicListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupFixedListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupFixedListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupHierarchyListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupHierarchyListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupPeriodListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupPeriodListCompletedEventArgs)

    ''' <summary>
    ''' If the Completed event is raised through SoapHttpClientProtocol.InvokeAsync, completion is
    ''' posted to the SynchronizationContext captured when the call began. A call started on the
    ''' Windows Forms UI thread then runs its handler on that thread, where it can touch controls
    ''' directly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemAssemblyDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemAssemblyDetailsGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemDataLinkSettingsGetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemDataLinkSettingsGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemDataLinkSettingsSetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemDataLinkSettingsSetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemEmailSettingsGetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemEmailSettingsGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemSerialisationDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemSerialisationDetailsGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TableDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As TableDetailsGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TableListGetCompletedEventHandler(ByVal sender As Object, ByVal e As TableListGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TableLookupGetCompletedEventHandler(ByVal sender As Object, ByVal e As TableLookupGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TableLookupHiddenGetCompletedEventHandler(ByVal sender As Object, ByVal e As TableLookupHiddenGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeBranchListGetCompletedEventHandler(ByVal sender As Object, ByVal e As TreeBranchListGetCompletedEventArgs)

    ''' <summary>
    ''' Tree add, update, delete and delete-all each complete separately. Several of them issued in
    ''' a row can finish in any order unless each is started from the previous one's handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyAddCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyAddCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyDeleteAllCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyDeleteAllCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyDeleteCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyFindChildrenCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyFindChildrenCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyFindCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyFindCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyFindSiblingsCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyFindSiblingsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyUpdateCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeListGetCompletedEventHandler(ByVal sender As Object, ByVal e As TreeListGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeRecursiveGetCompletedEventHandler(ByVal sender As Object, ByVal e As TreeRecursiveGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserFindCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserListGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserLogoffCompletedEventHandler(ByVal sender As Object, ByVal e As UserLogoffCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserLogonCompletedEventHandler(ByVal sender As Object, ByVal e As UserLogonCompletedEventArgs)

    ''' <summary>
    ''' Password change and logon complete through unrelated args types. A handler for one cannot
    ''' read the other's result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserPasswordChangeCompletedEventHandler(ByVal sender As Object, ByVal e As UserPasswordChangeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserRemoteSecurityFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityFindCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserRemoteSecurityGroupFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupFindCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserRemoteSecurityGroupListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupListGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserRemoteSecurityListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityListGetCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserSingleSignOnHashCompletedEventHandler(ByVal sender As Object, ByVal e As UserSingleSignOnHashCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserValidateCompletedEventHandler(ByVal sender As Object, ByVal e As UserValidateCompletedEventArgs)

    ''' <summary>
    ''' The two version checks use separate handlers. Code comparing both results must wait for both
    ''' events before it compares them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub VersionBuildCompletedEventHandler(ByVal sender As Object, ByVal e As VersionBuildCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub VersionFentenoBaseCompletedEventHandler(ByVal sender As Object, ByVal e As VersionFentenoBaseCompletedEventArgs)

End Namespace
