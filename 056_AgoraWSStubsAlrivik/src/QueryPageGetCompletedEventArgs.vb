' Exposes three results of an asynchronous page request: feedback from slot 0, a csDtoRecordSet
' from slot 1 and a Boolean from slot 2. All three read one object array only after the base
' check, which throws for errors or cancellation. Handlers should therefore test Error and
' Cancelled first.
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
Public Class QueryPageGetCompletedEventArgs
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
            Return CType(Me.results(1),csDtoRecordSet)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property PageWasReady() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            ' CType converts loosely here: Nothing becomes False and a numeric value such as 1
            ' becomes True.
            Return CType(Me.results(2),Boolean)
        End Get
    End Property
End Class
