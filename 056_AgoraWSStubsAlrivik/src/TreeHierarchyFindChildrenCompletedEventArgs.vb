' Exposes three results of an asynchronous child search: a csDtoTreeHierarchyList from slot 0 and
' two Integers, Category and ParentID, from slots 1 and 2. Every getter runs the base check, so
' all three throw once the call has an error or was cancelled.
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
Public Class TreeHierarchyFindChildrenCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    '''<remarks/>
    Public ReadOnly Property Result() As csDtoTreeHierarchyList
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),csDtoTreeHierarchyList)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property Category() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' CType converts loosely: Nothing becomes 0 and a numeric string such as "7" becomes
            ' 7.
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ParentID() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),Integer)
        End Get
    End Property
End Class
