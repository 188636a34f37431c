' Carries the outcome of an asynchronous batch SQL execution, exposing a csDtoRecordSetList from
' slot 0 and a csDtoQuerySqlList from slot 1. Both read the same array and call
' RaiseExceptionIfNecessary first, so neither can be reached after an error or cancellation.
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
Public Class QueryExecuteSQLBatchCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' The base constructor runs first and sets Error, Cancelled and UserState, which the getters'
    ''' check relies on.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoRecordSetList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoRecordSetList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property QuerySqlList() As csDtoQuerySqlList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),csDtoQuerySqlList)
        End Get
    End Property
End Class
