' Surfaces the results of an asynchronous query execution: a feedback list from slot 0 and a
' csDtoRecordSet from slot 1 of a single object array. Both getters throw when the operation
' failed or was cancelled, so handlers should check Error or Cancelled before touching them.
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
Public Class QueryExecuteCompletedEventArgs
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
    Public ReadOnly Property pRecordSet() As csDtoRecordSet
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot comes back as Nothing rather than throwing.
            Return CType(Me.results(1),csDtoRecordSet)
        End Get
    End Property
End Class
