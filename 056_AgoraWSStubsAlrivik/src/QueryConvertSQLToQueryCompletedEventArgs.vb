' Returns to handlers the feedback list and the converted csDtoQueryItem from an asynchronous
' SQL-to-query conversion, taken from slots 0 and 1 of a shared object array. Both properties are
' read-only and recheck the base error and cancellation state on each access.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Diagnostics
Imports System.Xml.Serialization


<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class QueryConvertSQLToQueryCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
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
            ' A slot holding an unrelated type raises InvalidCastException; Nothing passes through
            ' as Nothing.
            Return CType(Me.results(1),csDtoQueryItem)
        End Get
    End Property
End Class
