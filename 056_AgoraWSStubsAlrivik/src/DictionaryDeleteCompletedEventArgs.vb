' Carries the outcome of an asynchronous dictionary delete to event handlers as a Boolean read
' from slot 0 of a stored object array. The read is guarded, so an error or cancellation surfaces
' as an exception instead of a value.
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
Public Class DictionaryDeleteCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            ' Throws if the call failed or was cancelled, so a value is returned only for a
            ' completed call; a Nothing slot converts to False.
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class
