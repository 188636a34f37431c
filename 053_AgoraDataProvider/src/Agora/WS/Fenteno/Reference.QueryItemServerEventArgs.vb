' Two XML-serializable data classes carry a batch of description-to-code-path conversions, and the
' remaining classes each hold the outcome of one asynchronous call for a completion handler. Each
' completion class stores the object array it receives. It passes the error, cancellation flag and
' user state to the AsyncCompletedEventArgs base. Its typed read-only properties each read one
' fixed slot of that array: slot 0 for Result, and slot 1 or 2 for any further value. Every getter
' calls RaiseExceptionIfNecessary before touching the array, so a failed or cancelled call throws
' on the first property read instead of handing back data. The constructors are Friend, so only
' code in the same assembly can create these objects.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Agora.WS.Fenteno
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoQueryConvertDescriptonItem
        
        ''' <summary>
        ''' Backing store for DescriptionWithPath. XmlSerializer reaches it only through the public
        ''' property, while SerializableAttribute lets binary formatters copy this private field by
        ''' its name, so renaming the field changes binary payloads but not the XML shape.
        ''' </summary>
        Private descriptionWithPathField As String
        
        ''' <summary>
        ''' Backing store for CodePath. Nothing in this class derives it from the description, so
        ''' the two strings agree only if whoever fills the object keeps them in step.
        ''' </summary>
        Private codePathField As String
        
        ''' <summary>
        ''' A Boolean starts as False, so a newly created item reports not found until something
        ''' sets the flag, and so does an item deserialized from XML that has no Found element.
        ''' </summary>
        Private foundField As Boolean
        
        ''' <summary>
        ''' Stores and returns the string exactly as given, with no trimming or validation, so both
        ''' Nothing and an empty string are accepted.
        ''' </summary>
        Public Property DescriptionWithPath() As String
            Get
                Return Me.descriptionWithPathField
            End Get
            Set
                Me.descriptionWithPathField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Independent of DescriptionWithPath: setting one never clears or recomputes the other, so
        ''' a reused item can hold a new description beside an old code path.
        ''' </summary>
        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set
                Me.codePathField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Plain flag accessor that does not inspect CodePath, so Found can be True while CodePath
        ''' is Nothing, or False while CodePath holds text.
        ''' </summary>
        Public Property Found() As Boolean
            Get
                Return Me.foundField
            End Get
            Set
                Me.foundField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoQueryConvertDescriptonList
        
        ''' <summary>
        ''' Array of conversion items that stays Nothing until assigned, so code looping over Item
        ''' must check for Nothing first.
        ''' </summary>
        Private itemField() As csDtoQueryConvertDescriptonItem
        
        ''' <summary>
        ''' Stored flag, not computed from the items. FoundAll can be True while an item's Found is
        ''' False, or the reverse, because each value reflects only what was assigned to it.
        ''' </summary>
        Private foundAllField As Boolean
        
        ''' <summary>
        ''' The setter keeps the caller's array reference, not a copy, so later edits to that array
        ''' show through this property, and the getter lets callers change elements in place.
        ''' </summary>
        Public Property Item() As csDtoQueryConvertDescriptonItem()
            Get
                Return Me.itemField
            End Get
            Set
                Me.itemField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Reading FoundAll never walks Item, so it costs the same for an empty or a large array,
        ''' and it stays False on a new list.
        ''' </summary>
        Public Property FoundAll() As Boolean
            Get
                Return Me.foundAllField
            End Get
            Set
                Me.foundAllField = value
            End Set
        End Property
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Partial Public Class QuerySuperFieldValuesGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Raw values handed in by the creator. The getters below read fixed positions in this
        ''' array and never resize, copy or replace it.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Passes exception, cancelled and userState to AsyncCompletedEventArgs, which exposes them
        ''' as Error, Cancelled and UserState. The results array is kept as given, including
        ''' Nothing.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Typed view of slot 0. With results = {feedback, valueList}, Result returns feedback and
        ''' pQuerySuperFieldValueList returns valueList.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                ' Runs before indexing. If Error is set, it throws TargetInvocationException
                ' wrapping that error, and if Cancelled is True, it throws
                ' InvalidOperationException. A failed call whose results array is Nothing
                ' therefore surfaces the real failure rather than a NullReferenceException.
                Me.RaiseExceptionIfNecessary
                ' CType from Object to a class yields Nothing for a Nothing slot and throws
                ' InvalidCastException if the slot holds an unrelated type.
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 is read independently of slot 0. If the array has only one element, this read
        ''' throws IndexOutOfRangeException once the error check has passed.
        ''' </summary>
        Public ReadOnly Property pQuerySuperFieldValueList() As csDtoQuerySuperFieldValueList
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' Holds the feedback list in slot 0 and the query item in slot 1, the same two-slot layout
        ''' as the super-field class above.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The only place results is assigned, so the array's length is fixed at construction, and
        ''' the getters assume it has at least two elements.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Repeats the error check on its own, so a handler that reads only Result still sees the
        ''' exception of a failed call.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the same object instance on each read because nothing is copied, so a change
        ''' made through one handler is visible to any later reader of pQueryItem.
        ''' </summary>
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
    Partial Public Class QueryConvertDescriptionsToCodePathsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Expected to hold a feedback list in slot 0 and a csDtoQueryConvertDescriptonList in slot
        ''' 1.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            ' No length check happens here, so a short array is only noticed when a getter indexes
            ' past its end.
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' With results = {feedback, list}, Result returns feedback and never touches the list in
        ''' slot 1.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Returns the conversion list from slot 1. Its Item array and FoundAll flag are whatever
        ''' the object holds, so Item may be Nothing and FoundAll need not match the items.
        ''' </summary>
        Public ReadOnly Property ConvertList() As csDtoQueryConvertDescriptonList
            Get
                ' Reading ConvertList on a cancelled call throws InvalidOperationException here,
                ' even when slot 1 happens to contain a list.
                Me.RaiseExceptionIfNecessary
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
        ''' Same two-slot layout as the neutral-conversion class. The two classes differ only in
        ''' type name, so handlers for each conversion direction receive distinct argument types.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' The feedback list sits in slot 0 here as in the other query completion classes, so
        ''' shared handling code can rely on that position.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 is cast to csDtoQueryItem. A Nothing slot comes back as Nothing rather than an
        ''' empty item, so callers must test before using it.
        ''' </summary>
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
        
        ''' <summary>
        ''' Pairs a feedback list in slot 0 with a csDtoLookup in slot 1.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A TargetInvocationException from the error check carries the original failure as its
        ''' InnerException, which is where a handler finds the underlying cause.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 is cast to csDtoLookup. A missing value yields Nothing, not an empty lookup.
        ''' </summary>
        Public ReadOnly Property pLookup() As csDtoLookup
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' Slot 1 of this array holds a String rather than a data object.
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
        ''' CType from Object to String follows Visual Basic's conversion rules, so a boxed number
        ''' in slot 1 comes back as its text, such as 5 giving "5", while Nothing gives Nothing.
        ''' </summary>
        Public ReadOnly Property Buffer() As String
            Get
                Me.RaiseExceptionIfNecessary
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
        
        ''' <summary>
        ''' The userState given here is exposed unchanged as UserState, which lets a handler match
        ''' this completion to the call that started it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Feedback from slot 0. Reading it after a successful call has no side effects and can be
        ''' repeated.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 holds a csDtoQueryItem here, unlike the String in the buffer-get class, so the
        ''' two classes are not interchangeable even though both have a buffer in their names.
        ''' </summary>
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
        ''' Two slots: slot 0 holds the feedback list and slot 1 the query item.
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
        ''' Returns slot 1. With results = {feedback, item}, query returns item, and repeated reads
        ''' return that same instance.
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
        ''' Same layout as the single-item add class, so code handling the query property can serve
        ''' both.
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
        ''' Slot 1 as csDtoQueryItem. An array of length 1 makes this getter throw
        ''' IndexOutOfRangeException after a successful call.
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
    Partial Public Class QueryFilterItemAddCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' The only query completion class here with a third slot, an Integer read by rowIndex.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Feedback list from slot 0. Reading it does not require slots 1 or 2 to exist.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Returns slot 1 as csDtoQueryItem, independent of the row index in slot 2.
        ''' </summary>
        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),csDtoQueryItem)
            End Get
        End Property
        
        ''' <summary>
        ''' Reads the third slot. With results = {feedback, item, 4}, rowIndex returns 4.
        ''' </summary>
        Public ReadOnly Property rowIndex() As Integer
            Get
                Me.RaiseExceptionIfNecessary
                ' CType of a Nothing slot to Integer gives 0, which cannot be told apart from a
                ' real row index of 0. A two-element array throws IndexOutOfRangeException
                ' instead.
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
        ''' Two-slot layout: feedback list first, query item second.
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
        ''' Slot 1 may be Nothing after a delete, and the cast passes Nothing through without error.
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
    Partial Public Class QueryOutputItemDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same constructor contract as the other completion classes: the array is stored as given,
        ''' and the status goes to the base.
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
        ''' Each read of query runs the error check again, so an exception thrown once is thrown
        ''' again on the next read.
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
    Partial Public Class QueryOutputItemsDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Shares the two-slot layout of the single-item delete class.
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
        ''' Returns slot 1. With results = {feedback, Nothing}, query returns Nothing without
        ''' throwing.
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
    Partial Public Class QueryOutputItemSortNewCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Two slots again: feedback in slot 0 and query item in slot 1.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Feedback list from slot 0, cast to csDtoQueryFeedBackList. Any other class in the slot
        ''' throws InvalidCastException.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),csDtoQueryFeedBackList)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 as csDtoQueryItem, read after the cancellation and error checks.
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
    Partial Public Class QueryOutputItemSortModeChangeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same two-slot structure as the other sort completions.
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
        ''' Returns the item in slot 1 as stored, with no copy, so edits by one consumer affect
        ''' others.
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
    Partial Public Class QueryOutputItemSortMoveNextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Two-slot layout matching the other sort completions, so one handler shape fits them all.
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
        ''' Slot 1 as csDtoQueryItem. A one-element array throws IndexOutOfRangeException here.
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
    Partial Public Class QueryOutputItemSortMoveNextMultipleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Stores feedback and the query item in that order, like the single-step variant above it.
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
        ''' Reads slot 1 only after RaiseExceptionIfNecessary returns normally.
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
    Partial Public Class QueryOutputItemSortMovePreviousCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same two-slot shape as the forward-moving sort classes.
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
        ''' With results = {feedback, item}, query returns item, and Result returns feedback.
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
    Partial Public Class QueryOutputItemSortMovePreviousMultipleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Two-slot layout shared with the other sort classes.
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
        ''' Slot 1 cast to csDtoQueryItem. Nothing passes through unchanged.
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
    Partial Public Class QueryOutputItemSortCancelCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Two slots: feedback first, query item second.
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
        ''' Returns slot 1 even when that item is Nothing, so callers should test it before use.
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
    Partial Public Class QueryUpdateSqlWithReferenceValuesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Slot 1 here is a String holding SQL text, not a data object.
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
        ''' String from slot 1 through Visual Basic conversion, so a non-string value is converted
        ''' rather than rejected, and Nothing gives Nothing.
        ''' </summary>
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
    Partial Public Class QueryUpdateSqlWithReferenceNamesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same two-slot layout as the reference-values SQL class: feedback, then SQL text.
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
        ''' Reads slot 1 as String after the error check. With results = {feedback, "text"}, sql
        ''' returns "text".
        ''' </summary>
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
        ''' Three slots: feedback list, SQL string and a String array.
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
        ''' SQL text from slot 1, independent of the names in slot 2.
        ''' </summary>
        Public ReadOnly Property sql() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(1),String)
            End Get
        End Property
        
        ''' <summary>
        ''' Reads the third slot as a String array. With results = {feedback, sqlText, names},
        ''' referenceName returns names.
        ''' </summary>
        Public ReadOnly Property referenceName() As String()
            Get
                Me.RaiseExceptionIfNecessary
                ' CType to String() needs an actual String array. An Object array in the slot
                ' throws InvalidCastException even if all its elements are strings, and Nothing
                ' gives Nothing.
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
        ''' Slot 0 holds a Boolean and slot 1 a csDtoStoreServerItem, unlike the query classes,
        ''' where slot 0 is a feedback list.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A Nothing in slot 0 converts to False through CType, so a missing value reads the same
        ''' as an explicit False.
        ''' </summary>
        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
        
        ''' <summary>
        ''' Slot 1 as csDtoStoreServerItem. With results = {True, item}, Result returns True and
        ''' pItem returns item.
        ''' </summary>
        Public ReadOnly Property pItem() As csDtoStoreServerItem
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' A single-slot class whose only value is the item in slot 0.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Only slot 0 is read, so a one-element array is enough. Nothing in that slot is returned
        ''' as Nothing.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoStoreServerItem
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' Single slot holding a csDtoStoreServerList.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns slot 0 as csDtoStoreServerList after the error check. A failed call throws
        ''' before the array is touched.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoStoreServerList
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' Single slot holding a String value.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' A String result from slot 0. Nothing stays Nothing, and a non-string value is converted
        ''' to text.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' Single slot holding a Boolean.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Boolean from slot 0, where a Nothing slot reads as False.
        ''' </summary>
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
    Partial Public Class ServerRegisterDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Single Boolean slot, like the value-set class.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' With results = {True}, Result returns True. With results = {Nothing}, it returns False.
        ''' </summary>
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
    Partial Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' One String slot.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Result reads slot 0 as String after the cancellation and error checks.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' One String slot, read by Result.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns slot 0 as String. A cancelled call throws InvalidOperationException here instead
        ''' of returning text.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' One String slot.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Slot 0 as String, converted by Visual Basic rules if it holds another type.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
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
        ''' One String slot, same shape as the other single-string completion classes.
        ''' </summary>
        Private results() As Object
        
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub
        
        ''' <summary>
        ''' Returns slot 0 as String after RaiseExceptionIfNecessary, so an error stored at
        ''' construction surfaces here as TargetInvocationException.
        ''' </summary>
        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary
                Return CType(Me.results(0),String)
            End Get
        End Property
    End Class
End Namespace
