' Wraps the csDtoLookupPeriodList from an asynchronous period lookup, read from slot 0 after the
' base class rules out an error or cancellation.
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
Public Class StubsQueryLookupPeriodListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoLookupPeriodList
        Get
            Me.RaiseExceptionIfNecessary
            ' Reading this after cancellation throws InvalidOperationException instead of
            ' returning a list.
            Return CType(Me.results(0),csDtoLookupPeriodList)
        End Get
    End Property
End Class
