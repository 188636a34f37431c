' Hands the results of an asynchronous dictionary update to handlers, reading a Boolean from slot
' 0 and a csDtoDictionaryItem from slot 1 of one shared object array. Each getter checks for error
' or cancellation first, so neither value can be read from a failed call.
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
Public Class DictionaryUpdateCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pDictionaryItem() As csDtoDictionaryItem
        Get
            Me.RaiseExceptionIfNecessary
            ' A Nothing slot yields Nothing; an object of an unrelated type raises
            ' InvalidCastException here.
            Return CType(Me.results(1),csDtoDictionaryItem)
        End Get
    End Property
End Class
