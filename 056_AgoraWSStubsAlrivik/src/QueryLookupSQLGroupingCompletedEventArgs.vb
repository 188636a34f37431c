' Gives handlers of an asynchronous lookup grouping call a csDtoQueryLookupSQLGroupingList from
' slot 0 and a csDtoQuerySqlList from slot 1. Here Result is a grouping list, not a
' csDtoQueryFeedBackList. Both getters throw when the call failed or was cancelled.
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
Public Class QueryLookupSQLGroupingCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoQueryLookupSQLGroupingList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoQueryLookupSQLGroupingList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pQuerySqlList() As csDtoQuerySqlList
        Get
            Me.RaiseExceptionIfNecessary
            ' Reads slot 1, so a one-element array throws IndexOutOfRangeException here.
            Return CType(Me.results(1),csDtoQuerySqlList)
        End Get
    End Property
End Class
