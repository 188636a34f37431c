' Builds one root object that groups the engine client, the web service stubs and a set of feature
' objects. Each feature object is created with the root and then handed a reference back to it, so
' the features reach one another and the engine through that shared root.
Imports Agora.Engine
Imports Agora.WS.Stubs.IntelliSync
Imports System.Windows.Forms

Public Class csAgora
    Public LocalClient As Agora.Engine.csAgora
    Public WebService As Agora.WS.Stubs.Alrivik.Alrivik
    Public WebServiceAdmin As Agora.WS.Stubs.Admin.Admin

    Public System As New csSystem
    Public Debug As New csDebug
    Public Culture As New csCulture
    Public Library As New csLibrary
    Public Users As New csUsers
    Public UserProfile As New csUserProfile
    Public RemoteSecurity As New csRemoteSecurity
    Public SecurityView As New csSecurityView
    Public TreeHierarchy As New csTreeHierarchy
    Public Dictionary As New csDictionary
    Public Store As New csStore
    Public Fenteno As New csFenteno

    ''' <summary>
    ''' Each Initialize call receives Me, so every initialized feature object shares this instance;
    ''' Dictionary is initialized before TreeHierarchy.
    ''' </summary>
    Public Sub New()
        System.Initialize(Me)
        Debug.Initialize(Me)
        Culture.Initialize(Me)
        Library.Initialize(Me)
        Users.Initialize(Me)
        UserProfile.Initialize(Me)
        RemoteSecurity.Initialize(Me)
        SecurityView.Initialize(Me)
        Dictionary.Initialize(Me)
        TreeHierarchy.Initialize(Me)
    End Sub
End Class
Public Class csFenteno
    Public Product As csFentenoProduct
    Public Table As csFentenoTable
    Public Query As csFentenoQuery
    Public Tree As csFentenoTree
    Public Category As csFentenoCategory
    Public System As csAlriVikystem
End Class
