' Exposes three results of an asynchronous sibling search: a csDtoTreeHierarchyList from slot 0,
' Category from slot 1 and ParentID from slot 2. Each property rereads the shared array after the
' base check, which throws for a failed or cancelled call.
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
Public Class TreeHierarchyFindSiblingsCompletedEventArgs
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
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    '''<remarks/>
    Public ReadOnly Property ParentID() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            ' Nothing in slot 2 converts to 0, which reads the same as a real ParentID of 0.
            Return CType(Me.results(2),Integer)
        End Get
    End Property
End Class
