' Wraps the csDtoLookupDynamicList returned by an asynchronous dynamic lookup, read from slot 0
' only when the call neither failed nor was cancelled.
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
Public Class StubsQueryLookupDynamicListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoLookupDynamicList
        Get
            Me.RaiseExceptionIfNecessary
            ' On a failed call this throws TargetInvocationException, whose InnerException holds
            ' the cause.
            Return CType(Me.results(0),csDtoLookupDynamicList)
        End Get
    End Property
End Class
