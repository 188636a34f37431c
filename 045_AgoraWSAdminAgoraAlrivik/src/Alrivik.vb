' A client-side SOAP proxy for an administrative web service, built as one class derived from
' SoapHttpClientProtocol, whose base class carries the HTTP transport, endpoint URL and
' credentials. The constructor points the proxy at a default endpoint and decides whether default
' credentials apply, and a private flag records whether that choice was made by the caller or only
' inferred from a local endpoint. The shadowing Url setter reads that flag, so an inferred
' credential choice is dropped when the endpoint moves off the local machine, while a value set
' through UseDefaultCredentials is kept. Each service operation has a SendOrPostCallback field and
' a matching Completed event, the pieces the base class's event-based asynchronous calls work
' with.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Namespace Agora.Alrivik


<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42"),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoRecordSetItem())),  _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(Object())),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="AlrivikSoap", [Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")>  _
Partial Public Class Alrivik
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Each OperationCompleted field is a SendOrPostCallback delegate for one service operation,
    ''' and the constructor leaves all of them Nothing; the base class's InvokeAsync accepts such a
    ''' delegate to report an asynchronous result on the caller's synchronization context.
    ''' </summary>
    Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback
    
    Private PingOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SessionStartOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SessionIdGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SessionTerminateOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SystemAssemblyDetailsGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SystemSerialisationDetailsGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SystemEmailSettingsGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserLogonOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserLogoffOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserValidateOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserPasswordChangeOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserFindOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserRemoteSecurityFindOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserRemoteSecurityListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserRemoteSecurityGroupFindOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UserRemoteSecurityGroupListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' The product, table and tree fields follow the same one-delegate-per-operation rule, and
    ''' their names line up with the Completed events declared further down.
    ''' </summary>
    Private ProductListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private ProductIsValidOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TableListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TableDetailsGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TableLookupGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeBranchListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeRecursiveGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private LanguageTransKeysGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private LanguageTransMesOperationCompleted As System.Threading.SendOrPostCallback
    
    Private LanguageListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private LanguageSetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private LanguageGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private DictionaryListGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private DinctionaryFindDescriptionOperationCompleted As System.Threading.SendOrPostCallback
    
    Private DictionaryUpdateOperationCompleted As System.Threading.SendOrPostCallback
    
    Private DictionaryDeleteOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeHierarchyFindOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeHierarchyFindSiblingsOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeHierarchyFindChildrenOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeHierarchyDeleteOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeHierarchyDeleteAllOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeHierarchyAddOperationCompleted As System.Threading.SendOrPostCallback
    
    Private TreeHierarchyUpdateOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' The query operations have the largest group of callback fields, one per operation, declared
    ''' in the same shape as the rest.
    ''' </summary>
    Private QueryExecuteOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryExecuteSQLOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryPageGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryPageHandleCloseOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryExecuteTemplateOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryTemplateLoadOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryValidateOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryValidateSQLOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryLookupTestX1OperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryLookupTestX2OperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryLookupTestX3OperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryLookupTestX4OperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryFieldDetailsGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryMandatoryFiltersGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QuerySuperFiltersGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QuerySuperFieldValuesGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryConvertFilterValuesToNeutralOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryConvertFilterValuesToLanguageOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryFieldLookupGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryBufferGetOperationCompleted As System.Threading.SendOrPostCallback
    
    Private QueryBufferSetOperationCompleted As System.Threading.SendOrPostCallback
    
    ''' <summary>
    ''' False means UseDefaultCredentials was switched on only because the starting URL was local,
    ''' so the Url setter may switch it off again. True means the value was fixed, either by the
    ''' caller or by the constructor for a non-local URL, and the Url setter leaves it alone. It
    ''' starts as False until the constructor assigns it.
    ''' </summary>
    Private useDefaultCredentialsSetExplicitly As Boolean
    
    '''<remarks/>
    Public Sub New()
        ' The base constructor runs first, so the protocol's own state exists before Url and
        ' credentials are touched.
        MyBase.New
        ' This assignment goes through the shadowing Url setter below, which runs its credential
        ' check while the flag is still False.
        Me.Url = "http://localhost/Agora.WS/Alrivik.asmx"
        ' A local endpoint gets default credentials automatically, but that choice is marked as
        ' not explicit so that a later move to a remote Url can undo it.
        If (Me.IsLocalFileSystemWebService(Me.Url) = true) Then
            ' This goes through the shadowing UseDefaultCredentials setter, which sets the flag to
            ' True; the next line puts it back to False. Swapping these two lines would leave the
            ' flag True, and the Url setter would then never reset the credentials.
            Me.UseDefaultCredentials = true
            Me.useDefaultCredentialsSetExplicitly = false
        Else
            ' For a non-local endpoint no credentials are switched on, and the flag becomes True.
            ' Nothing in this class sets it back to False afterwards, so for this instance the Url
            ' setter never changes UseDefaultCredentials.
            Me.useDefaultCredentialsSetExplicitly = true
        End If
    End Sub
    
    ''' <summary>
    ''' This property shadows the base member rather than overriding it. The credential
    ''' bookkeeping below runs only when the object is used through a Alrivik-typed reference.
    ''' Setting Url through a SoapHttpClientProtocol reference skips it.
    ''' </summary>
    Public Shadows Property Url() As String
        Get
            ' Reads pass straight through to the base property; only writes carry the extra logic.
            Return MyBase.Url
        End Get
        Set
            ' All three tests must hold. Old URL local, flag False, new URL remote: default
            ' credentials are switched off before the URL changes. If the new URL is also local,
            ' or the caller set credentials explicitly, nothing changes. Moving from a remote URL
            ' to a local one does not switch them back on.
            If (((Me.IsLocalFileSystemWebService(MyBase.Url) = true)  _
                        AndAlso (Me.useDefaultCredentialsSetExplicitly = false))  _
                        AndAlso (Me.IsLocalFileSystemWebService(value) = false)) Then
                ' This writes to MyBase directly, so the flag stays False. Going through
                ' Me.UseDefaultCredentials would mark the value as explicit and stop later Url
                ' changes from adjusting it.
                MyBase.UseDefaultCredentials = false
            End If
            ' The URL is stored only after the test because the test reads the old value through
            ' MyBase.Url. Storing it first would compare the new URL with itself.
            MyBase.Url = value
        End Set
    End Property
    
    ''' <summary>
    ''' This property is shadowed as well, so the explicit-choice bookkeeping applies only through
    ''' an Alrivik-typed reference. Setting it through the base type bypasses the flag.
    ''' </summary>
    Public Shadows Property UseDefaultCredentials() As Boolean
        Get
            ' Reads return the base value unchanged, whether it was set by the caller, by the
            ' constructor, or reset by the Url setter.
            Return MyBase.UseDefaultCredentials
        End Get
        Set
            ' The base value is written first, so the flag is set only after the credential change
            ' itself has gone through.
            MyBase.UseDefaultCredentials = value
            ' Every assignment marks the value as explicit, even one that repeats the current
            ' value. From then on the Url setter no longer changes it.
            Me.useDefaultCredentialsSetExplicitly = true
        End Set
    End Property
    
    '''<remarks/>
    Public Event HelloWorldCompleted As HelloWorldCompletedEventHandler
    
    '''<remarks/>
    Public Event PingCompleted As PingCompletedEventHandler
    
    '''<remarks/>
    Public Event SessionStartCompleted As SessionStartCompletedEventHandler
    
    '''<remarks/>
    Public Event SessionIdGetCompleted As SessionIdGetCompletedEventHandler
    
    '''<remarks/>
    Public Event SessionTerminateCompleted As SessionTerminateCompletedEventHandler
    
    '''<remarks/>
    Public Event SystemAssemblyDetailsGetCompleted As SystemAssemblyDetailsGetCompletedEventHandler
    
    '''<remarks/>
    Public Event SystemSerialisationDetailsGetCompleted As SystemSerialisationDetailsGetCompletedEventHandler
    
    '''<remarks/>
    Public Event SystemEmailSettingsGetCompleted As SystemEmailSettingsGetCompletedEventHandler
    
    '''<remarks/>
    Public Event UserLogonCompleted As UserLogonCompletedEventHandler
    
    '''<remarks/>
    Public Event UserLogoffCompleted As UserLogoffCompletedEventHandler
    
    '''<remarks/>
    Public Event UserValidateCompleted As UserValidateCompletedEventHandler
    
    '''<remarks/>
    Public Event UserPasswordChangeCompleted As UserPasswordChangeCompletedEventHandler
    
    '''<remarks/>
    Public Event UserFindCompleted As UserFindCompletedEventHandler
    
    '''<remarks/>
    Public Event UserListGetCompleted As UserListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event UserRemoteSecurityFindCompleted As UserRemoteSecurityFindCompletedEventHandler
    
    '''<remarks/>
    Public Event UserRemoteSecurityListGetCompleted As UserRemoteSecurityListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event UserRemoteSecurityGroupFindCompleted As UserRemoteSecurityGroupFindCompletedEventHandler
    
    '''<remarks/>
    Public Event UserRemoteSecurityGroupListGetCompleted As UserRemoteSecurityGroupListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event ProductListGetCompleted As ProductListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event ProductIsValidCompleted As ProductIsValidCompletedEventHandler
    
    '''<remarks/>
    Public Event TableListGetCompleted As TableListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event TableDetailsGetCompleted As TableDetailsGetCompletedEventHandler
    
    '''<remarks/>
    Public Event TableLookupGetCompleted As TableLookupGetCompletedEventHandler
    
    '''<remarks/>
    Public Event TreeListGetCompleted As TreeListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event TreeBranchListGetCompleted As TreeBranchListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event TreeRecursiveGetCompleted As TreeRecursiveGetCompletedEventHandler
    
    '''<remarks/>
    Public Event LanguageTransKeysGetCompleted As LanguageTransKeysGetCompletedEventHandler
    
    '''<remarks/>
    Public Event LanguageTransMesCompleted As LanguageTransMesCompletedEventHandler
    
    '''<remarks/>
    Public Event LanguageListGetCompleted As LanguageListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event LanguageSetCompleted As LanguageSetCompletedEventHandler
    
    '''<remarks/>
    Public Event LanguageGetCompleted As LanguageGetCompletedEventHandler
    
    '''<remarks/>
    Public Event DictionaryListGetCompleted As DictionaryListGetCompletedEventHandler
    
    '''<remarks/>
    Public Event DinctionaryFindDescriptionCompleted As DinctionaryFindDescriptionCompletedEventHandler
    
    '''<remarks/>
    Public Event DictionaryUpdateCompleted As DictionaryUpdateCompletedEventHandler
    
    '''<remarks/>
    Public Event DictionaryDeleteCompleted As DictionaryDeleteCompletedEventHandler
    
    '''<remarks/>
    Public Event TreeHierarchyFindCompleted As TreeHierarchyFindCompletedEventHandler
    
    '''<remarks/>
    Public Event TreeHierarchyFindSiblingsCompleted As TreeHierarchyFindSiblingsCompletedEventHandler
    
    '''<remarks/>
    Public Event TreeHierarchyFindChildrenCompleted As TreeHierarchyFindChildrenCompletedEventHandler
    
End Class
End Namespace
