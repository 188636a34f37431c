' Holds two serializable data types for description-to-code-path conversion results, plus a family
' of completion argument classes, one per asynchronous web service operation. Each completion
' class wraps an Object array of results captured when a call ends. The error, cancel flag and
' caller state go to the base AsyncCompletedEventArgs. Every typed property first calls
' RaiseExceptionIfNecessary, so reading any result from a failed or cancelled call throws instead
' of returning data. Index 0 holds the value exposed as Result and higher indexes hold further
' values in a fixed order, so whoever fills the array must use exactly that order. Option Strict
' Off lets the casts convert loosely at run time.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Agora.Alrivik

    ''' <summary>
    ''' Serializable permits runtime serialization, and XmlType places the type in the given XML
    ''' namespace, so any XML this type is read from or written to must use exactly that namespace
    ''' string or the element is not matched. DebuggerStepThrough makes the debugger step over the
    ''' simple accessors below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoQueryConvertDescriptonItem

        ''' <summary>
        ''' Backing store for DescriptionWithPath. XmlSerializer works through the public
        ''' properties, not these private fields, so renaming a field leaves the XML unchanged,
        ''' while renaming a property changes the element name and breaks the exchange with the
        ''' other side.
        ''' </summary>
        Private descriptionWithPathField As String

        ''' <summary>
        ''' Backing store for CodePath; nothing in this type keeps it in step with the description
        ''' field, so either can be set without the other.
        ''' </summary>
        Private codePathField As String

        ''' <summary>
        ''' Starts as False, so a freshly created item, or one read from XML that has no Found
        ''' element, reports False until something sets it.
        ''' </summary>
        Private foundField As Boolean

        ''' <summary>
        ''' Stores whatever it is given without checking; Nothing is kept as Nothing and is left out
        ''' when the object is written to XML, while an empty string is written as an empty element.
        ''' </summary>
        Public Property DescriptionWithPath() As String
            Get
                Return Me.descriptionWithPathField
            End Get
            Set(ByVal value As String)
                Me.descriptionWithPathField = value
            End Set
        End Property

        ''' <summary>
        ''' Set independently of DescriptionWithPath; a caller pairing the two must set both, since
        ''' neither setter touches the other field.
        ''' </summary>
        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set(ByVal value As String)
                Me.codePathField = value
            End Set
        End Property

        ''' <summary>
        ''' Plain flag with no link to the two strings: setting CodePath does not set Found, and
        ''' setting Found does not require a path.
        ''' </summary>
        Public Property Found() As Boolean
            Get
                Return Me.foundField
            End Get
            Set(ByVal value As Boolean)
                Me.foundField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Uses the same XML namespace as the item type, and its Item array holds instances of that
    ''' type, so the two classes must be changed together if the namespace or element names change.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.SerializableAttribute(), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Public Class csDtoQueryConvertDescriptonList

        ''' <summary>
        ''' Nothing until assigned. An instance whose Item was never set is written without the
        ''' array, and code reading it back must treat Nothing separately from an empty array before
        ''' looping.
        ''' </summary>
        Private itemField() As csDtoQueryConvertDescriptonItem

        ''' <summary>
        ''' Backing store for FoundAll; False until set, and left at False when read from XML that
        ''' lacks the element.
        ''' </summary>
        Private foundAllField As Boolean

        ''' <summary>
        ''' The getter hands back the stored array itself and the setter keeps the caller's array,
        ''' so editing elements through either reference changes this list; copy the array first if
        ''' the caller must keep its own version.
        ''' </summary>
        Public Property Item() As csDtoQueryConvertDescriptonItem()
            Get
                Return Me.itemField
            End Get
            Set(ByVal value As csDtoQueryConvertDescriptonItem())
                Me.itemField = value
            End Set
        End Property

        ''' <summary>
        ''' Stored on its own: nothing here computes it from the Found flags of the items, so a list
        ''' can report FoundAll as True while an item says False, or the reverse, and consumers that
        ''' rely on agreement must check both.
        ''' </summary>
        Public Property FoundAll() As Boolean
            Get
                Return Me.foundAllField
            End Get
            Set(ByVal value As Boolean)
                Me.foundAllField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Unlike the two data types above, this class and the ones after it have no Serializable or
    ''' XmlType attribute, so the XML attributes do not shape them; their data comes only through
    ''' the results array given to the constructor.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QuerySuperFieldValuesGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        ''' <summary>
        ''' Holds the caller's array by reference, not a copy, so later writes to that array by its
        ''' creator change what the properties return. The properties index it directly, so a
        ''' Nothing array gives a NullReferenceException on the first read past the error check.
        ''' </summary>
        Private results() As Object

        ''' <summary>
        ''' Friend, so only code in this assembly can build one. The exception and cancelled
        ''' arguments decide whether every property read below throws; userState is passed through
        ''' so the handler can match the result to its request.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base class must receive exception and cancelled, because
            ' RaiseExceptionIfNecessary reads its Error and Cancelled values; passing Nothing and
            ' False lets the properties return data.
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        ''' <summary>
        ''' Index 0 is the operation's return value, cast to csDtoQueryFeedBackList; every
        ''' completion class with a feedback list keeps it at index 0, so shared handling code can
        ''' rely on that slot.
        ''' </summary>
        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                ' Throws before touching the array: a TargetInvocationException wrapping Error
                ' when an error was recorded, otherwise an InvalidOperationException when the call
                ' was cancelled. Handlers should test e.Error and e.Cancelled first instead of
                ' reading the property to find out.
                Me.RaiseExceptionIfNecessary()
                ' CType from Object to a class passes Nothing through unchanged and throws
                ' InvalidCastException when the stored object is of another type, so a Nothing
                ' result is possible even after a successful call.
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        ''' <summary>
        ''' Reads index 1, so the array must have at least two elements; a one-element array makes
        ''' this property throw IndexOutOfRangeException while Result still works.
        ''' </summary>
        Public ReadOnly Property pQuerySuperFieldValueList() As csDtoQuerySuperFieldValueList
            Get
                Me.RaiseExceptionIfNecessary()
                ' Example: with results = {feedback, valueList}, Result returns feedback and this
                ' property returns valueList; swapping the order when filling the array would make
                ' both casts throw InvalidCastException.
                Return CType(Me.results(1), csDtoQuerySuperFieldValueList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same two-slot layout as the language conversion class further down, and both return a
    ''' csDtoQueryItem at index 1; they stay distinct types, so a handler written for one cannot be
    ''' attached where the other is expected.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryConvertFilterValuesToNeutralCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
        ''' pQueryItem is index 1; reading it after an error or cancel throws the same way Result
        ''' does, so a handler cannot recover a partial query item from a failed call.
        ''' </summary>
        Public ReadOnly Property pQueryItem() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Returns the description list type declared at the top of this file, and is the only class
    ''' here that uses that type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryConvertDescriptionsToCodePathsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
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
        ''' ConvertList lives at index 1. The list it returns can still have a Nothing Item array or
        ''' FoundAll of False, so a handler must check those fields even after a successful call.
        ''' </summary>
        Public ReadOnly Property ConvertList() As csDtoQueryConvertDescriptonList
            Get
                Me.RaiseExceptionIfNecessary()
                ' A successful call with a Nothing slot 1 returns Nothing here, not an empty list.
                Return CType(Me.results(1), csDtoQueryConvertDescriptonList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Field for field the same as the neutral conversion class above: feedback list at 0, query
    ''' item at 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryConvertFilterValuesToLanguageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property pQueryItem() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The only class here that returns a csDtoLookup; it sits at index 1 behind the feedback list.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryFieldLookupGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property pLookup() As csDtoLookup
            Get
                Me.RaiseExceptionIfNecessary()
                ' The cast checks only the runtime type; it does not inspect the lookup's
                ' contents.
                Return CType(Me.results(1), csDtoLookup)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The second slot here is a String rather than a DTO, exposed as Buffer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryBufferGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property Buffer() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' CType to String with Option Strict Off converts instead of failing for many
                ' types: a boxed Integer 42 at index 1 would come back as "42", and Nothing comes
                ' back as Nothing.
                Return CType(Me.results(1), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Unlike the buffer getter above, the second slot here is a csDtoQueryItem, exposed as
    ''' pQueryItem, not a String.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryBufferSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property pQueryItem() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Lowercase query is the name of the index 1 property in this class and in the filter, output
    ''' and sort classes that follow through the sort cancel class; code reading these by name must
    ''' use that spelling.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemAddCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                ' Reading query does not read or cast index 0, so a wrong feedback object there
                ' does not affect this property.
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same layout as the single-item add class above; only the type name differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemsAddCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The three-slot class with an Integer: feedback list at 0, query item at 1, row index at 2,
    ''' so its array needs at least three elements before rowIndex can be read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryFilterItemAddCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property

        Public ReadOnly Property rowIndex() As Integer
            Get
                Me.RaiseExceptionIfNecessary()
                ' CType to Integer under Option Strict Off converts rather than casts: Nothing
                ' becomes 0, which cannot be told apart from a real row 0; a Double 2.5 becomes 2
                ' by banker's rounding; a String "7" becomes 7; and "abc" throws
                ' InvalidCastException.
                Return CType(Me.results(2), Integer)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Returns the query item at index 1 but, unlike the add class above, no row index, so its
    ''' array needs only two elements.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryFilterItemDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The output delete classes and the sort classes after them each repeat the feedback-at-0,
    ''' query-at-1 layout, so a new operation of this shape can follow any of them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemsDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Each sort class returns a full csDtoQueryItem at index 1, not a position or index value.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemSortNewCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemSortModeChangeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemSortMoveNextCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The Multiple variant has exactly the same members as the single-step move class; no step
    ''' count is carried in these arguments.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemSortMoveNextMultipleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemSortMovePreviousCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemSortMovePreviousMultipleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Last of the sort group; it too returns the query item at index 1, so a handler can treat all
    ''' sort results alike.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryOutputItemSortCancelCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property query() As csDtoQueryItem
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), csDtoQueryItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The second slot is a String exposed as sql; like Buffer, the String cast converts non-string
    ''' values instead of throwing, and a Nothing slot reads as Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryUpdateSqlWithReferenceValuesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property sql() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same layout as the reference values class above, differing only in the type name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryUpdateSqlWithReferenceNamesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property sql() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(1), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Three slots: feedback list, sql string, and a String array at index 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class QueryGetReferenceNamesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoQueryFeedBackList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoQueryFeedBackList)
            End Get
        End Property

        Public ReadOnly Property sql() As String
            Get
                Me.RaiseExceptionIfNecessary()
                ' sql sits at index 1 in this class too, ahead of the reference name array.
                Return CType(Me.results(1), String)
            End Get
        End Property

        Public ReadOnly Property referenceName() As String()
            Get
                Me.RaiseExceptionIfNecessary()
                ' CType to String() only succeeds when the stored object is really a String array
                ' or Nothing; an Object array holding strings throws InvalidCastException, since
                ' array types are not converted element by element.
                Return CType(Me.results(2), String())
            End Get
        End Property
    End Class

    ''' <summary>
    ''' From here on Result is no longer a feedback list; in this class it is a Boolean at index 0,
    ''' with the store server item at index 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ServerRegisterRecordSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                ' CType of Nothing to Boolean gives False, so an empty slot cannot be told apart
                ' from a False return; a String "True" converts to True under Option Strict Off.
                Return CType(Me.results(0), Boolean)
            End Get
        End Property

        Public ReadOnly Property pItem() As csDtoStoreServerItem
            Get
                Me.RaiseExceptionIfNecessary()
                ' The item at index 1 is returned together with the Boolean, so a handler may get
                ' an item even when Result is False; nothing here links the two.
                Return CType(Me.results(1), csDtoStoreServerItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single-slot class: only index 0 is read, so a one-element array is enough.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ServerRegisterRecordGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoStoreServerItem
            Get
                Me.RaiseExceptionIfNecessary()
                ' Here the store server item is Result itself at index 0, not an extra slot as in
                ' the record set class.
                Return CType(Me.results(0), csDtoStoreServerItem)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Also single-slot, returning the store server list at index 0; a Nothing list passes through
    ''' the cast.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ServerRegisterListGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As csDtoStoreServerList
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), csDtoStoreServerList)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Result is the String at index 0; Nothing is returned as Nothing rather than an empty string.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ServerRegisterValueGetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Boolean result at index 0, read the same way as in the record set class: Nothing becomes
    ''' False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ServerRegisterValueSetCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same Boolean handling; a failure recorded in Error makes Result throw rather than return
    ''' False.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class ServerRegisterDeleteCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As Boolean
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), Boolean)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Single String slot; reading it on a failed call throws like every other property here.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class HelloWorldCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Same shape as the HelloWorld class: one String at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class PingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Likewise returns a single String at index 0.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class VersionBuildCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Completion arguments for VersionFentenoBase. Only index 0 is used, and it holds the version
    ''' text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code")> _
    Public Class VersionFentenoBaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs

        Private results() As Object

        ''' <summary>
        ''' Since only index 0 is read, the array may be longer without harm; extra elements are
        ''' ignored.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            MyBase.New(exception, cancelled, userState)
            Me.results = results
        End Sub

        Public ReadOnly Property Result() As String
            Get
                ' The check runs on every read and has no side effect on success, so reading
                ' Result twice returns the same object.
                Me.RaiseExceptionIfNecessary()
                Return CType(Me.results(0), String)
            End Get
        End Property
    End Class

End Namespace
