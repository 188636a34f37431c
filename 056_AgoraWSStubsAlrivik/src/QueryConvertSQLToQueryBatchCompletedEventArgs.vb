' Delivers the outcome of an asynchronous batch SQL-to-query conversion as three typed views over
' one object array: feedback in slot 0, a csDtoQuerySqlList in slot 1 and a csDtoQueryList in slot
' 2. Every getter runs the base check first. That check throws a TargetInvocationException
' wrapping Error, or an InvalidOperationException when Cancelled is set.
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
Public Class QueryConvertSQLToQueryBatchCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    ''' <summary>
    ''' Friend limits construction to this assembly; the base constructor records Error, Cancelled
    ''' and UserState before the array is attached.
    ''' </summary>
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
    Public ReadOnly Property pQuerySqlList() As csDtoQuerySqlList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),csDtoQuerySqlList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property pQueryList() As csDtoQueryList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),csDtoQueryList)
        End Get
    End Property
End Class
