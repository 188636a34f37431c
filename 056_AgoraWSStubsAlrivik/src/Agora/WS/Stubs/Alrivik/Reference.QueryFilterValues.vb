Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
    Partial Public Class csDtoQueryConvertDescriptonItem
        
        ''' <summary>
        ''' This type goes over the wire through XmlSerializer. No property carries an XmlElement
        ''' attribute, so each public property name is also its element name. Renaming
        ''' DescriptionWithPath, CodePath or Found breaks the match with the service's messages. The
        ''' XmlType namespace above must likewise stay equal to the service's.
        ''' </summary>
        Private descriptionWithPathField As String
        
        Private codePathField As String
        
        ''' <summary>
        ''' A Boolean field starts as False, so an item whose Found was never set reads as not
        ''' found.
        ''' </summary>
        Private foundField As Boolean
        
        Public Property DescriptionWithPath() As String
            Get
                Return Me.descriptionWithPathField
            End Get
            Set
                Me.descriptionWithPathField = value
            End Set
        End Property
        
        Public Property CodePath() As String
            Get
                Return Me.codePathField
            End Get
            Set
                Me.codePathField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Found is stored exactly as given. Nothing here checks it against CodePath or
        ''' DescriptionWithPath.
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
        ''' itemField has no initializer, so Item reads as Nothing until something assigns it.
        ''' Callers must handle Nothing before looping over it.
        ''' </summary>
        Private itemField() As csDtoQueryConvertDescriptonItem
        
        ''' <summary>
        ''' FoundAll is kept apart from the items. Nothing here recomputes it from each item's
        ''' Found, so the two can disagree when either is set on its own.
        ''' </summary>
        Private foundAllField As Boolean
        
        Public Property Item() As csDtoQueryConvertDescriptonItem()
            Get
                Return Me.itemField
            End Get
            Set
                ' The setter keeps the array reference it is given. Later changes to that array
                ' show through Item.
                Me.itemField = value
            End Set
        End Property
        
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
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
    
End Namespace
