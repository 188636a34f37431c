Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

' The Alrivik web-service client proxy (taken from the fullest copy of this proxy, 053's Agora/WS/Fenteno).
Namespace Sample1.Agora.WS

    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(csDtoRecordSetItem())), _
      System.Xml.Serialization.XmlIncludeAttribute(GetType(Object())), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Web.Services.WebServiceBindingAttribute(Name:="AlrivikSoap", [Namespace]:="http://www.vendor.example/Agora.WS/Alrivik")> _
    Partial Public Class Alrivik
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

        ''' <summary>
        ''' One callback field per web method, each a SendOrPostCallback: the delegate shape
        ''' SynchronizationContext.Post and Send accept, taking a single Object state argument.
        ''' These are private instance fields, so every proxy instance holds its own set.
        ''' </summary>
        Private QuerySuperFieldValuesGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertFilterValuesToNeutralOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertDescriptionsToCodePathsOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertFilterValuesToLanguageOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFieldLookupGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryBufferGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryBufferSetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemAddOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemsAddOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFilterItemAddOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFilterItemDeleteOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemDeleteOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemsDeleteOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The sort operations come as a family: New, ModeChange, MoveNext, MoveNextMultiple,
        ''' MovePrevious, MovePreviousMultiple and Cancel. Each has its own callback field, so
        ''' completion of one kind is tracked apart from the others.
        ''' </summary>
        Private QueryOutputItemSortNewOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemSortModeChangeOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemSortMoveNextOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemSortMoveNextMultipleOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemSortMovePreviousOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemSortMovePreviousMultipleOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemSortCancelOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryUpdateSqlWithReferenceValuesOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryUpdateSqlWithReferenceNamesOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryGetReferenceNamesOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The ServerRegister group covers record set, record get, list get, value get, value set
        ''' and delete. Each is a separate operation with its own completion slot, so a value set
        ''' and a value get can be outstanding at the same time.
        ''' </summary>
        Private ServerRegisterRecordSetOperationCompleted As System.Threading.SendOrPostCallback

        Private ServerRegisterRecordGetOperationCompleted As System.Threading.SendOrPostCallback

        Private ServerRegisterListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private ServerRegisterValueGetOperationCompleted As System.Threading.SendOrPostCallback

        Private ServerRegisterValueSetOperationCompleted As System.Threading.SendOrPostCallback

        Private ServerRegisterDeleteOperationCompleted As System.Threading.SendOrPostCallback

        Private HelloWorldOperationCompleted As System.Threading.SendOrPostCallback

        Private PingOperationCompleted As System.Threading.SendOrPostCallback

        Private VersionBuildOperationCompleted As System.Threading.SendOrPostCallback

        Private VersionFentenoBaseOperationCompleted As System.Threading.SendOrPostCallback

        Private ResetOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The session operations (start, validity check, id get, terminate) each keep a separate
        ''' callback, in the same way as the user logon and logoff operations below.
        ''' </summary>
        Private SessionStartOperationCompleted As System.Threading.SendOrPostCallback

        Private SessionIsValidOperationCompleted As System.Threading.SendOrPostCallback

        Private SessionIdGetOperationCompleted As System.Threading.SendOrPostCallback

        Private SessionTerminateOperationCompleted As System.Threading.SendOrPostCallback

        Private SystemAssemblyDetailsGetOperationCompleted As System.Threading.SendOrPostCallback

        Private SystemSerialisationDetailsGetOperationCompleted As System.Threading.SendOrPostCallback

        Private SystemEmailSettingsGetOperationCompleted As System.Threading.SendOrPostCallback

        Private SystemDataLinkSettingsGetOperationCompleted As System.Threading.SendOrPostCallback

        Private SystemDataLinkSettingsSetOperationCompleted As System.Threading.SendOrPostCallback

        Private UserLogonOperationCompleted As System.Threading.SendOrPostCallback

        Private UserSingleSignOnHashOperationCompleted As System.Threading.SendOrPostCallback

        Private UserLogoffOperationCompleted As System.Threading.SendOrPostCallback

        Private UserValidateOperationCompleted As System.Threading.SendOrPostCallback

        Private UserPasswordChangeOperationCompleted As System.Threading.SendOrPostCallback

        Private UserFindOperationCompleted As System.Threading.SendOrPostCallback

        Private UserListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private UserRemoteSecurityFindOperationCompleted As System.Threading.SendOrPostCallback

        Private UserRemoteSecurityListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private UserRemoteSecurityGroupFindOperationCompleted As System.Threading.SendOrPostCallback

        Private UserRemoteSecurityGroupListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private ProductListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private ProductFindOperationCompleted As System.Threading.SendOrPostCallback

        Private ProductIsValidOperationCompleted As System.Threading.SendOrPostCallback

        Private ProductDirectoryListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private ProductDirectoryDetailsGetOperationCompleted As System.Threading.SendOrPostCallback

        Private ProductDirectoryComparisonOperationCompleted As System.Threading.SendOrPostCallback

        Private ProductDirectoryImageGetOperationCompleted As System.Threading.SendOrPostCallback

        Private ProductDirectoryImageSetOperationCompleted As System.Threading.SendOrPostCallback

        Private TableListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private TableDetailsGetOperationCompleted As System.Threading.SendOrPostCallback

        Private TableLookupGetOperationCompleted As System.Threading.SendOrPostCallback

        Private TableLookupHiddenGetOperationCompleted As System.Threading.SendOrPostCallback

        Private TreeListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private TreeBranchListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private TreeRecursiveGetOperationCompleted As System.Threading.SendOrPostCallback

        Private LanguageTransKeysGetOperationCompleted As System.Threading.SendOrPostCallback

        Private LanguageTransMesOperationCompleted As System.Threading.SendOrPostCallback

        Private LanguageListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private LanguageSetOperationCompleted As System.Threading.SendOrPostCallback

        Private LanguageGetOperationCompleted As System.Threading.SendOrPostCallback

        Private DictionaryListGetOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The stem here is DinctionaryFindDescription, not DictionaryFindDescription. Any event or
        ''' method paired with this field by name has to use the same spelling.
        ''' </summary>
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
        ''' The execute operations come in single and Batch forms for both query and SQL input. Each
        ''' form has its own callback field, so a batch run and a single run complete independently.
        ''' </summary>
        Private QueryExecuteOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryExecuteBatchOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryExecuteSQLOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryExecuteSQLBatchOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryLookupSQLGroupingOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryPageGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryPageHandleCloseOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryExecuteTemplateOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryTemplateLoadOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryValidateOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryValidateAndCleanOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryValidateSQLOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertQueryToSQLOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertSQLToQueryOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertSQLToQueryBatchOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertSQLToQueryNoValidationOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertSQLToQueryNoValidationBatchOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupDynamicListOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupFixedListOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupPeriodListOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupDateListOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupHierarchyListOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFieldDetailsGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFieldDetailsListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryMandatoryFiltersGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QuerySuperFiltersGetOperationCompleted As System.Threading.SendOrPostCallback

        '''<remarks/>
        Public Sub New()
            ' VB requires the base constructor call to be the first statement. It sets up
            ' SoapHttpClientProtocol's state before Url is assigned.
            MyBase.New()
            ' The default endpoint is the web-service URL setting (Sample1.exe.config), so a run
            ' is pointed at another service without a rebuild. Each request is sent to whatever
            ' Url holds when it is made.
            Me.Url = Global.Sample1.Properties.Settings.Default.Sample1_Agora_WS_Alrivik
        End Sub

        '''<remarks/>
        Public Event QuerySuperFieldValuesGetCompleted As QuerySuperFieldValuesGetCompletedEventHandler

        '''<remarks/>
        Public Event QueryConvertFilterValuesToNeutralCompleted As QueryConvertFilterValuesToNeutralCompletedEventHandler

        '''<remarks/>
        Public Event QueryConvertDescriptionsToCodePathsCompleted As QueryConvertDescriptionsToCodePathsCompletedEventHandler

        '''<remarks/>
        Public Event QueryConvertFilterValuesToLanguageCompleted As QueryConvertFilterValuesToLanguageCompletedEventHandler

        '''<remarks/>
        Public Event QueryFieldLookupGetCompleted As QueryFieldLookupGetCompletedEventHandler

        '''<remarks/>
        Public Event QueryBufferGetCompleted As QueryBufferGetCompletedEventHandler

        '''<remarks/>
        Public Event QueryBufferSetCompleted As QueryBufferSetCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemAddCompleted As QueryOutputItemAddCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemsAddCompleted As QueryOutputItemsAddCompletedEventHandler

        '''<remarks/>
        Public Event QueryFilterItemAddCompleted As QueryFilterItemAddCompletedEventHandler

        '''<remarks/>
        Public Event QueryFilterItemDeleteCompleted As QueryFilterItemDeleteCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemDeleteCompleted As QueryOutputItemDeleteCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemsDeleteCompleted As QueryOutputItemsDeleteCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemSortNewCompleted As QueryOutputItemSortNewCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemSortModeChangeCompleted As QueryOutputItemSortModeChangeCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemSortMoveNextCompleted As QueryOutputItemSortMoveNextCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemSortMoveNextMultipleCompleted As QueryOutputItemSortMoveNextMultipleCompletedEventHandler

        '''<remarks/>
        Public Event QueryOutputItemSortMovePreviousCompleted As QueryOutputItemSortMovePreviousCompletedEventHandler


        ''' <summary>
        ''' Each event below is raised when the matching asynchronous call completes. In Visual
        ''' Basic, raising an event that has no handlers does nothing, so the result of a call with
        ''' no subscriber is discarded without any error. Attach handlers before starting a call:
        ''' one that completes before AddHandler runs is not delivered again. This client holds a
        ''' reference to every attached handler, which keeps the subscribing form or object alive
        ''' for as long as the client lives. Detach handlers with RemoveHandler when the subscriber
        ''' is done with them.
        ''' </summary>
        Public Event QueryOutputItemSortMovePreviousMultipleCompleted As QueryOutputItemSortMovePreviousMultipleCompletedEventHandler

        Public Event QueryOutputItemSortCancelCompleted As QueryOutputItemSortCancelCompletedEventHandler

        Public Event QueryUpdateSqlWithReferenceValuesCompleted As QueryUpdateSqlWithReferenceValuesCompletedEventHandler

        Public Event QueryUpdateSqlWithReferenceNamesCompleted As QueryUpdateSqlWithReferenceNamesCompletedEventHandler

        Public Event ResetCompleted As ResetCompletedEventHandler

        Public Event SessionStartCompleted As SessionStartCompletedEventHandler

        Public Event SessionIsValidCompleted As SessionIsValidCompletedEventHandler

        Public Event SessionIdGetCompleted As SessionIdGetCompletedEventHandler

        Public Event SessionTerminateCompleted As SessionTerminateCompletedEventHandler

        Public Event SystemAssemblyDetailsGetCompleted As SystemAssemblyDetailsGetCompletedEventHandler

        Public Event SystemSerialisationDetailsGetCompleted As SystemSerialisationDetailsGetCompletedEventHandler

        Public Event SystemEmailSettingsGetCompleted As SystemEmailSettingsGetCompletedEventHandler

        Public Event SystemDataLinkSettingsGetCompleted As SystemDataLinkSettingsGetCompletedEventHandler

        Public Event SystemDataLinkSettingsSetCompleted As SystemDataLinkSettingsSetCompletedEventHandler

        Public Event UserLogonCompleted As UserLogonCompletedEventHandler

        Public Event UserSingleSignOnHashCompleted As UserSingleSignOnHashCompletedEventHandler

        Public Event UserLogoffCompleted As UserLogoffCompletedEventHandler

        Public Event UserValidateCompleted As UserValidateCompletedEventHandler

        Public Event UserPasswordChangeCompleted As UserPasswordChangeCompletedEventHandler

        Public Event UserFindCompleted As UserFindCompletedEventHandler

        Public Event UserListGetCompleted As UserListGetCompletedEventHandler

        Public Event UserRemoteSecurityFindCompleted As UserRemoteSecurityFindCompletedEventHandler

        Public Event UserRemoteSecurityListGetCompleted As UserRemoteSecurityListGetCompletedEventHandler

        Public Event UserRemoteSecurityGroupFindCompleted As UserRemoteSecurityGroupFindCompletedEventHandler

        Public Event UserRemoteSecurityGroupListGetCompleted As UserRemoteSecurityGroupListGetCompletedEventHandler

        Public Event ProductListGetCompleted As ProductListGetCompletedEventHandler

        Public Event ProductFindCompleted As ProductFindCompletedEventHandler

        Public Event ProductIsValidCompleted As ProductIsValidCompletedEventHandler

        Public Event ProductDirectoryListGetCompleted As ProductDirectoryListGetCompletedEventHandler

        Public Event ProductDirectoryDetailsGetCompleted As ProductDirectoryDetailsGetCompletedEventHandler

        Public Event ProductDirectoryComparisonCompleted As ProductDirectoryComparisonCompletedEventHandler

        Public Event ProductDirectoryImageGetCompleted As ProductDirectoryImageGetCompletedEventHandler

        Public Event ProductDirectoryImageSetCompleted As ProductDirectoryImageSetCompletedEventHandler

        Public Event TableListGetCompleted As TableListGetCompletedEventHandler

        Public Event TableDetailsGetCompleted As TableDetailsGetCompletedEventHandler

        Public Event TableLookupGetCompleted As TableLookupGetCompletedEventHandler

        Public Event TableLookupHiddenGetCompleted As TableLookupHiddenGetCompletedEventHandler

        Public Event TreeListGetCompleted As TreeListGetCompletedEventHandler

        Public Event TreeBranchListGetCompleted As TreeBranchListGetCompletedEventHandler

        Public Event TreeRecursiveGetCompleted As TreeRecursiveGetCompletedEventHandler

        Public Event LanguageTransKeysGetCompleted As LanguageTransKeysGetCompletedEventHandler

        Public Event LanguageTransMesCompleted As LanguageTransMesCompletedEventHandler

        Public Event LanguageListGetCompleted As LanguageListGetCompletedEventHandler

        Public Event LanguageSetCompleted As LanguageSetCompletedEventHandler

        Public Event LanguageGetCompleted As LanguageGetCompletedEventHandler

        Public Event DictionaryListGetCompleted As DictionaryListGetCompletedEventHandler

        Public Event DinctionaryFindDescriptionCompleted As DinctionaryFindDescriptionCompletedEventHandler

        Public Event DictionaryUpdateCompleted As DictionaryUpdateCompletedEventHandler

        Public Event DictionaryDeleteCompleted As DictionaryDeleteCompletedEventHandler

        Public Event TreeHierarchyFindCompleted As TreeHierarchyFindCompletedEventHandler

        Public Event TreeHierarchyFindSiblingsCompleted As TreeHierarchyFindSiblingsCompletedEventHandler

        ''' <summary>
        ''' Each event fires only after the matching Async call finishes, and only if a handler is
        ''' attached at that moment.
        ''' </summary>
        Public Event TreeHierarchyFindChildrenCompleted As TreeHierarchyFindChildrenCompletedEventHandler
        Public Event TreeHierarchyDeleteCompleted As TreeHierarchyDeleteCompletedEventHandler
        Public Event TreeHierarchyDeleteAllCompleted As TreeHierarchyDeleteAllCompletedEventHandler
        Public Event TreeHierarchyAddCompleted As TreeHierarchyAddCompletedEventHandler
        Public Event TreeHierarchyUpdateCompleted As TreeHierarchyUpdateCompletedEventHandler
        Public Event QueryExecuteCompleted As QueryExecuteCompletedEventHandler
        Public Event QueryExecuteBatchCompleted As QueryExecuteBatchCompletedEventHandler
        Public Event QueryExecuteSQLCompleted As QueryExecuteSQLCompletedEventHandler
        Public Event QueryExecuteSQLBatchCompleted As QueryExecuteSQLBatchCompletedEventHandler
        Public Event QueryLookupSQLGroupingCompleted As QueryLookupSQLGroupingCompletedEventHandler
        Public Event QueryPageGetCompleted As QueryPageGetCompletedEventHandler
        Public Event QueryPageHandleCloseCompleted As QueryPageHandleCloseCompletedEventHandler
        Public Event QueryExecuteTemplateCompleted As QueryExecuteTemplateCompletedEventHandler
        Public Event QueryTemplateLoadCompleted As QueryTemplateLoadCompletedEventHandler
        Public Event QueryValidateCompleted As QueryValidateCompletedEventHandler
        Public Event QueryValidateAndCleanCompleted As QueryValidateAndCleanCompletedEventHandler
        Public Event QueryValidateSQLCompleted As QueryValidateSQLCompletedEventHandler
        Public Event QueryConvertQueryToSQLCompleted As QueryConvertQueryToSQLCompletedEventHandler
        Public Event QueryConvertSQLToQueryCompleted As QueryConvertSQLToQueryCompletedEventHandler
        Public Event QueryConvertSQLToQueryBatchCompleted As QueryConvertSQLToQueryBatchCompletedEventHandler
        Public Event QueryConvertSQLToQueryNoValidationCompleted As QueryConvertSQLToQueryNoValidationCompletedEventHandler
        Public Event QueryConvertSQLToQueryNoValidationBatchCompleted As QueryConvertSQLToQueryNoValidationBatchCompletedEventHandler
        Public Event StubsQueryLookupDynamicListCompleted As StubsQueryLookupDynamicListCompletedEventHandler
        Public Event StubsQueryLookupFixedListCompleted As StubsQueryLookupFixedListCompletedEventHandler
        Public Event StubsQueryLookupPeriodListCompleted As StubsQueryLookupPeriodListCompletedEventHandler
        Public Event StubsQueryLookupDateListCompleted As StubsQueryLookupDateListCompletedEventHandler
        Public Event StubsQueryLookupHierarchyListCompleted As StubsQueryLookupHierarchyListCompletedEventHandler
        Public Event QueryFieldDetailsGetCompleted As QueryFieldDetailsGetCompletedEventHandler
        Public Event QueryFieldDetailsListGetCompleted As QueryFieldDetailsListGetCompletedEventHandler
        Public Event QueryMandatoryFiltersGetCompleted As QueryMandatoryFiltersGetCompletedEventHandler
        Public Event QuerySuperFiltersGetCompleted As QuerySuperFiltersGetCompletedEventHandler

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QuerySuperFieldValuesGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QuerySuperFieldValuesGet(ByVal SessionID As String, ByVal ProductCode As String, ByRef pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList) As csDtoQueryFeedBackList
            ' This name string must match the method's own name, because Invoke reads the SOAP
            ' action and namespaces from the attribute on the method with that name. The array
            ' must list the values in the same order as the parameters.
            Dim results() As Object = Me.Invoke("QuerySuperFieldValuesGet", New Object() {SessionID, ProductCode, pQuerySuperFieldValueList})
            ' Invoke returns the response parts in order: the return value at index 0, then each
            ' ByRef parameter in declaration order, so index 1 is the list sent back by the
            ' service. The caller's variable is replaced by this new object; the instance that was
            ' passed in is not updated in place.
            pQuerySuperFieldValueList = CType(results(1),csDtoQuerySuperFieldValueList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQuerySuperFieldValuesGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The list goes by value here. Its updated copy comes back only through the ByRef
            ' parameter of EndQuerySuperFieldValuesGet.
            Return Me.BeginInvoke("QuerySuperFieldValuesGet", New Object() {SessionID, ProductCode, pQuerySuperFieldValueList}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQuerySuperFieldValuesGet(ByVal asyncResult As System.IAsyncResult, ByRef pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList) As csDtoQueryFeedBackList
            ' EndInvoke rethrows any fault or transport error from the call. Call it once, with
            ' the IAsyncResult returned by the matching Begin method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pQuerySuperFieldValueList = CType(results(1),csDtoQuerySuperFieldValueList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QuerySuperFieldValuesGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList)
            ' Nothing goes as the user state, so handlers cannot tell two concurrent calls of this
            ' operation apart.
            Me.QuerySuperFieldValuesGetAsync(SessionID, ProductCode, pQuerySuperFieldValueList, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QuerySuperFieldValuesGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal pQuerySuperFieldValueList As csDtoQuerySuperFieldValueList, ByVal userState As Object)
            ' The callback delegate is created on first use and reused for every later call, so it
            ' is never rebuilt per request.
            If (Me.QuerySuperFieldValuesGetOperationCompleted Is Nothing) Then
                Me.QuerySuperFieldValuesGetOperationCompleted = AddressOf Me.OnQuerySuperFieldValuesGetOperationCompleted
            End If
            ' The returned list is not copied back into the argument. It arrives only in the
            ' Results of the completion event. Completion is raised through the synchronization
            ' context captured here, so in Windows Forms the handler runs on the calling UI
            ' thread.
            Me.InvokeAsync("QuerySuperFieldValuesGet", New Object() {SessionID, ProductCode, pQuerySuperFieldValueList}, Me.QuerySuperFieldValuesGetOperationCompleted, userState)
        End Sub

        Private Sub OnQuerySuperFieldValuesGetOperationCompleted(ByVal arg As Object)
            ' QuerySuperFieldValuesGetCompletedEvent is the hidden field Visual Basic creates
            ' behind the event. When no handler is attached, the result, including any error, is
            ' dropped without notice.
            If (Not (Me.QuerySuperFieldValuesGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QuerySuperFieldValuesGetCompleted(Me, New QuerySuperFieldValuesGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertFilterValuesToNeutral", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertFilterValuesToNeutral(ByVal SessionID As String, ByVal CurrentLanguage As LS_LANGUAGE, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            ' The values go in the order the service expects: session, language, then query item.
            Dim results() As Object = Me.Invoke("QueryConvertFilterValuesToNeutral", New Object() {SessionID, CurrentLanguage, pQueryItem})
            ' Index 1 holds the query item as returned with its filter values converted. It
            ' replaces the caller's object; index 0 holds the feedback list.
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryConvertFilterValuesToNeutral(ByVal SessionID As String, ByVal CurrentLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The query item goes by value. The converted item is available only from
            ' EndQueryConvertFilterValuesToNeutral.
            Return Me.BeginInvoke("QueryConvertFilterValuesToNeutral", New Object() {SessionID, CurrentLanguage, pQueryItem}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryConvertFilterValuesToNeutral(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            ' EndInvoke rethrows any error raised during the call, so the ByRef item is not
            ' assigned when it throws.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryConvertFilterValuesToNeutralAsync(ByVal SessionID As String, ByVal CurrentLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem)
            Me.QueryConvertFilterValuesToNeutralAsync(SessionID, CurrentLanguage, pQueryItem, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryConvertFilterValuesToNeutralAsync(ByVal SessionID As String, ByVal CurrentLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryConvertFilterValuesToNeutralOperationCompleted Is Nothing) Then
                Me.QueryConvertFilterValuesToNeutralOperationCompleted = AddressOf Me.OnQueryConvertFilterValuesToNeutralOperationCompleted
            End If
            ' The converted item is delivered only through the completion event's Results, not
            ' through this argument.
            Me.InvokeAsync("QueryConvertFilterValuesToNeutral", New Object() {SessionID, CurrentLanguage, pQueryItem}, Me.QueryConvertFilterValuesToNeutralOperationCompleted, userState)
        End Sub

        Private Sub OnQueryConvertFilterValuesToNeutralOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the result and any error are discarded.
            If (Not (Me.QueryConvertFilterValuesToNeutralCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertFilterValuesToNeutralCompleted(Me, New QueryConvertFilterValuesToNeutralCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertDescriptionsToCodePaths", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertDescriptionsToCodePaths(ByVal SessionID As String, ByVal SQLstatement As String, ByRef ConvertList As csDtoQueryConvertDescriptonList) As csDtoQueryFeedBackList
            ' The SQL text travels as a plain string element in the SOAP body. Only ConvertList
            ' comes back as an extra response part.
            Dim results() As Object = Me.Invoke("QueryConvertDescriptionsToCodePaths", New Object() {SessionID, SQLstatement, ConvertList})
            ' Index 1 is the convert list as sent back by the service. The caller's list is
            ' replaced, not modified in place.
            ConvertList = CType(results(1),csDtoQueryConvertDescriptonList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryConvertDescriptionsToCodePaths(ByVal SessionID As String, ByVal SQLstatement As String, ByVal ConvertList As csDtoQueryConvertDescriptonList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The list goes by value. Its updated copy comes only from
            ' EndQueryConvertDescriptionsToCodePaths.
            Return Me.BeginInvoke("QueryConvertDescriptionsToCodePaths", New Object() {SessionID, SQLstatement, ConvertList}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryConvertDescriptionsToCodePaths(ByVal asyncResult As System.IAsyncResult, ByRef ConvertList As csDtoQueryConvertDescriptonList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ConvertList = CType(results(1),csDtoQueryConvertDescriptonList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryConvertDescriptionsToCodePathsAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal ConvertList As csDtoQueryConvertDescriptonList)
            Me.QueryConvertDescriptionsToCodePathsAsync(SessionID, SQLstatement, ConvertList, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryConvertDescriptionsToCodePathsAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal ConvertList As csDtoQueryConvertDescriptonList, ByVal userState As Object)
            If (Me.QueryConvertDescriptionsToCodePathsOperationCompleted Is Nothing) Then
                Me.QueryConvertDescriptionsToCodePathsOperationCompleted = AddressOf Me.OnQueryConvertDescriptionsToCodePathsOperationCompleted
            End If
            ' The updated list arrives only in the completion event's Results.
            Me.InvokeAsync("QueryConvertDescriptionsToCodePaths", New Object() {SessionID, SQLstatement, ConvertList}, Me.QueryConvertDescriptionsToCodePathsOperationCompleted, userState)
        End Sub

        Private Sub OnQueryConvertDescriptionsToCodePathsOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the outcome of the call, including any error, is not
            ' reported anywhere.
            If (Not (Me.QueryConvertDescriptionsToCodePathsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertDescriptionsToCodePathsCompleted(Me, New QueryConvertDescriptionsToCodePathsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertFilterValuesToLanguage", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertFilterValuesToLanguage(ByVal SessionID As String, ByVal ToLanguage As LS_LANGUAGE, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryConvertFilterValuesToLanguage", New Object() {SessionID, ToLanguage, pQueryItem})
            ' Index 1 is the query item returned with its filter values in ToLanguage. It replaces
            ' the caller's object.
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryConvertFilterValuesToLanguage(ByVal SessionID As String, ByVal ToLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The item goes by value. The converted copy comes only from
            ' EndQueryConvertFilterValuesToLanguage.
            Return Me.BeginInvoke("QueryConvertFilterValuesToLanguage", New Object() {SessionID, ToLanguage, pQueryItem}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryConvertFilterValuesToLanguage(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryConvertFilterValuesToLanguageAsync(ByVal SessionID As String, ByVal ToLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem)
            Me.QueryConvertFilterValuesToLanguageAsync(SessionID, ToLanguage, pQueryItem, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryConvertFilterValuesToLanguageAsync(ByVal SessionID As String, ByVal ToLanguage As LS_LANGUAGE, ByVal pQueryItem As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryConvertFilterValuesToLanguageOperationCompleted Is Nothing) Then
                Me.QueryConvertFilterValuesToLanguageOperationCompleted = AddressOf Me.OnQueryConvertFilterValuesToLanguageOperationCompleted
            End If
            ' The converted item is returned only through the completion handler, not through this
            ' argument.
            Me.InvokeAsync("QueryConvertFilterValuesToLanguage", New Object() {SessionID, ToLanguage, pQueryItem}, Me.QueryConvertFilterValuesToLanguageOperationCompleted, userState)
        End Sub


        ''' <summary>
        ''' This handler follows the same pattern as the others. It runs only when given the
        ''' InvokeCompletedEventArgs of a finished async call, and it raises nothing without a
        ''' subscriber.
        ''' </summary>
        Private Sub OnQueryConvertFilterValuesToLanguageOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryConvertFilterValuesToLanguageCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertFilterValuesToLanguageCompleted(Me, New QueryConvertFilterValuesToLanguageCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The string passed to Invoke must be this method's own name. The protocol finds the SOAP
        ''' metadata by looking up the attributed method of that name on this class, and the Begin,
        ''' End and Async variants reuse that lookup, so renaming this function breaks all four.
        ''' With Literal use and Wrapped style, the request is one element named after the
        ''' operation, and each parameter becomes a child element named after the parameter.
        ''' Renaming SessionID, pQueryItem, pCodePath or pLookup therefore changes the message the
        ''' service receives. The action and both namespaces must match the service's contract
        ''' exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFieldLookupGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFieldLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            ' pLookup is both sent and received: its current value goes out in the request and is
            ' then replaced by the one the service returns. A SOAP fault from the service is
            ' thrown here as a SoapException.
            Dim results() As Object = Me.Invoke("QueryFieldLookupGet", New Object() {SessionID, pQueryItem, pCodePath, pLookup})
            ' The response array holds the return value at index 0, then each ByRef parameter in
            ' declaration order, so pLookup is at 1. Adding, removing or reordering ByRef
            ' parameters shifts every index after 0.
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' pLookup is taken ByVal here because only its outgoing value is needed. The value the
        ''' server returns is read back through the ByRef argument of EndQueryFieldLookupGet.
        ''' </summary>
        Public Function BeginQueryFieldLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pLookup As csDtoLookup, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFieldLookupGet", New Object() {SessionID, pQueryItem, pCodePath, pLookup}, callback, asyncState)
        End Function

        Public Function EndQueryFieldLookupGet(ByVal asyncResult As System.IAsyncResult, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            ' EndInvoke waits for the call if it has not finished. Any SOAP fault or transport
            ' error surfaces here as an exception, not in the Begin call. Each IAsyncResult should
            ' be ended only once.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryFieldLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pLookup As csDtoLookup)
            Me.QueryFieldLookupGetAsync(SessionID, pQueryItem, pCodePath, pLookup, Nothing)
        End Sub

        ''' <summary>
        ''' userState is the key CancelAsync uses to find this call. A non-Nothing userState that is
        ''' still pending on this instance is rejected. The value returned for pLookup is not
        ''' written back to the caller's variable; it arrives in the Results of the completed event
        ''' args.
        ''' </summary>
        Public Overloads Sub QueryFieldLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pLookup As csDtoLookup, ByVal userState As Object)
            ' The delegate is created on the first async call and reused for every later one on
            ' this instance.
            If (Me.QueryFieldLookupGetOperationCompleted Is Nothing) Then
                Me.QueryFieldLookupGetOperationCompleted = AddressOf Me.OnQueryFieldLookupGetOperationCompleted
            End If
            ' InvokeAsync captures the synchronization context current at this point, so the
            ' completion callback runs on that context (for example a UI thread) when there is
            ' one. Otherwise it runs on a pool thread.
            Me.InvokeAsync("QueryFieldLookupGet", New Object() {SessionID, pQueryItem, pCodePath, pLookup}, Me.QueryFieldLookupGetOperationCompleted, userState)
        End Sub

        Private Sub OnQueryFieldLookupGetOperationCompleted(ByVal arg As Object)
            ' With no subscriber nothing is raised, and the outcome of the call, including any
            ' Error, is dropped. Checking first also avoids building event args that nobody reads.
            If (Not (Me.QueryFieldLookupGetCompletedEvent) Is Nothing) Then
                ' InvokeAsync always passes its InvokeCompletedEventArgs to this callback, so the
                ' cast holds.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keeps the layout of the synchronous call: the return value at 0 and the
                ' ByRef values after it. Error and Cancelled are passed on as they are, so
                ' handlers must check them before using the results.
                RaiseEvent QueryFieldLookupGetCompleted(Me, New QueryFieldLookupGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryBufferGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryBufferGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef Buffer As String) As csDtoQueryFeedBackList
            ' Buffer's current value is sent with the request as well as being filled in from the
            ' response.
            Dim results() As Object = Me.Invoke("QueryBufferGet", New Object() {SessionID, pQueryItem, Buffer})
            ' A response carrying no buffer value leaves Buffer as Nothing, not an empty string.
            Buffer = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryBufferGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal Buffer As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryBufferGet", New Object() {SessionID, pQueryItem, Buffer}, callback, asyncState)
        End Function

        Public Function EndQueryBufferGet(ByVal asyncResult As System.IAsyncResult, ByRef Buffer As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Buffer = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryBufferGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal Buffer As String)
            Me.QueryBufferGetAsync(SessionID, pQueryItem, Buffer, Nothing)
        End Sub

        Public Overloads Sub QueryBufferGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal Buffer As String, ByVal userState As Object)
            If (Me.QueryBufferGetOperationCompleted Is Nothing) Then
                Me.QueryBufferGetOperationCompleted = AddressOf Me.OnQueryBufferGetOperationCompleted
            End If
            Me.InvokeAsync("QueryBufferGet", New Object() {SessionID, pQueryItem, Buffer}, Me.QueryBufferGetOperationCompleted, userState)
        End Sub

        Private Sub OnQueryBufferGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryBufferGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryBufferGetCompleted(Me, New QueryBufferGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryBufferSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryBufferSet(ByVal SessionID As String, ByVal Buffer As String, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryBufferSet", New Object() {SessionID, Buffer, pQueryItem})
            ' The updated query comes back through pQueryItem and replaces the caller's reference.
            ' The buffer itself is only sent, never returned.
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryBufferSet(ByVal SessionID As String, ByVal Buffer As String, ByVal pQueryItem As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The order here is SessionID, Buffer, pQueryItem, which differs from QueryBufferGet.
            ' Each array has to follow its own method's declaration.
            Return Me.BeginInvoke("QueryBufferSet", New Object() {SessionID, Buffer, pQueryItem}, callback, asyncState)
        End Function

        Public Function EndQueryBufferSet(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pQueryItem = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryBufferSetAsync(ByVal SessionID As String, ByVal Buffer As String, ByVal pQueryItem As csDtoQueryItem)
            Me.QueryBufferSetAsync(SessionID, Buffer, pQueryItem, Nothing)
        End Sub

        Public Overloads Sub QueryBufferSetAsync(ByVal SessionID As String, ByVal Buffer As String, ByVal pQueryItem As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryBufferSetOperationCompleted Is Nothing) Then
                Me.QueryBufferSetOperationCompleted = AddressOf Me.OnQueryBufferSetOperationCompleted
            End If
            Me.InvokeAsync("QueryBufferSet", New Object() {SessionID, Buffer, pQueryItem}, Me.QueryBufferSetOperationCompleted, userState)
        End Sub

        Private Sub OnQueryBufferSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryBufferSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryBufferSetCompleted(Me, New QueryBufferSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemAdd(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal codepath As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemAdd", New Object() {sessionID, query, codepath})
            ' The caller's reference is replaced with the object deserialized from the response,
            ' not updated in place. Other references to the old instance keep its pre-call state.
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemAdd(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemAdd", New Object() {sessionID, query, codepath}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemAdd(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String)
            Me.QueryOutputItemAddAsync(sessionID, query, codepath, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal userState As Object)
            If (Me.QueryOutputItemAddOperationCompleted Is Nothing) Then
                Me.QueryOutputItemAddOperationCompleted = AddressOf Me.OnQueryOutputItemAddOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemAdd", New Object() {sessionID, query, codepath}, Me.QueryOutputItemAddOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemAddCompleted(Me, New QueryOutputItemAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemsAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemsAdd(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal codepath() As String) As csDtoQueryFeedBackList
            ' All code paths in the array go in a single request, so the returned query and result
            ' list reflect the whole batch at once.
            Dim results() As Object = Me.Invoke("QueryOutputItemsAdd", New Object() {sessionID, query, codepath})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemsAdd(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemsAdd", New Object() {sessionID, query, codepath}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemsAdd(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemsAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath() As String)
            Me.QueryOutputItemsAddAsync(sessionID, query, codepath, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemsAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath() As String, ByVal userState As Object)
            If (Me.QueryOutputItemsAddOperationCompleted Is Nothing) Then
                Me.QueryOutputItemsAddOperationCompleted = AddressOf Me.OnQueryOutputItemsAddOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemsAdd", New Object() {sessionID, query, codepath}, Me.QueryOutputItemsAddOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemsAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemsAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemsAddCompleted(Me, New QueryOutputItemsAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFilterItemAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFilterItemAdd(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal codepath As String, ByRef rowIndex As Integer, ByVal isNormalFilter As Boolean) As csDtoQueryFeedBackList
            ' The array order must follow the parameter order of this attributed method, since the
            ' serializer pairs values with parameters by position, not by name.
            Dim results() As Object = Me.Invoke("QueryFilterItemAdd", New Object() {sessionID, query, codepath, rowIndex, isNormalFilter})
            query = CType(results(1),csDtoQueryItem)
            ' rowIndex goes out in the request and is then overwritten by the server's value. It
            ' sits at index 2 because query, the earlier ByRef parameter, takes index 1.
            rowIndex = CType(results(2),Integer)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryFilterItemAdd(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal rowIndex As Integer, ByVal isNormalFilter As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFilterItemAdd", New Object() {sessionID, query, codepath, rowIndex, isNormalFilter}, callback, asyncState)
        End Function

        Public Function EndQueryFilterItemAdd(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem, ByRef rowIndex As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            rowIndex = CType(results(2),Integer)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryFilterItemAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal rowIndex As Integer, ByVal isNormalFilter As Boolean)
            Me.QueryFilterItemAddAsync(sessionID, query, codepath, rowIndex, isNormalFilter, Nothing)
        End Sub

        Public Overloads Sub QueryFilterItemAddAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal codepath As String, ByVal rowIndex As Integer, ByVal isNormalFilter As Boolean, ByVal userState As Object)
            If (Me.QueryFilterItemAddOperationCompleted Is Nothing) Then
                Me.QueryFilterItemAddOperationCompleted = AddressOf Me.OnQueryFilterItemAddOperationCompleted
            End If
            Me.InvokeAsync("QueryFilterItemAdd", New Object() {sessionID, query, codepath, rowIndex, isNormalFilter}, Me.QueryFilterItemAddOperationCompleted, userState)
        End Sub

        Private Sub OnQueryFilterItemAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryFilterItemAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryFilterItemAddCompleted(Me, New QueryFilterItemAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFilterItemDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFilterItemDelete(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            ' index is sent by value and is not returned. The updated query is the only changed
            ' state handed back besides the result list.
            Dim results() As Object = Me.Invoke("QueryFilterItemDelete", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryFilterItemDelete(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFilterItemDelete", New Object() {sessionID, query, index}, callback, asyncState)
        End Function

        Public Function EndQueryFilterItemDelete(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryFilterItemDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryFilterItemDeleteAsync(sessionID, query, index, Nothing)
        End Sub

        Public Overloads Sub QueryFilterItemDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryFilterItemDeleteOperationCompleted Is Nothing) Then
                Me.QueryFilterItemDeleteOperationCompleted = AddressOf Me.OnQueryFilterItemDeleteOperationCompleted
            End If
            Me.InvokeAsync("QueryFilterItemDelete", New Object() {sessionID, query, index}, Me.QueryFilterItemDeleteOperationCompleted, userState)
        End Sub

        Private Sub OnQueryFilterItemDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryFilterItemDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryFilterItemDeleteCompleted(Me, New QueryFilterItemDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemDelete(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemDelete", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemDelete(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemDelete", New Object() {sessionID, query, index}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemDelete(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemDeleteAsync(sessionID, query, index, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemDeleteOperationCompleted Is Nothing) Then
                Me.QueryOutputItemDeleteOperationCompleted = AddressOf Me.OnQueryOutputItemDeleteOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemDelete", New Object() {sessionID, query, index}, Me.QueryOutputItemDeleteOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemDeleteCompleted(Me, New QueryOutputItemDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemsDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemsDelete(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index() As Integer) As csDtoQueryFeedBackList
            ' All indexes in the array go in a single request. The returned query reflects every
            ' deletion, not just the first.
            Dim results() As Object = Me.Invoke("QueryOutputItemsDelete", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemsDelete(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index() As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemsDelete", New Object() {sessionID, query, index}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemsDelete(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemsDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index() As Integer)
            Me.QueryOutputItemsDeleteAsync(sessionID, query, index, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemsDeleteAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index() As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemsDeleteOperationCompleted Is Nothing) Then
                Me.QueryOutputItemsDeleteOperationCompleted = AddressOf Me.OnQueryOutputItemsDeleteOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemsDelete", New Object() {sessionID, query, index}, Me.QueryOutputItemsDeleteOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemsDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemsDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemsDeleteCompleted(Me, New QueryOutputItemsDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The action string, request and response namespaces and the literal, wrapped binding must
        ''' match the service's contract exactly. A mismatch in any of them stops the server from
        ''' dispatching the call or the client from reading the reply.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortNew", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortNew(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            ' The name passed to Invoke must equal the name of this attributed method, because the
            ' SOAP metadata is looked up by that name. The array order must follow the parameter
            ' order of this method's signature.
            Dim results() As Object = Me.Invoke("QueryOutputItemSortNew", New Object() {sessionID, query, index})
            ' The response carries the in/out query after the return value, so it sits at index 1.
            ' The caller's variable is reassigned to the object read from the reply. Other
            ' references to the object passed in are not updated. If Invoke throws, this line is
            ' never reached and query keeps its old value.
            query = CType(results(1),csDtoQueryItem)
            ' Index 0 of the results array is always the method's return value. The ByRef
            ' parameters follow it in declaration order.
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' Here query is taken ByVal, so the caller's variable is never updated by this call. The
        ''' server's version of query comes back only through the ByRef argument of
        ''' EndQueryOutputItemSortNew.
        ''' </summary>
        Public Function BeginQueryOutputItemSortNew(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortNew", New Object() {sessionID, query, index}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemSortNew(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' EndInvoke blocks until the call finishes and rethrows any failure from it. Pass it
            ' the IAsyncResult returned by the matching Begin method.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The results have the same layout as in the blocking call: index 0 holds the return
            ' value and index 1 holds the updated query.
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' Passes Nothing as userState. The completed event then carries Nothing in UserState.
        ''' </summary>
        Public Overloads Sub QueryOutputItemSortNewAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortNewAsync(sessionID, query, index, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemSortNewAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            ' The callback delegate is created on the first event-based call and cached in this
            ' field. Later calls reuse the same instance instead of allocating a new one.
            If (Me.QueryOutputItemSortNewOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortNewOperationCompleted = AddressOf Me.OnQueryOutputItemSortNewOperationCompleted
            End If
            ' InvokeAsync returns without waiting. Completion is reported through the completed
            ' event, which is raised on the synchronization context that was current when this
            ' call was made. In a Windows Forms app started from the UI thread, that context is
            ' the UI thread. The query passed here is not reassigned; the updated query is only
            ' available from the event arguments.
            Me.InvokeAsync("QueryOutputItemSortNew", New Object() {sessionID, query, index}, Me.QueryOutputItemSortNewOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemSortNewOperationCompleted(ByVal arg As Object)
            ' When nothing has subscribed to QueryOutputItemSortNewCompleted, the outcome of the
            ' call is discarded, including any error.
            If (Not (Me.QueryOutputItemSortNewCompletedEvent) Is Nothing) Then
                ' The callback parameter is declared as Object, but InvokeAsync always supplies
                ' InvokeCompletedEventArgs here.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The raw results array, the error, the cancelled flag and the caller's userState
                ' are handed over unchanged. Results keeps the same layout: index 0 is the return
                ' value and index 1 is the query.
                RaiseEvent QueryOutputItemSortNewCompleted(Me, New QueryOutputItemSortNewCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Uses the same pattern as QueryOutputItemSortNew: the query is in/out, the result is a
        ''' feedback list, and index is sent without any range check on the client.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortModeChange", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortModeChange(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            ' The operation name must match this method's name exactly, and the Begin and Async
            ' variants below repeat the same literal. Renaming the method means changing all of
            ' these literals together.
            Dim results() As Object = Me.Invoke("QueryOutputItemSortModeChange", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemSortModeChange(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortModeChange", New Object() {sessionID, query, index}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemSortModeChange(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemSortModeChangeAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortModeChangeAsync(sessionID, query, index, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemSortModeChangeAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortModeChangeOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortModeChangeOperationCompleted = AddressOf Me.OnQueryOutputItemSortModeChangeOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortModeChange", New Object() {sessionID, query, index}, Me.QueryOutputItemSortModeChangeOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemSortModeChangeOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortModeChangeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortModeChangeCompleted(Me, New QueryOutputItemSortModeChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Uses the same in/out query pattern as QueryOutputItemSortNew. The client applies no
        ''' bounds check to index, so whether it is valid for a move is decided only by the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortMoveNext", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortMoveNext(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemSortMoveNext", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemSortMoveNext(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortMoveNext", New Object() {sessionID, query, index}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemSortMoveNext(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemSortMoveNextAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortMoveNextAsync(sessionID, query, index, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemSortMoveNextAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortMoveNextOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortMoveNextOperationCompleted = AddressOf Me.OnQueryOutputItemSortMoveNextOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortMoveNext", New Object() {sessionID, query, index}, Me.QueryOutputItemSortMoveNextOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemSortMoveNextOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortMoveNextCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortMoveNextCompleted(Me, New QueryOutputItemSortMoveNextCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Differs from QueryOutputItemSortMoveNext only by the count argument, which is sent
        ''' fourth. The client does not check count for zero or a negative value; the service alone
        ''' decides what they mean.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortMoveNextMultiple", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortMoveNextMultiple(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer) As csDtoQueryFeedBackList
            ' The order of the array entries (session, query, index, count) must match this
            ' method's parameter order.
            Dim results() As Object = Me.Invoke("QueryOutputItemSortMoveNextMultiple", New Object() {sessionID, query, index, count})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' Passes count in the same position as the blocking call. The updated query comes back
        ''' only through EndQueryOutputItemSortMoveNextMultiple.
        ''' </summary>
        Public Function BeginQueryOutputItemSortMoveNextMultiple(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortMoveNextMultiple", New Object() {sessionID, query, index, count}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemSortMoveNextMultiple(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemSortMoveNextMultipleAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer)
            Me.QueryOutputItemSortMoveNextMultipleAsync(sessionID, query, index, count, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemSortMoveNextMultipleAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortMoveNextMultipleOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortMoveNextMultipleOperationCompleted = AddressOf Me.OnQueryOutputItemSortMoveNextMultipleOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortMoveNextMultiple", New Object() {sessionID, query, index, count}, Me.QueryOutputItemSortMoveNextMultipleOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemSortMoveNextMultipleOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortMoveNextMultipleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortMoveNextMultipleCompleted(Me, New QueryOutputItemSortMoveNextMultipleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Uses the same in/out query pattern as QueryOutputItemSortNew.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortMovePrevious", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortMovePrevious(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemSortMovePrevious", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemSortMovePrevious(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortMovePrevious", New Object() {sessionID, query, index}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemSortMovePrevious(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemSortMovePreviousAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortMovePreviousAsync(sessionID, query, index, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemSortMovePreviousAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortMovePreviousOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortMovePreviousOperationCompleted = AddressOf Me.OnQueryOutputItemSortMovePreviousOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortMovePrevious", New Object() {sessionID, query, index}, Me.QueryOutputItemSortMovePreviousOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemSortMovePreviousOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortMovePreviousCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortMovePreviousCompleted(Me, New QueryOutputItemSortMovePreviousCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This is the mirror of QueryOutputItemSortMoveNextMultiple, and the same rule applies:
        ''' count is passed through without checks.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortMovePreviousMultiple", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortMovePreviousMultiple(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemSortMovePreviousMultiple", New Object() {sessionID, query, index, count})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemSortMovePreviousMultiple(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortMovePreviousMultiple", New Object() {sessionID, query, index, count}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemSortMovePreviousMultiple(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemSortMovePreviousMultipleAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer)
            Me.QueryOutputItemSortMovePreviousMultipleAsync(sessionID, query, index, count, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemSortMovePreviousMultipleAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal count As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortMovePreviousMultipleOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortMovePreviousMultipleOperationCompleted = AddressOf Me.OnQueryOutputItemSortMovePreviousMultipleOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortMovePreviousMultiple", New Object() {sessionID, query, index, count}, Me.QueryOutputItemSortMovePreviousMultipleOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemSortMovePreviousMultipleOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortMovePreviousMultipleCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortMovePreviousMultipleCompleted(Me, New QueryOutputItemSortMovePreviousMultipleCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Uses the same in/out query pattern as QueryOutputItemSortNew. The server's updated query
        ''' replaces the caller's reference in the blocking and End forms.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryOutputItemSortCancel", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryOutputItemSortCancel(ByVal sessionID As String, ByRef query As csDtoQueryItem, ByVal index As Integer) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryOutputItemSortCancel", New Object() {sessionID, query, index})
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryOutputItemSortCancel(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryOutputItemSortCancel", New Object() {sessionID, query, index}, callback, asyncState)
        End Function

        Public Function EndQueryOutputItemSortCancel(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryOutputItemSortCancelAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer)
            Me.QueryOutputItemSortCancelAsync(sessionID, query, index, Nothing)
        End Sub

        Public Overloads Sub QueryOutputItemSortCancelAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal index As Integer, ByVal userState As Object)
            If (Me.QueryOutputItemSortCancelOperationCompleted Is Nothing) Then
                Me.QueryOutputItemSortCancelOperationCompleted = AddressOf Me.OnQueryOutputItemSortCancelOperationCompleted
            End If
            Me.InvokeAsync("QueryOutputItemSortCancel", New Object() {sessionID, query, index}, Me.QueryOutputItemSortCancelOperationCompleted, userState)
        End Sub

        Private Sub OnQueryOutputItemSortCancelOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryOutputItemSortCancelCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryOutputItemSortCancelCompleted(Me, New QueryOutputItemSortCancelCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The sql text is in/out. The rewritten text replaces the caller's string, and the
        ''' returned feedback list reports the outcome.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryUpdateSqlWithReferenceValues", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryUpdateSqlWithReferenceValues(ByVal sessionID As String, ByRef sql As String, ByVal referenceName() As String, ByVal referenceValue() As String) As csDtoQueryFeedBackList
            ' The names and values go out as two separate arrays, and the client does not check
            ' that their lengths match. Either array may be Nothing; what the service does in that
            ' case is decided on the server.
            Dim results() As Object = Me.Invoke("QueryUpdateSqlWithReferenceValues", New Object() {sessionID, sql, referenceName, referenceValue})
            ' The rewritten SQL is read from index 1, after the feedback list at index 0. If the
            ' call throws, the caller's sql is left unchanged.
            sql = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' sql is taken ByVal here. The rewritten text is only available through
        ''' EndQueryUpdateSqlWithReferenceValues.
        ''' </summary>
        Public Function BeginQueryUpdateSqlWithReferenceValues(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal referenceValue() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryUpdateSqlWithReferenceValues", New Object() {sessionID, sql, referenceName, referenceValue}, callback, asyncState)
        End Function

        Public Function EndQueryUpdateSqlWithReferenceValues(ByVal asyncResult As System.IAsyncResult, ByRef sql As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The result layout matches the blocking call: index 1 holds the rewritten SQL.
            sql = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryUpdateSqlWithReferenceValuesAsync(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal referenceValue() As String)
            Me.QueryUpdateSqlWithReferenceValuesAsync(sessionID, sql, referenceName, referenceValue, Nothing)
        End Sub

        Public Overloads Sub QueryUpdateSqlWithReferenceValuesAsync(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal referenceValue() As String, ByVal userState As Object)
            If (Me.QueryUpdateSqlWithReferenceValuesOperationCompleted Is Nothing) Then
                Me.QueryUpdateSqlWithReferenceValuesOperationCompleted = AddressOf Me.OnQueryUpdateSqlWithReferenceValuesOperationCompleted
            End If
            ' The array order (session, sql, names, values) must match the parameter order of
            ' QueryUpdateSqlWithReferenceValues.
            Me.InvokeAsync("QueryUpdateSqlWithReferenceValues", New Object() {sessionID, sql, referenceName, referenceValue}, Me.QueryUpdateSqlWithReferenceValuesOperationCompleted, userState)
        End Sub

        Private Sub OnQueryUpdateSqlWithReferenceValuesOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryUpdateSqlWithReferenceValuesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryUpdateSqlWithReferenceValuesCompleted(Me, New QueryUpdateSqlWithReferenceValuesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Takes only the session and the sql text. The text is in/out, and whatever the service
        ''' sends back overwrites the caller's string in the blocking and End forms.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryUpdateSqlWithReferenceNames", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryUpdateSqlWithReferenceNames(ByVal sessionID As String, ByRef sql As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.Invoke("QueryUpdateSqlWithReferenceNames", New Object() {sessionID, sql})
            ' Index 1 holds the SQL text returned by the service. Index 0 holds the feedback list.
            sql = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryUpdateSqlWithReferenceNames(ByVal sessionID As String, ByVal sql As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryUpdateSqlWithReferenceNames", New Object() {sessionID, sql}, callback, asyncState)
        End Function

        Public Function EndQueryUpdateSqlWithReferenceNames(ByVal asyncResult As System.IAsyncResult, ByRef sql As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            sql = CType(results(1),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryUpdateSqlWithReferenceNamesAsync(ByVal sessionID As String, ByVal sql As String)
            Me.QueryUpdateSqlWithReferenceNamesAsync(sessionID, sql, Nothing)
        End Sub

        Public Overloads Sub QueryUpdateSqlWithReferenceNamesAsync(ByVal sessionID As String, ByVal sql As String, ByVal userState As Object)
            If (Me.QueryUpdateSqlWithReferenceNamesOperationCompleted Is Nothing) Then
                Me.QueryUpdateSqlWithReferenceNamesOperationCompleted = AddressOf Me.OnQueryUpdateSqlWithReferenceNamesOperationCompleted
            End If
            ' As with the other event-based calls, the caller's sql is not changed. The rewritten
            ' text arrives only in the results passed to
            ' QueryUpdateSqlWithReferenceNamesCompleted.
            Me.InvokeAsync("QueryUpdateSqlWithReferenceNames", New Object() {sessionID, sql}, Me.QueryUpdateSqlWithReferenceNamesOperationCompleted, userState)
        End Sub

        Private Sub OnQueryUpdateSqlWithReferenceNamesOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the rewritten SQL and any error from the call are discarded.
            If (Not (Me.QueryUpdateSqlWithReferenceNamesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryUpdateSqlWithReferenceNamesCompleted(Me, New QueryUpdateSqlWithReferenceNamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryGetReferenceNames", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryGetReferenceNames(ByVal sessionID As String, ByRef sql As String, ByRef referenceName() As String) As csDtoQueryFeedBackList
            ' Invoke finds the operation by this string among this class's methods that carry a
            ' SoapDocumentMethodAttribute, so the string must stay equal to the method name. With
            ' Literal use and Wrapped style, each parameter goes out as an XML element named after
            ' the VB parameter. Renaming sessionID, sql or referenceName therefore changes the
            ' request the server sees. Element names are case-sensitive, and this operation sends
            ' sessionID where every other operation sends SessionID.
            Dim results() As Object = Me.Invoke("QueryGetReferenceNames", New Object() {sessionID, sql, referenceName})
            ' results(0) always holds the return value, and the ByRef parameters follow in
            ' declaration order, so results(1) is sql and results(2) is referenceName. Reordering
            ' the parameters shifts these indexes. Both values are sent to the server and then
            ' overwritten with what the response carries.
            sql = CType(results(1),String)
            referenceName = CType(results(2),String())
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryGetReferenceNames(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryGetReferenceNames", New Object() {sessionID, sql, referenceName}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryGetReferenceNames(ByVal asyncResult As System.IAsyncResult, ByRef sql As String, ByRef referenceName() As String) As csDtoQueryFeedBackList
            ' The Begin call takes sql and referenceName ByVal, so the server's returned values
            ' reach the caller only through this End call's ByRef arguments. They use the same
            ' results layout as the direct call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            sql = CType(results(1),String)
            referenceName = CType(results(2),String())
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryGetReferenceNamesAsync(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String)
            ' Passing Nothing as userState leaves the call with no key to cancel it by and nothing
            ' to tell it apart from other calls in the event.
            Me.QueryGetReferenceNamesAsync(sessionID, sql, referenceName, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryGetReferenceNamesAsync(ByVal sessionID As String, ByVal sql As String, ByVal referenceName() As String, ByVal userState As Object)
            ' The delegate is created once and then reused, so repeated event-based calls do not
            ' allocate a new one. It routes completion back to
            ' OnQueryGetReferenceNamesOperationCompleted.
            If (Me.QueryGetReferenceNamesOperationCompleted Is Nothing) Then
                Me.QueryGetReferenceNamesOperationCompleted = AddressOf Me.OnQueryGetReferenceNamesOperationCompleted
            End If
            ' The event-based call sends the same three values, but the returned sql and
            ' referenceName never reach the caller's variables. They arrive only in the Results
            ' passed to the completed event.
            Me.InvokeAsync("QueryGetReferenceNames", New Object() {sessionID, sql, referenceName}, Me.QueryGetReferenceNamesOperationCompleted, userState)
        End Sub

        Private Sub OnQueryGetReferenceNamesOperationCompleted(ByVal arg As Object)
            ' With no handler attached to the event, the result is dropped, including any error. A
            ' call made without a subscriber reports a failure nowhere.
            If (Not (Me.QueryGetReferenceNamesCompletedEvent) Is Nothing) Then
                ' Results has the same layout that Invoke returns. A failure is delivered in Error
                ' instead of being thrown, and Cancelled is set when the call was cancelled
                ' through CancelAsync.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryGetReferenceNamesCompleted(Me, New QueryGetReferenceNamesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterRecordSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterRecordSet(ByVal SessionID As String, ByRef pItem As csDtoStoreServerItem) As Boolean
            ' Both the request and the response carry the item, so the response yields an item in
            ' results(1) as well as the Boolean in results(0).
            Dim results() As Object = Me.Invoke("ServerRegisterRecordSet", New Object() {SessionID, pItem})
            ' Only the caller's ByRef variable is reassigned to the item in the response. Any
            ' other reference to the object that was passed in still points at the original
            ' object.
            pItem = CType(results(1),csDtoStoreServerItem)
            ' CType unboxes results(0). The direct call blocks the calling thread until the
            ' response arrives or the Timeout inherited from SoapHttpClientProtocol runs out. A
            ' SOAP fault surfaces as a SoapException and a transport failure as a WebException, as
            ' in every direct call here.
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginServerRegisterRecordSet(ByVal SessionID As String, ByVal pItem As csDtoStoreServerItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The callback and asyncState are passed straight to BeginInvoke. The result must then
            ' be collected with EndServerRegisterRecordSet to get the Boolean, the returned item
            ' or the failure.
            Return Me.BeginInvoke("ServerRegisterRecordSet", New Object() {SessionID, pItem}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndServerRegisterRecordSet(ByVal asyncResult As System.IAsyncResult, ByRef pItem As csDtoStoreServerItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' This uses the same layout as the direct call: results(0) is the Boolean and
            ' results(1) is the returned item. The item passed to Begin is not replaced; only this
            ' ByRef argument receives the returned one.
            pItem = CType(results(1),csDtoStoreServerItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub ServerRegisterRecordSetAsync(ByVal SessionID As String, ByVal pItem As csDtoStoreServerItem)
            Me.ServerRegisterRecordSetAsync(SessionID, pItem, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ServerRegisterRecordSetAsync(ByVal SessionID As String, ByVal pItem As csDtoStoreServerItem, ByVal userState As Object)
            If (Me.ServerRegisterRecordSetOperationCompleted Is Nothing) Then
                Me.ServerRegisterRecordSetOperationCompleted = AddressOf Me.OnServerRegisterRecordSetOperationCompleted
            End If
            ' As with the direct call, the Boolean and the returned item reach the caller only
            ' through the completed event, never through the pItem that was passed in.
            Me.InvokeAsync("ServerRegisterRecordSet", New Object() {SessionID, pItem}, Me.ServerRegisterRecordSetOperationCompleted, userState)
        End Sub

        Private Sub OnServerRegisterRecordSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterRecordSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterRecordSetCompleted(Me, New ServerRegisterRecordSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterRecordGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterRecordGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As csDtoStoreServerItem
            ' Group and Code select the record on the server. This class does no checking of them
            ' and passes them on exactly as given.
            Dim results() As Object = Me.Invoke("ServerRegisterRecordGet", New Object() {SessionID, Group, Code})
            Return CType(results(0),csDtoStoreServerItem)
        End Function

        '''<remarks/>
        Public Function BeginServerRegisterRecordGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterRecordGet", New Object() {SessionID, Group, Code}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndServerRegisterRecordGet(ByVal asyncResult As System.IAsyncResult) As csDtoStoreServerItem
            ' EndInvoke rethrows any failure of the call started by BeginServerRegisterRecordGet.
            ' It must receive the IAsyncResult that Begin returned.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoStoreServerItem)
        End Function

        '''<remarks/>
        Public Overloads Sub ServerRegisterRecordGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String)
            Me.ServerRegisterRecordGetAsync(SessionID, Group, Code, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ServerRegisterRecordGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal userState As Object)
            If (Me.ServerRegisterRecordGetOperationCompleted Is Nothing) Then
                Me.ServerRegisterRecordGetOperationCompleted = AddressOf Me.OnServerRegisterRecordGetOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterRecordGet", New Object() {SessionID, Group, Code}, Me.ServerRegisterRecordGetOperationCompleted, userState)
        End Sub

        Private Sub OnServerRegisterRecordGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterRecordGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterRecordGetCompleted(Me, New ServerRegisterRecordGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterListGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As csDtoStoreServerList
            ' This takes the same three keys as ServerRegisterRecordGet, but the response is read
            ' as a csDtoStoreServerList.
            Dim results() As Object = Me.Invoke("ServerRegisterListGet", New Object() {SessionID, Group, Code})
            Return CType(results(0),csDtoStoreServerList)
        End Function

        '''<remarks/>
        Public Function BeginServerRegisterListGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterListGet", New Object() {SessionID, Group, Code}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndServerRegisterListGet(ByVal asyncResult As System.IAsyncResult) As csDtoStoreServerList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoStoreServerList)
        End Function

        '''<remarks/>
        Public Overloads Sub ServerRegisterListGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String)
            Me.ServerRegisterListGetAsync(SessionID, Group, Code, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ServerRegisterListGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal userState As Object)
            If (Me.ServerRegisterListGetOperationCompleted Is Nothing) Then
                Me.ServerRegisterListGetOperationCompleted = AddressOf Me.OnServerRegisterListGetOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterListGet", New Object() {SessionID, Group, Code}, Me.ServerRegisterListGetOperationCompleted, userState)
        End Sub

        Private Sub OnServerRegisterListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterListGetCompleted(Me, New ServerRegisterListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterValueGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterValueGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String) As String
            ' DefaultValue travels to the server with the lookup. This class does no substitution
            ' of its own and returns whatever string results(0) holds.
            Dim results() As Object = Me.Invoke("ServerRegisterValueGet", New Object() {SessionID, Group, Code, DefaultValue})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Function BeginServerRegisterValueGet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterValueGet", New Object() {SessionID, Group, Code, DefaultValue}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndServerRegisterValueGet(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub ServerRegisterValueGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String)
            Me.ServerRegisterValueGetAsync(SessionID, Group, Code, DefaultValue, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ServerRegisterValueGetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal DefaultValue As String, ByVal userState As Object)
            If (Me.ServerRegisterValueGetOperationCompleted Is Nothing) Then
                Me.ServerRegisterValueGetOperationCompleted = AddressOf Me.OnServerRegisterValueGetOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterValueGet", New Object() {SessionID, Group, Code, DefaultValue}, Me.ServerRegisterValueGetOperationCompleted, userState)
        End Sub

        Private Sub OnServerRegisterValueGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterValueGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterValueGetCompleted(Me, New ServerRegisterValueGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterValueSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterValueSet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String) As Boolean
            ' The Boolean comes from the server, and this class treats neither True nor False as
            ' an error. A caller that needs to know whether the write took effect must check the
            ' returned value.
            Dim results() As Object = Me.Invoke("ServerRegisterValueSet", New Object() {SessionID, Group, Code, Value})
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginServerRegisterValueSet(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterValueSet", New Object() {SessionID, Group, Code, Value}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndServerRegisterValueSet(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub ServerRegisterValueSetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String)
            Me.ServerRegisterValueSetAsync(SessionID, Group, Code, Value, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ServerRegisterValueSetAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal Value As String, ByVal userState As Object)
            If (Me.ServerRegisterValueSetOperationCompleted Is Nothing) Then
                Me.ServerRegisterValueSetOperationCompleted = AddressOf Me.OnServerRegisterValueSetOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterValueSet", New Object() {SessionID, Group, Code, Value}, Me.ServerRegisterValueSetOperationCompleted, userState)
        End Sub

        Private Sub OnServerRegisterValueSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterValueSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterValueSetCompleted(Me, New ServerRegisterValueSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ServerRegisterDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ServerRegisterDelete(ByVal SessionID As String, ByVal Group As String, ByVal Code As String) As Boolean
            ' As with ServerRegisterValueSet, a False result is returned rather than thrown. An
            ' exception here means the call itself failed, not that the delete was refused.
            Dim results() As Object = Me.Invoke("ServerRegisterDelete", New Object() {SessionID, Group, Code})
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginServerRegisterDelete(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ServerRegisterDelete", New Object() {SessionID, Group, Code}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndServerRegisterDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub ServerRegisterDeleteAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String)
            Me.ServerRegisterDeleteAsync(SessionID, Group, Code, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ServerRegisterDeleteAsync(ByVal SessionID As String, ByVal Group As String, ByVal Code As String, ByVal userState As Object)
            If (Me.ServerRegisterDeleteOperationCompleted Is Nothing) Then
                Me.ServerRegisterDeleteOperationCompleted = AddressOf Me.OnServerRegisterDeleteOperationCompleted
            End If
            Me.InvokeAsync("ServerRegisterDelete", New Object() {SessionID, Group, Code}, Me.ServerRegisterDeleteOperationCompleted, userState)
        End Sub

        Private Sub OnServerRegisterDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.ServerRegisterDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ServerRegisterDeleteCompleted(Me, New ServerRegisterDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/HelloWorld", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function HelloWorld() As String
            ' New Object(-1) {} is an empty array, because VB array bounds are upper bounds. The
            ' operation sends no parameters.
            Dim results() As Object = Me.Invoke("HelloWorld", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Function BeginHelloWorld(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("HelloWorld", New Object(-1) {}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndHelloWorld(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub HelloWorldAsync()
            Me.HelloWorldAsync(Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub HelloWorldAsync(ByVal userState As Object)
            If (Me.HelloWorldOperationCompleted Is Nothing) Then
                Me.HelloWorldOperationCompleted = AddressOf Me.OnHelloWorldOperationCompleted
            End If
            Me.InvokeAsync("HelloWorld", New Object(-1) {}, Me.HelloWorldOperationCompleted, userState)
        End Sub

        Private Sub OnHelloWorldOperationCompleted(ByVal arg As Object)
            If (Not (Me.HelloWorldCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent HelloWorldCompleted(Me, New HelloWorldCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/Ping", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function Ping(ByVal TestBuffer As String) As String
            ' TestBuffer is sent as the only element of the request, and whatever string the
            ' server returns is passed straight back.
            Dim results() As Object = Me.Invoke("Ping", New Object() {TestBuffer})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Function BeginPing(ByVal TestBuffer As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Ping", New Object() {TestBuffer}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndPing(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub PingAsync(ByVal TestBuffer As String)
            Me.PingAsync(TestBuffer, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub PingAsync(ByVal TestBuffer As String, ByVal userState As Object)
            If (Me.PingOperationCompleted Is Nothing) Then
                Me.PingOperationCompleted = AddressOf Me.OnPingOperationCompleted
            End If
            Me.InvokeAsync("Ping", New Object() {TestBuffer}, Me.PingOperationCompleted, userState)
        End Sub

        Private Sub OnPingOperationCompleted(ByVal arg As Object)
            If (Not (Me.PingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent PingCompleted(Me, New PingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/VersionBuild", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VersionBuild() As String
            ' This takes no parameters. The server's string in results(0) is returned as is.
            Dim results() As Object = Me.Invoke("VersionBuild", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Function BeginVersionBuild(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VersionBuild", New Object(-1) {}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndVersionBuild(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub VersionBuildAsync()
            Me.VersionBuildAsync(Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub VersionBuildAsync(ByVal userState As Object)
            If (Me.VersionBuildOperationCompleted Is Nothing) Then
                Me.VersionBuildOperationCompleted = AddressOf Me.OnVersionBuildOperationCompleted
            End If
            Me.InvokeAsync("VersionBuild", New Object(-1) {}, Me.VersionBuildOperationCompleted, userState)
        End Sub

        Private Sub OnVersionBuildOperationCompleted(ByVal arg As Object)
            If (Not (Me.VersionBuildCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VersionBuildCompleted(Me, New VersionBuildCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/VersionFentenoBase", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function VersionFentenoBase() As String
            ' This takes no parameters, like VersionBuild, but names a separate server operation
            ' with its own SOAP action.
            Dim results() As Object = Me.Invoke("VersionFentenoBase", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Function BeginVersionFentenoBase(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("VersionFentenoBase", New Object(-1) {}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndVersionFentenoBase(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub VersionFentenoBaseAsync()
            Me.VersionFentenoBaseAsync(Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub VersionFentenoBaseAsync(ByVal userState As Object)
            If (Me.VersionFentenoBaseOperationCompleted Is Nothing) Then
                Me.VersionFentenoBaseOperationCompleted = AddressOf Me.OnVersionFentenoBaseOperationCompleted
            End If
            Me.InvokeAsync("VersionFentenoBase", New Object(-1) {}, Me.VersionFentenoBaseOperationCompleted, userState)
        End Sub

        Private Sub OnVersionFentenoBaseOperationCompleted(ByVal arg As Object)
            If (Not (Me.VersionFentenoBaseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent VersionFentenoBaseCompleted(Me, New VersionFentenoBaseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' These events fire only for the matching *Async methods, never for the direct or
        ''' Begin/End calls. InvokeAsync posts completion through the synchronization context that
        ''' was current when the call started. A call started on a UI thread therefore raises its
        ''' event on that thread.
        ''' </summary>
        Public Shadows Event QueryGetReferenceNamesCompleted As QueryGetReferenceNamesCompletedEventHandler

        Public Shadows Event ServerRegisterRecordSetCompleted As ServerRegisterRecordSetCompletedEventHandler

        Public Shadows Event ServerRegisterRecordGetCompleted As ServerRegisterRecordGetCompletedEventHandler

        Public Shadows Event ServerRegisterListGetCompleted As ServerRegisterListGetCompletedEventHandler

        Public Shadows Event ServerRegisterValueGetCompleted As ServerRegisterValueGetCompletedEventHandler

        Public Shadows Event ServerRegisterValueSetCompleted As ServerRegisterValueSetCompletedEventHandler

        Public Shadows Event ServerRegisterDeleteCompleted As ServerRegisterDeleteCompletedEventHandler

        Public Shadows Event HelloWorldCompleted As HelloWorldCompletedEventHandler

        Public Shadows Event PingCompleted As PingCompletedEventHandler

        Public Shadows Event VersionBuildCompleted As VersionBuildCompletedEventHandler

        Public Shadows Event VersionFentenoBaseCompleted As VersionFentenoBaseCompletedEventHandler


        ''' <summary>
        ''' The action URI and namespaces must match the service contract exactly. Invoke finds this
        ''' attribute through the method name string it is given, so every "Reset" literal below
        ''' must stay equal to this Sub's name. With wrapped literal binding, each parameter name
        ''' becomes an element name in the request, so renaming Password changes what the service
        ''' receives.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/Reset", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub Reset(ByVal Password As String)
            ' There is no return value and no ByRef argument, so the result array is not read. A
            ' fault from the service comes back as an exception thrown from this call.
            Me.Invoke("Reset", New Object() {Password})
        End Sub

        ''' <summary>
        ''' This returns at once and does not wait for the service. EndReset must be called with the
        ''' returned IAsyncResult to finish the call and see any failure.
        ''' </summary>
        Public Function BeginReset(ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("Reset", New Object() {Password}, callback, asyncState)
        End Function

        Public Sub EndReset(ByVal asyncResult As System.IAsyncResult)
            ' Any failure of the call started by BeginReset is raised here, not in BeginReset.
            Me.EndInvoke(asyncResult)
        End Sub

        Public Overloads Sub ResetAsync(ByVal Password As String)
            ' Passing Nothing as userState means the completed event cannot tell this call apart
            ' from other Reset calls.
            Me.ResetAsync(Password, Nothing)
        End Sub

        Public Overloads Sub ResetAsync(ByVal Password As String, ByVal userState As Object)
            ' The delegate is created on first use and kept, so later calls reuse the same
            ' instance.
            If (Me.ResetOperationCompleted Is Nothing) Then
                Me.ResetOperationCompleted = AddressOf Me.OnResetOperationCompleted
            End If
            ' If a userState is still in use by a pending call, it is rejected. Overlapping calls
            ' need distinct state objects.
            Me.InvokeAsync("Reset", New Object() {Password}, Me.ResetOperationCompleted, userState)
        End Sub

        Private Sub OnResetOperationCompleted(ByVal arg As Object)
            ' When no handler is attached, the completion is dropped, and any error from the call
            ' goes unseen.
            If (Not (Me.ResetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Reset has no result, so plain AsyncCompletedEventArgs carries only the error,
                ' the cancel flag and the caller's state.
                RaiseEvent ResetCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' SessionID and ErrorMessage are ByRef. Their current values are sent to the service, and
        ''' the values it returns replace them.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionStart", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SessionStart(ByRef SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByRef ErrorMessage As String) As LS_SESSION_START
            ' The request array must follow the parameter order of the signature, ByRef values
            ' included.
            Dim results() As Object = Me.Invoke("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage})
            ' results(0) is always the return value, and the ByRef values follow in signature
            ' order: index 1 is SessionID and index 2 is ErrorMessage. Adding or reordering ByRef
            ' parameters shifts these indexes.
            SessionID = CType(results(1),String)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),LS_SESSION_START)
        End Function

        ''' <summary>
        ''' The ByRef parameters are ByVal here because the call has not finished yet. Their
        ''' returned values are only available from EndSessionStart.
        ''' </summary>
        Public Function BeginSessionStart(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' This uses the same result layout as SessionStart: 0 is the return value, 1 is SessionID
        ''' and 2 is ErrorMessage.
        ''' </summary>
        Public Function EndSessionStart(ByVal asyncResult As System.IAsyncResult, ByRef SessionID As String, ByRef ErrorMessage As String) As LS_SESSION_START
            Dim results() As Object = Me.EndInvoke(asyncResult)
            SessionID = CType(results(1),String)
            ErrorMessage = CType(results(2),String)
            Return CType(results(0),LS_SESSION_START)
        End Function

        ''' <summary>
        ''' The event-based form cannot hand back ByRef values directly. SessionID and ErrorMessage
        ''' are only sent, and their new values arrive through the completed event.
        ''' </summary>
        Public Overloads Sub SessionStartAsync(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String)
            Me.SessionStartAsync(SessionID, ClientReference, SessionControl, DevKey, ErrorMessage, Nothing)
        End Sub

        Public Overloads Sub SessionStartAsync(ByVal SessionID As String, ByVal ClientReference As String, ByVal SessionControl As LS_SESSION_CONTROL, ByVal DevKey As String, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.SessionStartOperationCompleted Is Nothing) Then
                Me.SessionStartOperationCompleted = AddressOf Me.OnSessionStartOperationCompleted
            End If
            ' The whole result array, including the returned SessionID and ErrorMessage, reaches
            ' SessionStartCompletedEventArgs through invokeArgs.Results.
            Me.InvokeAsync("SessionStart", New Object() {SessionID, ClientReference, SessionControl, DevKey, ErrorMessage}, Me.SessionStartOperationCompleted, userState)
        End Sub

        Private Sub OnSessionStartOperationCompleted(ByVal arg As Object)
            If (Not (Me.SessionStartCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results is passed whole, with the same index layout as the blocking
                ' call.
                RaiseEvent SessionStartCompleted(Me, New SessionStartCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionIsValid", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SessionIsValid(ByVal SessionID As String) As String
            ' A call with a single input and no ByRef arguments, so only results(0) is meaningful.
            Dim results() As Object = Me.Invoke("SessionIsValid", New Object() {SessionID})
            Return CType(results(0),String)
        End Function

        Public Function BeginSessionIsValid(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SessionIsValid", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSessionIsValid(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SessionIsValidAsync(ByVal SessionID As String)
            Me.SessionIsValidAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SessionIsValidAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SessionIsValidOperationCompleted Is Nothing) Then
                Me.SessionIsValidOperationCompleted = AddressOf Me.OnSessionIsValidOperationCompleted
            End If
            Me.InvokeAsync("SessionIsValid", New Object() {SessionID}, Me.SessionIsValidOperationCompleted, userState)
        End Sub

        Private Sub OnSessionIsValidOperationCompleted(ByVal arg As Object)
            If (Not (Me.SessionIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SessionIsValidCompleted(Me, New SessionIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' This operation takes no input, so no session is needed to call it.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionIdGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SessionIdGet() As String
            ' New Object(-1) {} is an array with no elements, since an upper bound of -1 gives
            ' zero slots. Invoke still needs an array even when there are no parameters.
            Dim results() As Object = Me.Invoke("SessionIdGet", New Object(-1) {})
            Return CType(results(0),String)
        End Function

        Public Function BeginSessionIdGet(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The same empty argument array as the blocking call; passing Nothing instead would
            ' not describe zero parameters.
            Return Me.BeginInvoke("SessionIdGet", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndSessionIdGet(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        Public Overloads Sub SessionIdGetAsync()
            Me.SessionIdGetAsync(Nothing)
        End Sub

        Public Overloads Sub SessionIdGetAsync(ByVal userState As Object)
            If (Me.SessionIdGetOperationCompleted Is Nothing) Then
                Me.SessionIdGetOperationCompleted = AddressOf Me.OnSessionIdGetOperationCompleted
            End If
            ' The empty argument array is used here as well; the completed event alone delivers
            ' the returned string.
            Me.InvokeAsync("SessionIdGet", New Object(-1) {}, Me.SessionIdGetOperationCompleted, userState)
        End Sub

        Private Sub OnSessionIdGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SessionIdGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SessionIdGetCompleted(Me, New SessionIdGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' A session ID that the service no longer knows is reported through the returned value or
        ''' a fault, depending on the service.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SessionTerminate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SessionTerminate(ByVal SessionID As String) As LS_SESSION_TERMINATE
            Dim results() As Object = Me.Invoke("SessionTerminate", New Object() {SessionID})
            Return CType(results(0),LS_SESSION_TERMINATE)
        End Function

        Public Function BeginSessionTerminate(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SessionTerminate", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSessionTerminate(ByVal asyncResult As System.IAsyncResult) As LS_SESSION_TERMINATE
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LS_SESSION_TERMINATE)
        End Function

        Public Overloads Sub SessionTerminateAsync(ByVal SessionID As String)
            Me.SessionTerminateAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SessionTerminateAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SessionTerminateOperationCompleted Is Nothing) Then
                Me.SessionTerminateOperationCompleted = AddressOf Me.OnSessionTerminateOperationCompleted
            End If
            Me.InvokeAsync("SessionTerminate", New Object() {SessionID}, Me.SessionTerminateOperationCompleted, userState)
        End Sub

        Private Sub OnSessionTerminateOperationCompleted(ByVal arg As Object)
            If (Not (Me.SessionTerminateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SessionTerminateCompleted(Me, New SessionTerminateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemAssemblyDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SystemAssemblyDetailsGet(ByVal SessionID As String) As csDtoSystemAssembly
            ' A missing object in the response gives Nothing here rather than an exception from
            ' the cast.
            Dim results() As Object = Me.Invoke("SystemAssemblyDetailsGet", New Object() {SessionID})
            Return CType(results(0),csDtoSystemAssembly)
        End Function

        Public Function BeginSystemAssemblyDetailsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemAssemblyDetailsGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSystemAssemblyDetailsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemAssembly
            ' EndInvoke throws if the call failed, so the cast is only reached on success.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSystemAssembly)
        End Function

        Public Overloads Sub SystemAssemblyDetailsGetAsync(ByVal SessionID As String)
            Me.SystemAssemblyDetailsGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SystemAssemblyDetailsGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SystemAssemblyDetailsGetOperationCompleted Is Nothing) Then
                Me.SystemAssemblyDetailsGetOperationCompleted = AddressOf Me.OnSystemAssemblyDetailsGetOperationCompleted
            End If
            Me.InvokeAsync("SystemAssemblyDetailsGet", New Object() {SessionID}, Me.SystemAssemblyDetailsGetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemAssemblyDetailsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemAssemblyDetailsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SystemAssemblyDetailsGetCompleted(Me, New SystemAssemblyDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemSerialisationDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SystemSerialisationDetailsGet(ByVal SessionID As String) As csDtoSystemSerialisation
            Dim results() As Object = Me.Invoke("SystemSerialisationDetailsGet", New Object() {SessionID})
            Return CType(results(0),csDtoSystemSerialisation)
        End Function

        Public Function BeginSystemSerialisationDetailsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemSerialisationDetailsGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSystemSerialisationDetailsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemSerialisation
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSystemSerialisation)
        End Function

        Public Overloads Sub SystemSerialisationDetailsGetAsync(ByVal SessionID As String)
            Me.SystemSerialisationDetailsGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SystemSerialisationDetailsGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SystemSerialisationDetailsGetOperationCompleted Is Nothing) Then
                Me.SystemSerialisationDetailsGetOperationCompleted = AddressOf Me.OnSystemSerialisationDetailsGetOperationCompleted
            End If
            Me.InvokeAsync("SystemSerialisationDetailsGet", New Object() {SessionID}, Me.SystemSerialisationDetailsGetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemSerialisationDetailsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemSerialisationDetailsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SystemSerialisationDetailsGetCompleted(Me, New SystemSerialisationDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemEmailSettingsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SystemEmailSettingsGet(ByVal SessionID As String) As csDtoSystemEmail
            ' As with the other getters, only results(0) is read because the call has no ByRef
            ' arguments.
            Dim results() As Object = Me.Invoke("SystemEmailSettingsGet", New Object() {SessionID})
            Return CType(results(0),csDtoSystemEmail)
        End Function

        Public Function BeginSystemEmailSettingsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemEmailSettingsGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSystemEmailSettingsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemEmail
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSystemEmail)
        End Function

        Public Overloads Sub SystemEmailSettingsGetAsync(ByVal SessionID As String)
            Me.SystemEmailSettingsGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SystemEmailSettingsGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SystemEmailSettingsGetOperationCompleted Is Nothing) Then
                Me.SystemEmailSettingsGetOperationCompleted = AddressOf Me.OnSystemEmailSettingsGetOperationCompleted
            End If
            Me.InvokeAsync("SystemEmailSettingsGet", New Object() {SessionID}, Me.SystemEmailSettingsGetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemEmailSettingsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemEmailSettingsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SystemEmailSettingsGetCompleted(Me, New SystemEmailSettingsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' The returned settings object can be edited and passed back to SystemDataLinkSettingsSet.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemDataLinkSettingsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function SystemDataLinkSettingsGet(ByVal SessionID As String) As csDtoSystemDataLinkSettings
            Dim results() As Object = Me.Invoke("SystemDataLinkSettingsGet", New Object() {SessionID})
            Return CType(results(0),csDtoSystemDataLinkSettings)
        End Function

        Public Function BeginSystemDataLinkSettingsGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemDataLinkSettingsGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndSystemDataLinkSettingsGet(ByVal asyncResult As System.IAsyncResult) As csDtoSystemDataLinkSettings
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoSystemDataLinkSettings)
        End Function

        Public Overloads Sub SystemDataLinkSettingsGetAsync(ByVal SessionID As String)
            Me.SystemDataLinkSettingsGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub SystemDataLinkSettingsGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.SystemDataLinkSettingsGetOperationCompleted Is Nothing) Then
                Me.SystemDataLinkSettingsGetOperationCompleted = AddressOf Me.OnSystemDataLinkSettingsGetOperationCompleted
            End If
            Me.InvokeAsync("SystemDataLinkSettingsGet", New Object() {SessionID}, Me.SystemDataLinkSettingsGetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemDataLinkSettingsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemDataLinkSettingsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent SystemDataLinkSettingsGetCompleted(Me, New SystemDataLinkSettingsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Settings is ByRef. The object sent is replaced in the caller's variable by the object
        ''' the service returns.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/SystemDataLinkSettingsSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub SystemDataLinkSettingsSet(ByVal SessionID As String, ByRef Settings As csDtoSystemDataLinkSettings)
            ' Settings is serialised into the request at this point. Changes made to it afterwards
            ' by another thread are not sent.
            Dim results() As Object = Me.Invoke("SystemDataLinkSettingsSet", New Object() {SessionID, Settings})
            ' This is a Sub, so there is no return value at index 0. results(0) is the returned
            ' Settings. The caller's variable now refers to a new object, and the instance passed
            ' in is not updated.
            Settings = CType(results(0),csDtoSystemDataLinkSettings)
        End Sub

        ''' <summary>
        ''' Settings is ByVal here. The object the service returns is only available through
        ''' EndSystemDataLinkSettingsSet.
        ''' </summary>
        Public Function BeginSystemDataLinkSettingsSet(ByVal SessionID As String, ByVal Settings As csDtoSystemDataLinkSettings, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("SystemDataLinkSettingsSet", New Object() {SessionID, Settings}, callback, asyncState)
        End Function

        Public Sub EndSystemDataLinkSettingsSet(ByVal asyncResult As System.IAsyncResult, ByRef Settings As csDtoSystemDataLinkSettings)
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' This uses the same layout as the blocking call: index 0 is the returned Settings.
            Settings = CType(results(0),csDtoSystemDataLinkSettings)
        End Sub

        ''' <summary>
        ''' The caller's Settings variable is never replaced in this form. The returned settings are
        ''' only reachable through the completed event.
        ''' </summary>
        Public Overloads Sub SystemDataLinkSettingsSetAsync(ByVal SessionID As String, ByVal Settings As csDtoSystemDataLinkSettings)
            Me.SystemDataLinkSettingsSetAsync(SessionID, Settings, Nothing)
        End Sub

        Public Overloads Sub SystemDataLinkSettingsSetAsync(ByVal SessionID As String, ByVal Settings As csDtoSystemDataLinkSettings, ByVal userState As Object)
            If (Me.SystemDataLinkSettingsSetOperationCompleted Is Nothing) Then
                Me.SystemDataLinkSettingsSetOperationCompleted = AddressOf Me.OnSystemDataLinkSettingsSetOperationCompleted
            End If
            Me.InvokeAsync("SystemDataLinkSettingsSet", New Object() {SessionID, Settings}, Me.SystemDataLinkSettingsSetOperationCompleted, userState)
        End Sub

        Private Sub OnSystemDataLinkSettingsSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.SystemDataLinkSettingsSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' The returned Settings travels as results(0) inside invokeArgs.Results.
                RaiseEvent SystemDataLinkSettingsSetCompleted(Me, New SystemDataLinkSettingsSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' Message and DeveloperMessage are ByRef and are sent as inputs as well as outputs.
        ''' TimeoutMinutes is passed on unchecked, so zero or negative values reach the service as
        ''' given.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserLogon", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByRef Message As String, ByRef DeveloperMessage As String) As LS_USER_VALIDATE
            ' Arguments are sent in signature order; Message and DeveloperMessage come back at
            ' indexes 1 and 2.
            Dim results() As Object = Me.Invoke("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage})
            ' Both messages are read before the return value is cast. All three come from the same
            ' result array, so this order only matters for readability.
            Message = CType(results(1),String)
            DeveloperMessage = CType(results(2),String)
            Return CType(results(0),LS_USER_VALIDATE)
        End Function

        ''' <summary>
        ''' Message and DeveloperMessage are ByVal here. Their returned values come from
        ''' EndUserLogon.
        ''' </summary>
        Public Function BeginUserLogon(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' This uses the same result layout as UserLogon: 0 is the return value, 1 is Message and 2
        ''' is DeveloperMessage.
        ''' </summary>
        Public Function EndUserLogon(ByVal asyncResult As System.IAsyncResult, ByRef Message As String, ByRef DeveloperMessage As String) As LS_USER_VALIDATE
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Message = CType(results(1),String)
            DeveloperMessage = CType(results(2),String)
            Return CType(results(0),LS_USER_VALIDATE)
        End Function

        Public Overloads Sub UserLogonAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String)
            ' Nothing is passed as userState, so the completed event carries no state to tell
            ' overlapping logons apart.
            Me.UserLogonAsync(SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage, Nothing)
        End Sub


        ''' <summary>
        ''' This is the event-based form, so the result arrives through UserLogonCompleted and never
        ''' through the parameters. Message and DeveloperMessage are sent as inputs only.
        ''' </summary>
        Public Overloads Sub UserLogonAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal TimeoutMinutes As Integer, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal Message As String, ByVal DeveloperMessage As String, ByVal userState As Object)
            ' The completion delegate is created on the first async call and cached in its field,
            ' so later calls reuse one delegate. Every Async method below follows this pattern.
            If (Me.UserLogonOperationCompleted Is Nothing) Then
                Me.UserLogonOperationCompleted = AddressOf Me.OnUserLogonOperationCompleted
            End If
            ' The string names the proxy method whose SOAP attribute describes the message. The
            ' array must list the values in that method's parameter order, because they are
            ' serialized by position. userState is returned in the completed event args and is the
            ' key CancelAsync takes to cancel this call.
            Me.InvokeAsync("UserLogon", New Object() {SessionID, UserCode, UserPassword, TimeoutMinutes, Mode, Message, DeveloperMessage}, Me.UserLogonOperationCompleted, userState)
        End Sub

        Private Sub OnUserLogonOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the completion is dropped along with any error, so a
            ' failed async logon goes unnoticed. The same applies to every handler below.
            If (Not (Me.UserLogonCompletedEvent) Is Nothing) Then
                ' arg always comes from InvokeAsync as InvokeCompletedEventArgs. Results has the
                ' same layout as the synchronous call, with the return value first and then the
                ' ByRef values.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserLogonCompleted(Me, New UserLogonCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserSingleSignOnHash", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserSingleSignOnHash(ByVal SessionID As String, ByVal Validate As String, ByRef Hash As String, ByRef ErrorMessage As String) As Boolean
            ' Request and response both carry Hash and ErrorMessage because a ByRef parameter
            ' travels both ways in a wrapped SOAP call. The response array puts the Boolean return
            ' at index 0 and then the ByRef values in declaration order, so 1 is Hash and 2 is
            ' ErrorMessage. Reordering the parameters moves these indexes.
            Dim results() As Object = Me.Invoke("UserSingleSignOnHash", New Object() {SessionID, Validate, Hash, ErrorMessage})
            ' This always overwrites what the caller passed in. If the response holds no Hash
            ' element, the caller's variable becomes Nothing.
            Hash = CType(results(1), String)
            ErrorMessage = CType(results(2), String)
            ' CType of Nothing to Boolean yields False, so a missing return element reads as a
            ' failed call.
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' Begin takes Hash and ErrorMessage ByVal only to fill the request. Their returned values
        ''' reach the caller only through the matching End call.
        ''' </summary>
        Public Function BeginUserSingleSignOnHash(ByVal SessionID As String, ByVal Validate As String, ByVal Hash As String, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserSingleSignOnHash", New Object() {SessionID, Validate, Hash, ErrorMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' asyncResult must be the value returned by BeginUserSingleSignOnHash on this same
        ''' instance. EndInvoke blocks until the call finishes, and any fault or transport failure
        ''' is rethrown here instead of in Begin.
        ''' </summary>
        Public Function EndUserSingleSignOnHash(ByVal asyncResult As System.IAsyncResult, ByRef Hash As String, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Hash = CType(results(1), String)
            ErrorMessage = CType(results(2), String)
            Return CType(results(0), Boolean)
        End Function

        ''' <summary>
        ''' Passing Nothing as userState leaves concurrent calls of this operation indistinguishable
        ''' in the completed event, and they cannot be cancelled one by one.
        ''' </summary>
        Public Overloads Sub UserSingleSignOnHashAsync(ByVal SessionID As String, ByVal Validate As String, ByVal Hash As String, ByVal ErrorMessage As String)
            Me.UserSingleSignOnHashAsync(SessionID, Validate, Hash, ErrorMessage, Nothing)
        End Sub

        Public Overloads Sub UserSingleSignOnHashAsync(ByVal SessionID As String, ByVal Validate As String, ByVal Hash As String, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserSingleSignOnHashOperationCompleted Is Nothing) Then
                Me.UserSingleSignOnHashOperationCompleted = AddressOf Me.OnUserSingleSignOnHashOperationCompleted
            End If
            Me.InvokeAsync("UserSingleSignOnHash", New Object() {SessionID, Validate, Hash, ErrorMessage}, Me.UserSingleSignOnHashOperationCompleted, userState)
        End Sub

        Private Sub OnUserSingleSignOnHashOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserSingleSignOnHashCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results keeps the synchronous layout: the Boolean at 0, Hash at 1 and
                ' ErrorMessage at 2.
                RaiseEvent UserSingleSignOnHashCompleted(Me, New UserSingleSignOnHashCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserLogoff", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserLogoff(ByVal SessionID As String, ByVal UserCode As String, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
            ' The layout matches UserSingleSignOnHash: index 0 is the Boolean result, 1 is Message
            ' and 2 is DeveloperMessage. Invoke blocks the calling thread and throws on a SOAP
            ' fault or a transport failure, so the caller's ByRef values stay unchanged in that
            ' case.
            Dim results() As Object = Me.Invoke("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage})
            Message = CType(results(1), String)
            DeveloperMessage = CType(results(2), String)
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginUserLogoff(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Only an IAsyncResult from BeginUserLogoff on this instance is valid here. Message and
        ''' DeveloperMessage are read from the same positions as in the synchronous call.
        ''' </summary>
        Public Function EndUserLogoff(ByVal asyncResult As System.IAsyncResult, ByRef Message As String, ByRef DeveloperMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Message = CType(results(1), String)
            DeveloperMessage = CType(results(2), String)
            Return CType(results(0), Boolean)
        End Function

        Public Overloads Sub UserLogoffAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String)
            Me.UserLogoffAsync(SessionID, UserCode, Message, DeveloperMessage, Nothing)
        End Sub

        Public Overloads Sub UserLogoffAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal Message As String, ByVal DeveloperMessage As String, ByVal userState As Object)
            If (Me.UserLogoffOperationCompleted Is Nothing) Then
                Me.UserLogoffOperationCompleted = AddressOf Me.OnUserLogoffOperationCompleted
            End If
            ' The values are listed in UserLogoff's parameter order. Message and DeveloperMessage
            ' are sent, and their returned values appear only in the event args.
            Me.InvokeAsync("UserLogoff", New Object() {SessionID, UserCode, Message, DeveloperMessage}, Me.UserLogoffOperationCompleted, userState)
        End Sub

        Private Sub OnUserLogoffOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserLogoffCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Boolean at 0, Message at 1 and DeveloperMessage at 2.
                RaiseEvent UserLogoffCompleted(Me, New UserLogoffCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserValidate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserValidate(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByRef Message As String) As LS_USER_VALIDATE
            ' Only Message is ByRef, so the response array has two entries: the validation result
            ' at 0 and Message at 1. Mode and LastAttempt are sent as given, and this proxy does
            ' not interpret them.
            Dim results() As Object = Me.Invoke("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message})
            Message = CType(results(1), String)
            ' CType of Nothing to an enum yields its zero value, so a missing return element comes
            ' back as that member and not as an error.
            Return CType(results(0), LS_USER_VALIDATE)
        End Function

        Public Function BeginUserValidate(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message}, callback, asyncState)
        End Function

        ''' <summary>
        ''' The same two-entry layout as UserValidate applies. The call must pair with
        ''' BeginUserValidate on this instance.
        ''' </summary>
        Public Function EndUserValidate(ByVal asyncResult As System.IAsyncResult, ByRef Message As String) As LS_USER_VALIDATE
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Message = CType(results(1), String)
            Return CType(results(0), LS_USER_VALIDATE)
        End Function

        Public Overloads Sub UserValidateAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String)
            Me.UserValidateAsync(SessionID, UserCode, UserPassword, Mode, LastAttempt, Message, Nothing)
        End Sub

        Public Overloads Sub UserValidateAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal UserPassword As String, ByVal Mode As LS_USER_VALIDATE_MODE, ByVal LastAttempt As Boolean, ByVal Message As String, ByVal userState As Object)
            If (Me.UserValidateOperationCompleted Is Nothing) Then
                Me.UserValidateOperationCompleted = AddressOf Me.OnUserValidateOperationCompleted
            End If
            ' The array order must match UserValidate's signature, because the values are mapped
            ' to message parts by position.
            Me.InvokeAsync("UserValidate", New Object() {SessionID, UserCode, UserPassword, Mode, LastAttempt, Message}, Me.UserValidateOperationCompleted, userState)
        End Sub

        Private Sub OnUserValidateOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserValidateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the validation result at 0 and Message at 1.
                RaiseEvent UserValidateCompleted(Me, New UserValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserPasswordChange", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByRef ErrorMessage As String) As Boolean
            ' Both new passwords are sent exactly as given, and this proxy does not compare them.
            ' Index 1 is the only ByRef value, ErrorMessage. A missing return element reads as
            ' False.
            Dim results() As Object = Me.Invoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage})
            ErrorMessage = CType(results(1), String)
            Return CType(results(0), Boolean)
        End Function

        Public Function BeginUserPasswordChange(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, callback, asyncState)
        End Function

        ''' <summary>
        ''' ErrorMessage is read from index 1, as in the synchronous call. A fault raised by the
        ''' service surfaces here as an exception, not in ErrorMessage.
        ''' </summary>
        Public Function EndUserPasswordChange(ByVal asyncResult As System.IAsyncResult, ByRef ErrorMessage As String) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ErrorMessage = CType(results(1), String)
            Return CType(results(0), Boolean)
        End Function

        Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String)
            Me.UserPasswordChangeAsync(SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage, Nothing)
        End Sub

        Public Overloads Sub UserPasswordChangeAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal OldPassword As String, ByVal NewPassword1 As String, ByVal NewPassword2 As String, ByVal LastAttempt As Boolean, ByVal ErrorMessage As String, ByVal userState As Object)
            If (Me.UserPasswordChangeOperationCompleted Is Nothing) Then
                Me.UserPasswordChangeOperationCompleted = AddressOf Me.OnUserPasswordChangeOperationCompleted
            End If
            ' The values go into the array in the same order as the synchronous method's
            ' parameters, so the shared SOAP description serializes them correctly.
            Me.InvokeAsync("UserPasswordChange", New Object() {SessionID, UserCode, OldPassword, NewPassword1, NewPassword2, LastAttempt, ErrorMessage}, Me.UserPasswordChangeOperationCompleted, userState)
        End Sub

        Private Sub OnUserPasswordChangeOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserPasswordChangeCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds the Boolean at 0 and ErrorMessage at 1.
                RaiseEvent UserPasswordChangeCompleted(Me, New UserPasswordChangeCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserFind(ByVal SessionID As String, ByVal UserCode As String) As csDtoUserItem
            ' The call has no ByRef parameters, so the array holds only the item at index 0. If
            ' the response carries no item, the cast yields Nothing, and callers must check for it
            ' before use.
            Dim results() As Object = Me.Invoke("UserFind", New Object() {SessionID, UserCode})
            Return CType(results(0), csDtoUserItem)
        End Function

        Public Function BeginUserFind(ByVal SessionID As String, ByVal UserCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserFind", New Object() {SessionID, UserCode}, callback, asyncState)
        End Function

        Public Function EndUserFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The result has the same single-entry layout, and Nothing is possible here too.
            Return CType(results(0), csDtoUserItem)
        End Function

        Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String)
            Me.UserFindAsync(SessionID, UserCode, Nothing)
        End Sub

        Public Overloads Sub UserFindAsync(ByVal SessionID As String, ByVal UserCode As String, ByVal userState As Object)
            If (Me.UserFindOperationCompleted Is Nothing) Then
                Me.UserFindOperationCompleted = AddressOf Me.OnUserFindOperationCompleted
            End If
            Me.InvokeAsync("UserFind", New Object() {SessionID, UserCode}, Me.UserFindOperationCompleted, userState)
        End Sub

        Private Sub OnUserFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results holds only the found item, which may be Nothing.
                RaiseEvent UserFindCompleted(Me, New UserFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserListGet(ByVal SessionID As String) As csDtoUserList
            ' SessionID is the only argument, so the whole list comes back at index 0. It is
            ' Nothing if the response carries no list element.
            Dim results() As Object = Me.Invoke("UserListGet", New Object() {SessionID})
            Return CType(results(0), csDtoUserList)
        End Function

        Public Function BeginUserListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserListGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndUserListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), csDtoUserList)
        End Function

        Public Overloads Sub UserListGetAsync(ByVal SessionID As String)
            Me.UserListGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub UserListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.UserListGetOperationCompleted Is Nothing) Then
                Me.UserListGetOperationCompleted = AddressOf Me.OnUserListGetOperationCompleted
            End If
            Me.InvokeAsync("UserListGet", New Object() {SessionID}, Me.UserListGetOperationCompleted, userState)
        End Sub

        Private Sub OnUserListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserListGetCompleted(Me, New UserListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecItem
            ' Only the item is returned, at index 0. A response without one yields Nothing, not an
            ' exception.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityFind", New Object() {SessionID, Code})
            Return CType(results(0), csDtoUserRemoteSecItem)
        End Function

        Public Function BeginUserRemoteSecurityFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityFind", New Object() {SessionID, Code}, callback, asyncState)
        End Function

        Public Function EndUserRemoteSecurityFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), csDtoUserRemoteSecItem)
        End Function

        Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserRemoteSecurityFindAsync(SessionID, Code, Nothing)
        End Sub

        Public Overloads Sub UserRemoteSecurityFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityFindOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityFindOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityFindOperationCompleted, userState)
        End Sub

        Private Sub OnUserRemoteSecurityFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserRemoteSecurityFindCompleted(Me, New UserRemoteSecurityFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserRemoteSecurityListGet(ByVal SessionID As String) As csDtoUserRemoteSecList
            ' The list comes back at index 0, and an absent element yields Nothing.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityListGet", New Object() {SessionID})
            Return CType(results(0), csDtoUserRemoteSecList)
        End Function

        Public Function BeginUserRemoteSecurityListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityListGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndUserRemoteSecurityListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), csDtoUserRemoteSecList)
        End Function

        Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String)
            Me.UserRemoteSecurityListGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub UserRemoteSecurityListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityListGetOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityListGetOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityListGet", New Object() {SessionID}, Me.UserRemoteSecurityListGetOperationCompleted, userState)
        End Sub

        Private Sub OnUserRemoteSecurityListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserRemoteSecurityListGetCompleted(Me, New UserRemoteSecurityListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <Global.System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityGroupFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=Global.System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=Global.System.Web.Services.Protocols.SoapParameterStyle.Wrapped)> _
        Public Function UserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String) As csDtoUserRemoteSecGroupItem
            ' The group item comes back at index 0, and Nothing is possible when the response
            ' holds none.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code})
            Return CType(results(0), csDtoUserRemoteSecGroupItem)
        End Function

        Public Function BeginUserRemoteSecurityGroupFind(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, callback, asyncState)
        End Function

        Public Function EndUserRemoteSecurityGroupFind(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0), csDtoUserRemoteSecGroupItem)
        End Function

        Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String)
            Me.UserRemoteSecurityGroupFindAsync(SessionID, Code, Nothing)
        End Sub

        Public Overloads Sub UserRemoteSecurityGroupFindAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.UserRemoteSecurityGroupFindOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupFindOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupFindOperationCompleted
            End If
            Me.InvokeAsync("UserRemoteSecurityGroupFind", New Object() {SessionID, Code}, Me.UserRemoteSecurityGroupFindOperationCompleted, userState)
        End Sub

        Private Sub OnUserRemoteSecurityGroupFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.UserRemoteSecurityGroupFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg, System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserRemoteSecurityGroupFindCompleted(Me, New UserRemoteSecurityGroupFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/UserRemoteSecurityGroupListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function UserRemoteSecurityGroupListGet(ByVal SessionID As String) As csDtoUserRemoteSecGroupList
            ' The string passed to Invoke must match this method's own name. The base class looks
            ' the method up by that name to read the SOAP action and namespaces from its
            ' attribute, so renaming the method without changing the string breaks the call. In a
            ' wrapped literal request, the parameter names also become element names, so renaming
            ' SessionID changes what the server receives.
            Dim results() As Object = Me.Invoke("UserRemoteSecurityGroupListGet", New Object() {SessionID})
            ' If the response has no return value, results(0) is Nothing, and the cast passes
            ' Nothing on to the caller without raising an error.
            Return CType(results(0),csDtoUserRemoteSecGroupList)
        End Function

        '''<remarks/>
        Public Function BeginUserRemoteSecurityGroupListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' This uses the attribute of UserRemoteSecurityGroupListGet through the shared name.
            ' The request on the wire is identical to the blocking call, and only the way the
            ' answer is collected differs.
            Return Me.BeginInvoke("UserRemoteSecurityGroupListGet", New Object() {SessionID}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndUserRemoteSecurityGroupListGet(ByVal asyncResult As System.IAsyncResult) As csDtoUserRemoteSecGroupList
            ' asyncResult must be the one returned by BeginUserRemoteSecurityGroupListGet on this
            ' instance. A SOAP fault from the server surfaces as an exception here, not in the
            ' Begin call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoUserRemoteSecGroupList)
        End Function

        '''<remarks/>
        Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String)
            ' This overload passes Nothing as userState, so completions of calls started through
            ' it cannot be told apart by state.
            Me.UserRemoteSecurityGroupListGetAsync(SessionID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub UserRemoteSecurityGroupListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            ' The delegate is created only once, so repeated calls do not build new delegates. All
            ' calls of this operation complete through the same handler.
            If (Me.UserRemoteSecurityGroupListGetOperationCompleted Is Nothing) Then
                Me.UserRemoteSecurityGroupListGetOperationCompleted = AddressOf Me.OnUserRemoteSecurityGroupListGetOperationCompleted
            End If
            ' InvokeAsync returns at once, and the answer arrives only through
            ' UserRemoteSecurityGroupListGetCompleted. The userState is handed back unchanged in
            ' the event args and is the key CancelAsync uses to cancel this call, so overlapping
            ' calls need distinct states to be told apart.
            Me.InvokeAsync("UserRemoteSecurityGroupListGet", New Object() {SessionID}, Me.UserRemoteSecurityGroupListGetOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' This runs on the synchronization context captured when InvokeAsync was called. A call
        ''' started on a Windows Forms UI thread therefore raises its completed event on that
        ''' thread, so handlers can touch controls directly.
        ''' </summary>
        Private Sub OnUserRemoteSecurityGroupListGetOperationCompleted(ByVal arg As Object)
            ' With no handler attached, the outcome is discarded. That includes any error, because
            ' errors arrive only in invokeArgs.Error and are never thrown from this path.
            If (Not (Me.UserRemoteSecurityGroupListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent UserRemoteSecurityGroupListGetCompleted(Me, New UserRemoteSecurityGroupListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductListGet(ByVal SessionID As String) As csDtoProductList
            Dim results() As Object = Me.Invoke("ProductListGet", New Object() {SessionID})
            Return CType(results(0),csDtoProductList)
        End Function

        '''<remarks/>
        Public Function BeginProductListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductListGet", New Object() {SessionID}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndProductListGet(ByVal asyncResult As System.IAsyncResult) As csDtoProductList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoProductList)
        End Function

        '''<remarks/>
        Public Overloads Sub ProductListGetAsync(ByVal SessionID As String)
            Me.ProductListGetAsync(SessionID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ProductListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.ProductListGetOperationCompleted Is Nothing) Then
                Me.ProductListGetOperationCompleted = AddressOf Me.OnProductListGetOperationCompleted
            End If
            Me.InvokeAsync("ProductListGet", New Object() {SessionID}, Me.ProductListGetOperationCompleted, userState)
        End Sub

        Private Sub OnProductListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductListGetCompleted(Me, New ProductListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductFind(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean) As csDtoProductItem
            ' ProductCode and GetIcons are sent exactly as given, and no check is made on this
            ' side. An empty or Nothing code still goes to the server.
            Dim results() As Object = Me.Invoke("ProductFind", New Object() {SessionID, ProductCode, GetIcons})
            Return CType(results(0),csDtoProductItem)
        End Function

        '''<remarks/>
        Public Function BeginProductFind(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductFind", New Object() {SessionID, ProductCode, GetIcons}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndProductFind(ByVal asyncResult As System.IAsyncResult) As csDtoProductItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoProductItem)
        End Function

        '''<remarks/>
        Public Overloads Sub ProductFindAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean)
            Me.ProductFindAsync(SessionID, ProductCode, GetIcons, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ProductFindAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal GetIcons As Boolean, ByVal userState As Object)
            If (Me.ProductFindOperationCompleted Is Nothing) Then
                Me.ProductFindOperationCompleted = AddressOf Me.OnProductFindOperationCompleted
            End If
            Me.InvokeAsync("ProductFind", New Object() {SessionID, ProductCode, GetIcons}, Me.ProductFindOperationCompleted, userState)
        End Sub

        Private Sub OnProductFindOperationCompleted(ByVal arg As Object)
            ' Nothing is raised unless a handler is attached. Errors from ProductFind are reported
            ' only through the event args.
            If (Not (Me.ProductFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductFindCompleted(Me, New ProductFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductIsValid", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductIsValid(ByVal SessionID As String, ByVal ProductCode As String) As Boolean
            Dim results() As Object = Me.Invoke("ProductIsValid", New Object() {SessionID, ProductCode})
            ' If results(0) is Nothing, CType to Boolean yields False under Visual Basic rules. An
            ' empty return value therefore reads the same as the server answering False.
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginProductIsValid(ByVal SessionID As String, ByVal ProductCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductIsValid", New Object() {SessionID, ProductCode}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndProductIsValid(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As in the blocking call, an empty results(0) becomes False here.
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub ProductIsValidAsync(ByVal SessionID As String, ByVal ProductCode As String)
            Me.ProductIsValidAsync(SessionID, ProductCode, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ProductIsValidAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal userState As Object)
            If (Me.ProductIsValidOperationCompleted Is Nothing) Then
                Me.ProductIsValidOperationCompleted = AddressOf Me.OnProductIsValidOperationCompleted
            End If
            Me.InvokeAsync("ProductIsValid", New Object() {SessionID, ProductCode}, Me.ProductIsValidOperationCompleted, userState)
        End Sub

        Private Sub OnProductIsValidOperationCompleted(ByVal arg As Object)
            ' The Boolean result and any error are reported only through the event args. Without a
            ' handler both are lost.
            If (Not (Me.ProductIsValidCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductIsValidCompleted(Me, New ProductIsValidCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryListGet(ByVal SessionID As String, ByVal SearchDirectories() As String) As csDtoProductDirectoryList
            ' The whole SearchDirectories array is sent as one parameter, and its entries keep the
            ' order the caller gave.
            Dim results() As Object = Me.Invoke("ProductDirectoryListGet", New Object() {SessionID, SearchDirectories})
            Return CType(results(0),csDtoProductDirectoryList)
        End Function

        '''<remarks/>
        Public Function BeginProductDirectoryListGet(ByVal SessionID As String, ByVal SearchDirectories() As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductDirectoryListGet", New Object() {SessionID, SearchDirectories}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndProductDirectoryListGet(ByVal asyncResult As System.IAsyncResult) As csDtoProductDirectoryList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoProductDirectoryList)
        End Function

        '''<remarks/>
        Public Overloads Sub ProductDirectoryListGetAsync(ByVal SessionID As String, ByVal SearchDirectories() As String)
            Me.ProductDirectoryListGetAsync(SessionID, SearchDirectories, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ProductDirectoryListGetAsync(ByVal SessionID As String, ByVal SearchDirectories() As String, ByVal userState As Object)
            If (Me.ProductDirectoryListGetOperationCompleted Is Nothing) Then
                Me.ProductDirectoryListGetOperationCompleted = AddressOf Me.OnProductDirectoryListGetOperationCompleted
            End If
            Me.InvokeAsync("ProductDirectoryListGet", New Object() {SessionID, SearchDirectories}, Me.ProductDirectoryListGetOperationCompleted, userState)
        End Sub

        Private Sub OnProductDirectoryListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductDirectoryListGetCompleted(Me, New ProductDirectoryListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryDetailsGet(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByRef Item As csDtoProductDirectoryItem) As Boolean
            ' Item is sent with the request and then overwritten with the server's copy. The
            ' response array puts the Boolean return at results(0), followed by the ByRef values
            ' in parameter order, so Item is results(1).
            Dim results() As Object = Me.Invoke("ProductDirectoryDetailsGet", New Object() {SessionID, FentenoDirectory, FentenoFile, Item})
            ' After this line the caller's variable holds the object read from the response, not
            ' the instance that was passed in. It becomes Nothing if the response carries no item.
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginProductDirectoryDetailsGet(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByVal Item As csDtoProductDirectoryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Item is ByVal in the Begin form, so the caller's variable is not updated. The
            ' server's copy reaches the caller only through the ByRef Item of
            ' EndProductDirectoryDetailsGet.
            Return Me.BeginInvoke("ProductDirectoryDetailsGet", New Object() {SessionID, FentenoDirectory, FentenoFile, Item}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndProductDirectoryDetailsGet(ByVal asyncResult As System.IAsyncResult, ByRef Item As csDtoProductDirectoryItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The mapping is the same as in the blocking call: index 0 is the Boolean and index 1
            ' is Item. The two must change together if the service signature changes.
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub ProductDirectoryDetailsGetAsync(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByVal Item As csDtoProductDirectoryItem)
            Me.ProductDirectoryDetailsGetAsync(SessionID, FentenoDirectory, FentenoFile, Item, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ProductDirectoryDetailsGetAsync(ByVal SessionID As String, ByVal FentenoDirectory As String, ByVal FentenoFile As String, ByVal Item As csDtoProductDirectoryItem, ByVal userState As Object)
            If (Me.ProductDirectoryDetailsGetOperationCompleted Is Nothing) Then
                Me.ProductDirectoryDetailsGetOperationCompleted = AddressOf Me.OnProductDirectoryDetailsGetOperationCompleted
            End If
            ' The event-based form cannot write back to the caller's Item. The server's copy is
            ' available only in the completed event's results, at the same index as in the
            ' blocking call.
            Me.InvokeAsync("ProductDirectoryDetailsGet", New Object() {SessionID, FentenoDirectory, FentenoFile, Item}, Me.ProductDirectoryDetailsGetOperationCompleted, userState)
        End Sub

        Private Sub OnProductDirectoryDetailsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryDetailsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results has the same layout as the blocking response, with the
                ' Boolean first and Item second.
                RaiseEvent ProductDirectoryDetailsGetCompleted(Me, New ProductDirectoryDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryComparison", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryComparison(ByVal SessionID As String, ByRef InstalledList As csDtoProductDirectoryList, ByRef UpdateList As csDtoProductDirectoryList) As Boolean
            ' Both lists are sent, and both are replaced from the response in declared order:
            ' results(1) goes to InstalledList and results(2) to UpdateList. Changing the
            ' parameter order, the array order or these indices would cross the two lists.
            Dim results() As Object = Me.Invoke("ProductDirectoryComparison", New Object() {SessionID, InstalledList, UpdateList})
            InstalledList = CType(results(1),csDtoProductDirectoryList)
            UpdateList = CType(results(2),csDtoProductDirectoryList)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginProductDirectoryComparison(ByVal SessionID As String, ByVal InstalledList As csDtoProductDirectoryList, ByVal UpdateList As csDtoProductDirectoryList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both lists are ByVal here. The replaced lists come back only through the two ByRef
            ' parameters of EndProductDirectoryComparison, in the same order.
            Return Me.BeginInvoke("ProductDirectoryComparison", New Object() {SessionID, InstalledList, UpdateList}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndProductDirectoryComparison(ByVal asyncResult As System.IAsyncResult, ByRef InstalledList As csDtoProductDirectoryList, ByRef UpdateList As csDtoProductDirectoryList) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same index mapping applies as in ProductDirectoryComparison: 1 is InstalledList
            ' and 2 is UpdateList.
            InstalledList = CType(results(1),csDtoProductDirectoryList)
            UpdateList = CType(results(2),csDtoProductDirectoryList)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub ProductDirectoryComparisonAsync(ByVal SessionID As String, ByVal InstalledList As csDtoProductDirectoryList, ByVal UpdateList As csDtoProductDirectoryList)
            Me.ProductDirectoryComparisonAsync(SessionID, InstalledList, UpdateList, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ProductDirectoryComparisonAsync(ByVal SessionID As String, ByVal InstalledList As csDtoProductDirectoryList, ByVal UpdateList As csDtoProductDirectoryList, ByVal userState As Object)
            If (Me.ProductDirectoryComparisonOperationCompleted Is Nothing) Then
                Me.ProductDirectoryComparisonOperationCompleted = AddressOf Me.OnProductDirectoryComparisonOperationCompleted
            End If
            Me.InvokeAsync("ProductDirectoryComparison", New Object() {SessionID, InstalledList, UpdateList}, Me.ProductDirectoryComparisonOperationCompleted, userState)
        End Sub

        Private Sub OnProductDirectoryComparisonOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryComparisonCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' invokeArgs.Results holds the Boolean, then InstalledList, then UpdateList, in
                ' that order.
                RaiseEvent ProductDirectoryComparisonCompleted(Me, New ProductDirectoryComparisonCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryImageGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryImageGet(ByVal SessionID As String, ByRef Item As csDtoProductDirectoryItem) As Boolean
            Dim results() As Object = Me.Invoke("ProductDirectoryImageGet", New Object() {SessionID, Item})
            ' The caller's Item is replaced by the server's copy, so any reference kept to the old
            ' instance no longer reflects the result.
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginProductDirectoryImageGet(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("ProductDirectoryImageGet", New Object() {SessionID, Item}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndProductDirectoryImageGet(ByVal asyncResult As System.IAsyncResult, ByRef Item As csDtoProductDirectoryItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub ProductDirectoryImageGetAsync(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem)
            Me.ProductDirectoryImageGetAsync(SessionID, Item, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ProductDirectoryImageGetAsync(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal userState As Object)
            If (Me.ProductDirectoryImageGetOperationCompleted Is Nothing) Then
                Me.ProductDirectoryImageGetOperationCompleted = AddressOf Me.OnProductDirectoryImageGetOperationCompleted
            End If
            Me.InvokeAsync("ProductDirectoryImageGet", New Object() {SessionID, Item}, Me.ProductDirectoryImageGetOperationCompleted, userState)
        End Sub

        Private Sub OnProductDirectoryImageGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryImageGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductDirectoryImageGetCompleted(Me, New ProductDirectoryImageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/ProductDirectoryImageSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function ProductDirectoryImageSet(ByVal SessionID As String, ByRef Item As csDtoProductDirectoryItem, ByVal Password As String) As Boolean
            ' Password is input only and is not part of the response. For that reason
            ' EndProductDirectoryImageSet takes Item ByRef but has no Password parameter.
            Dim results() As Object = Me.Invoke("ProductDirectoryImageSet", New Object() {SessionID, Item, Password})
            ' The caller's Item is replaced by the item in the response. It becomes Nothing if the
            ' server returns none.
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginProductDirectoryImageSet(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array must list SessionID, Item and Password in the order of the blocking
            ' method's parameters, because the serializer maps it to parameters by position.
            Return Me.BeginInvoke("ProductDirectoryImageSet", New Object() {SessionID, Item, Password}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndProductDirectoryImageSet(ByVal asyncResult As System.IAsyncResult, ByRef Item As csDtoProductDirectoryItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Item = CType(results(1),csDtoProductDirectoryItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub ProductDirectoryImageSetAsync(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal Password As String)
            Me.ProductDirectoryImageSetAsync(SessionID, Item, Password, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub ProductDirectoryImageSetAsync(ByVal SessionID As String, ByVal Item As csDtoProductDirectoryItem, ByVal Password As String, ByVal userState As Object)
            If (Me.ProductDirectoryImageSetOperationCompleted Is Nothing) Then
                Me.ProductDirectoryImageSetOperationCompleted = AddressOf Me.OnProductDirectoryImageSetOperationCompleted
            End If
            Me.InvokeAsync("ProductDirectoryImageSet", New Object() {SessionID, Item, Password}, Me.ProductDirectoryImageSetOperationCompleted, userState)
        End Sub

        Private Sub OnProductDirectoryImageSetOperationCompleted(ByVal arg As Object)
            If (Not (Me.ProductDirectoryImageSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent ProductDirectoryImageSetCompleted(Me, New ProductDirectoryImageSetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TableListGet(ByVal SessionID As String, ByVal ProductCode As String) As csDtoTableList
            ' ProductCode is passed to the server unchecked. A Nothing result from the cast
            ' reaches the caller as is.
            Dim results() As Object = Me.Invoke("TableListGet", New Object() {SessionID, ProductCode})
            Return CType(results(0),csDtoTableList)
        End Function

        '''<remarks/>
        Public Function BeginTableListGet(ByVal SessionID As String, ByVal ProductCode As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TableListGet", New Object() {SessionID, ProductCode}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndTableListGet(ByVal asyncResult As System.IAsyncResult) As csDtoTableList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoTableList)
        End Function

        '''<remarks/>
        Public Overloads Sub TableListGetAsync(ByVal SessionID As String, ByVal ProductCode As String)
            Me.TableListGetAsync(SessionID, ProductCode, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub TableListGetAsync(ByVal SessionID As String, ByVal ProductCode As String, ByVal userState As Object)
            If (Me.TableListGetOperationCompleted Is Nothing) Then
                Me.TableListGetOperationCompleted = AddressOf Me.OnTableListGetOperationCompleted
            End If
            ' The answer is delivered only through TableListGetCompleted. A call started without a
            ' handler attached loses its result.
            Me.InvokeAsync("TableListGet", New Object() {SessionID, ProductCode}, Me.TableListGetOperationCompleted, userState)
        End Sub

        Private Sub OnTableListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.TableListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TableListGetCompleted(Me, New TableListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TableDetailsGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pTableItem As csDtoTableItem) As csDtoQueryFeedBackList
            ' Invoke finds this method by the name passed and reads its SOAP attribute. The string
            ' must equal the method name, and the array must match the parameters in count and
            ' order. In the returned array, index 0 holds the return value and each ByRef
            ' parameter follows in declaration order.
            Dim results() As Object = Me.Invoke("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem})
            ' This replaces the caller's object with the deserialized reply. If the reply omits
            ' the element, the caller's variable becomes Nothing.
            pTableItem = CType(results(1),csDtoTableItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginTableDetailsGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Every parameter is ByVal here because ByRef values cannot come back before the call
            ' ends. They come back through EndTableDetailsGet.
            Return Me.BeginInvoke("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Use the IAsyncResult returned by BeginTableDetailsGet on this same instance.
        ''' </summary>
        Public Function EndTableDetailsGet(ByVal asyncResult As System.IAsyncResult, ByRef pTableItem As csDtoTableItem) As csDtoQueryFeedBackList
            ' EndInvoke waits if the call is still running and rethrows its failure. A server
            ' fault arrives as SoapException and a transport failure as WebException.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pTableItem = CType(results(1),csDtoTableItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' Starts the call with no userState. The result arrives only through
        ''' TableDetailsGetCompleted.
        ''' </summary>
        Public Overloads Sub TableDetailsGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem)
            Me.TableDetailsGetAsync(SessionID, pQueryItem, pTableItem, Nothing)
        End Sub

        ''' <summary>
        ''' The array order is SessionID, pQueryItem, pTableItem, matching the SOAP parameters.
        ''' </summary>
        Public Overloads Sub TableDetailsGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTableItem As csDtoTableItem, ByVal userState As Object)
            If (Me.TableDetailsGetOperationCompleted Is Nothing) Then
                ' The delegate is created on the first async call and then reused. InvokeAsync
                ' posts completion through the SynchronizationContext captured when the call
                ' starts. In Windows Forms, a call started on the UI thread raises its event on
                ' that thread.
                Me.TableDetailsGetOperationCompleted = AddressOf Me.OnTableDetailsGetOperationCompleted
            End If
            ' userState is the key that CancelAsync uses. Give each outstanding call its own
            ' userState if it must be told apart or cancelled.
            Me.InvokeAsync("TableDetailsGet", New Object() {SessionID, pQueryItem, pTableItem}, Me.TableDetailsGetOperationCompleted, userState)
        End Sub

        Private Sub OnTableDetailsGetOperationCompleted(ByVal arg As Object)
            ' TableDetailsGetCompletedEvent is the backing field VB declares for the event. With
            ' no handler attached, the result and any error of the async call are dropped here.
            If (Not (Me.TableDetailsGetCompletedEvent) Is Nothing) Then
                ' The base class always passes InvokeCompletedEventArgs through the
                ' SendOrPostCallback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results has the same layout as the array from Invoke. It may be Nothing when
                ' Error is set or the call was cancelled.
                RaiseEvent TableDetailsGetCompleted(Me, New TableDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableLookupGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TableLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            ' results(1) is the lookup returned by the server and results(0) is the feedback list.
            Dim results() As Object = Me.Invoke("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup})
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' pLookup is sent as input only. The filled lookup is read back through EndTableLookupGet.
        ''' </summary>
        Public Function BeginTableLookupGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup}, callback, asyncState)
        End Function

        Public Function EndTableLookupGet(ByVal asyncResult As System.IAsyncResult, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            ' The index layout matches TableLookupGet: 0 is feedback, 1 is pLookup.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub TableLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup)
            ' Passes Nothing as userState, so this call cannot be told apart from others without a
            ' state object.
            Me.TableLookupGetAsync(SessionID, pQueryItem, pLookup, Nothing)
        End Sub

        Public Overloads Sub TableLookupGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal userState As Object)
            ' Created once per instance and shared by every TableLookupGet async call.
            If (Me.TableLookupGetOperationCompleted Is Nothing) Then
                Me.TableLookupGetOperationCompleted = AddressOf Me.OnTableLookupGetOperationCompleted
            End If
            Me.InvokeAsync("TableLookupGet", New Object() {SessionID, pQueryItem, pLookup}, Me.TableLookupGetOperationCompleted, userState)
        End Sub

        Private Sub OnTableLookupGetOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the completed call is discarded.
            If (Not (Me.TableLookupGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TableLookupGetCompleted(Me, New TableLookupGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TableLookupHiddenGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TableLookupHiddenGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean) As csDtoQueryFeedBackList
            ' ShowHiddenTables is sent but not returned, so index 1 is still pLookup.
            Dim results() As Object = Me.Invoke("TableLookupHiddenGet", New Object() {SessionID, pQueryItem, pLookup, ShowHiddenTables})
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginTableLookupHiddenGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TableLookupHiddenGet", New Object() {SessionID, pQueryItem, pLookup, ShowHiddenTables}, callback, asyncState)
        End Function

        ''' <summary>
        ''' Only pLookup comes back, because ShowHiddenTables is input only.
        ''' </summary>
        Public Function EndTableLookupHiddenGet(ByVal asyncResult As System.IAsyncResult, ByRef pLookup As csDtoLookup) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pLookup = CType(results(1),csDtoLookup)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub TableLookupHiddenGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean)
            ' Passes Nothing as userState. The ShowHiddenTables value is forwarded unchanged.
            Me.TableLookupHiddenGetAsync(SessionID, pQueryItem, pLookup, ShowHiddenTables, Nothing)
        End Sub

        Public Overloads Sub TableLookupHiddenGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pLookup As csDtoLookup, ByVal ShowHiddenTables As Boolean, ByVal userState As Object)
            If (Me.TableLookupHiddenGetOperationCompleted Is Nothing) Then
                Me.TableLookupHiddenGetOperationCompleted = AddressOf Me.OnTableLookupHiddenGetOperationCompleted
            End If
            ' ShowHiddenTables must stay fourth so it matches the declared parameter order.
            Me.InvokeAsync("TableLookupHiddenGet", New Object() {SessionID, pQueryItem, pLookup, ShowHiddenTables}, Me.TableLookupHiddenGetOperationCompleted, userState)
        End Sub

        Private Sub OnTableLookupHiddenGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.TableLookupHiddenGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TableLookupHiddenGetCompleted(Me, New TableLookupHiddenGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
            ' results(1) is the tree list returned by the server.
            Dim results() As Object = Me.Invoke("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList})
            pTreeList = CType(results(1),csDtoTreeList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' pTreeList is sent ByVal. The returned list comes from EndTreeListGet.
        ''' </summary>
        Public Function BeginTreeListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList}, callback, asyncState)
        End Function

        Public Function EndTreeListGet(ByVal asyncResult As System.IAsyncResult, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' 0 is feedback and 1 is pTreeList, as in TreeListGet.
            pTreeList = CType(results(1),csDtoTreeList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub TreeListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList)
            ' Passes Nothing as userState.
            Me.TreeListGetAsync(SessionID, pQueryItem, pTreeList, Nothing)
        End Sub

        Public Overloads Sub TreeListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeList As csDtoTreeList, ByVal userState As Object)
            ' Created once and reused for every TreeListGet async call.
            If (Me.TreeListGetOperationCompleted Is Nothing) Then
                Me.TreeListGetOperationCompleted = AddressOf Me.OnTreeListGetOperationCompleted
            End If
            Me.InvokeAsync("TreeListGet", New Object() {SessionID, pQueryItem, pTreeList}, Me.TreeListGetOperationCompleted, userState)
        End Sub

        Private Sub OnTreeListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeListGetCompleted(Me, New TreeListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeBranchListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeBranchListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
            ' pCodePath is input only, so index 1 is pTreeList and not the path.
            Dim results() As Object = Me.Invoke("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList})
            pTreeList = CType(results(1),csDtoTreeList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginTreeBranchListGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The array order is SessionID, pQueryItem, pCodePath, pTreeList, matching the SOAP
            ' parameters.
            Return Me.BeginInvoke("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList}, callback, asyncState)
        End Function

        Public Function EndTreeBranchListGet(ByVal asyncResult As System.IAsyncResult, ByRef pTreeList As csDtoTreeList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Only pTreeList is returned, so it sits at index 1.
            pTreeList = CType(results(1),csDtoTreeList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub TreeBranchListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList)
            ' Passes Nothing as userState.
            Me.TreeBranchListGetAsync(SessionID, pQueryItem, pCodePath, pTreeList, Nothing)
        End Sub

        Public Overloads Sub TreeBranchListGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pCodePath As String, ByVal pTreeList As csDtoTreeList, ByVal userState As Object)
            ' Created once and reused for every TreeBranchListGet async call.
            If (Me.TreeBranchListGetOperationCompleted Is Nothing) Then
                Me.TreeBranchListGetOperationCompleted = AddressOf Me.OnTreeBranchListGetOperationCompleted
            End If
            Me.InvokeAsync("TreeBranchListGet", New Object() {SessionID, pQueryItem, pCodePath, pTreeList}, Me.TreeBranchListGetOperationCompleted, userState)
        End Sub

        Private Sub OnTreeBranchListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeBranchListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeBranchListGetCompleted(Me, New TreeBranchListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeRecursiveGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeRecursiveGet(ByVal SessionID As String, ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short) As csDtoQueryFeedBackList
            ' The server may change the query item as well as fill the list, so both are ByRef.
            ' results(1) is pQueryItem and results(2) is pTreeRecursiveList, in the order they are
            ' declared. DepthLimit is input only and has no slot in results.
            Dim results() As Object = Me.Invoke("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit})
            pQueryItem = CType(results(1),csDtoQueryItem)
            pTreeRecursiveList = CType(results(2),csDtoTreeRecursiveList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' Both ByRef values of the blocking form are passed ByVal here. They come back through
        ''' EndTreeRecursiveGet.
        ''' </summary>
        Public Function BeginTreeRecursiveGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' DepthLimit is a Short and is serialized as a 16-bit value, so it ranges from -32768
            ' to 32767.
            Return Me.BeginInvoke("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit}, callback, asyncState)
        End Function

        Public Function EndTreeRecursiveGet(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem, ByRef pTreeRecursiveList As csDtoTreeRecursiveList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same two-slot layout as TreeRecursiveGet: 1 is pQueryItem and 2 is
            ' pTreeRecursiveList.
            pQueryItem = CType(results(1),csDtoQueryItem)
            pTreeRecursiveList = CType(results(2),csDtoTreeRecursiveList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub TreeRecursiveGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short)
            ' Passes Nothing as userState. DepthLimit is forwarded as given.
            Me.TreeRecursiveGetAsync(SessionID, pQueryItem, pTreeRecursiveList, DepthLimit, Nothing)
        End Sub

        Public Overloads Sub TreeRecursiveGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pTreeRecursiveList As csDtoTreeRecursiveList, ByVal DepthLimit As Short, ByVal userState As Object)
            ' Created once and reused for every TreeRecursiveGet async call.
            If (Me.TreeRecursiveGetOperationCompleted Is Nothing) Then
                Me.TreeRecursiveGetOperationCompleted = AddressOf Me.OnTreeRecursiveGetOperationCompleted
            End If
            Me.InvokeAsync("TreeRecursiveGet", New Object() {SessionID, pQueryItem, pTreeRecursiveList, DepthLimit}, Me.TreeRecursiveGetOperationCompleted, userState)
        End Sub

        Private Sub OnTreeRecursiveGetOperationCompleted(ByVal arg As Object)
            ' With no handler, both returned objects and any error are discarded.
            If (Not (Me.TreeRecursiveGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeRecursiveGetCompleted(Me, New TreeRecursiveGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageTransKeysGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LanguageTransKeysGet(ByVal SessionID As String, ByRef pTransList As csDtoTranslateList) As Boolean
            ' The result is a Boolean, not a feedback list. Index 1 is the translate list.
            Dim results() As Object = Me.Invoke("LanguageTransKeysGet", New Object() {SessionID, pTransList})
            pTransList = CType(results(1),csDtoTranslateList)
            ' CType(Nothing, Boolean) gives False, so a missing return value reads as False.
            Return CType(results(0),Boolean)
        End Function

        Public Function BeginLanguageTransKeysGet(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' pTransList is sent as input only. The filled list is read back through
            ' EndLanguageTransKeysGet.
            Return Me.BeginInvoke("LanguageTransKeysGet", New Object() {SessionID, pTransList}, callback, asyncState)
        End Function

        Public Function EndLanguageTransKeysGet(ByVal asyncResult As System.IAsyncResult, ByRef pTransList As csDtoTranslateList) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pTransList = CType(results(1),csDtoTranslateList)
            ' As in the blocking form, a missing value reads as False.
            Return CType(results(0),Boolean)
        End Function

        Public Overloads Sub LanguageTransKeysGetAsync(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList)
            ' Passes Nothing as userState.
            Me.LanguageTransKeysGetAsync(SessionID, pTransList, Nothing)
        End Sub

        Public Overloads Sub LanguageTransKeysGetAsync(ByVal SessionID As String, ByVal pTransList As csDtoTranslateList, ByVal userState As Object)
            ' Created once and reused for every LanguageTransKeysGet async call.
            If (Me.LanguageTransKeysGetOperationCompleted Is Nothing) Then
                Me.LanguageTransKeysGetOperationCompleted = AddressOf Me.OnLanguageTransKeysGetOperationCompleted
            End If
            Me.InvokeAsync("LanguageTransKeysGet", New Object() {SessionID, pTransList}, Me.LanguageTransKeysGetOperationCompleted, userState)
        End Sub

        Private Sub OnLanguageTransKeysGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.LanguageTransKeysGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LanguageTransKeysGetCompleted(Me, New LanguageTransKeysGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageTransMes", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LanguageTransMes(ByVal SessionID As String, ByRef LanguageKey As String) As String
            ' LanguageKey goes out as input and comes back as results(1). The message text is
            ' results(0).
            Dim results() As Object = Me.Invoke("LanguageTransMes", New Object() {SessionID, LanguageKey})
            ' The caller's key is overwritten by whatever the server returns. It may be Nothing if
            ' the reply omits the element.
            LanguageKey = CType(results(1),String)
            Return CType(results(0),String)
        End Function

        Public Function BeginLanguageTransMes(ByVal SessionID As String, ByVal LanguageKey As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' LanguageKey is ByVal here. The returned key comes from EndLanguageTransMes.
            Return Me.BeginInvoke("LanguageTransMes", New Object() {SessionID, LanguageKey}, callback, asyncState)
        End Function

        Public Function EndLanguageTransMes(ByVal asyncResult As System.IAsyncResult, ByRef LanguageKey As String) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The key is at index 1 and the message at index 0, as in LanguageTransMes.
            LanguageKey = CType(results(1),String)
            Return CType(results(0),String)
        End Function

        Public Overloads Sub LanguageTransMesAsync(ByVal SessionID As String, ByVal LanguageKey As String)
            ' Passes Nothing as userState. The returned key is available only through the
            ' completed event.
            Me.LanguageTransMesAsync(SessionID, LanguageKey, Nothing)
        End Sub

        Public Overloads Sub LanguageTransMesAsync(ByVal SessionID As String, ByVal LanguageKey As String, ByVal userState As Object)
            ' Created once and reused for every LanguageTransMes async call.
            If (Me.LanguageTransMesOperationCompleted Is Nothing) Then
                Me.LanguageTransMesOperationCompleted = AddressOf Me.OnLanguageTransMesOperationCompleted
            End If
            Me.InvokeAsync("LanguageTransMes", New Object() {SessionID, LanguageKey}, Me.LanguageTransMesOperationCompleted, userState)
        End Sub

        Private Sub OnLanguageTransMesOperationCompleted(ByVal arg As Object)
            If (Not (Me.LanguageTransMesCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LanguageTransMesCompleted(Me, New LanguageTransMesCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LanguageListGet(ByVal SessionID As String) As csDtoLanguageList
            ' There is no ByRef parameter, so only index 0 is used.
            Dim results() As Object = Me.Invoke("LanguageListGet", New Object() {SessionID})
            Return CType(results(0),csDtoLanguageList)
        End Function

        Public Function BeginLanguageListGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("LanguageListGet", New Object() {SessionID}, callback, asyncState)
        End Function

        Public Function EndLanguageListGet(ByVal asyncResult As System.IAsyncResult) As csDtoLanguageList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' There are no ByRef parameters, so only the return value at index 0 is read.
            Return CType(results(0),csDtoLanguageList)
        End Function

        Public Overloads Sub LanguageListGetAsync(ByVal SessionID As String)
            ' Passes Nothing as userState.
            Me.LanguageListGetAsync(SessionID, Nothing)
        End Sub

        Public Overloads Sub LanguageListGetAsync(ByVal SessionID As String, ByVal userState As Object)
            ' Created once and reused for every LanguageListGet async call.
            If (Me.LanguageListGetOperationCompleted Is Nothing) Then
                Me.LanguageListGetOperationCompleted = AddressOf Me.OnLanguageListGetOperationCompleted
            End If
            Me.InvokeAsync("LanguageListGet", New Object() {SessionID}, Me.LanguageListGetOperationCompleted, userState)
        End Sub

        Private Sub OnLanguageListGetOperationCompleted(ByVal arg As Object)
            ' With no handler, the returned language list is discarded.
            If (Not (Me.LanguageListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent LanguageListGetCompleted(Me, New LanguageListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageSet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Sub LanguageSet(ByVal SessionID As String, ByVal Language As LS_LANGUAGE)
            ' There is no return value, but Invoke still waits for the response. A server fault is
            ' raised as SoapException, and the empty result array is ignored.
            Me.Invoke("LanguageSet", New Object() {SessionID, Language})
        End Sub

        Public Function BeginLanguageSet(ByVal SessionID As String, ByVal Language As LS_LANGUAGE, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The language is sent as a LS_LANGUAGE value. It is serialized by its XML enumeration
            ' name, not its number.
            Return Me.BeginInvoke("LanguageSet", New Object() {SessionID, Language}, callback, asyncState)
        End Function

        Public Sub EndLanguageSet(ByVal asyncResult As System.IAsyncResult)
            ' EndInvoke is called only to finish the call and surface its failure. There is
            ' nothing to return.
            Me.EndInvoke(asyncResult)
        End Sub

        Public Overloads Sub LanguageSetAsync(ByVal SessionID As String, ByVal Language As LS_LANGUAGE)
            ' Passes Nothing as userState. Completion can only be matched through any event raised
            ' for it.
            Me.LanguageSetAsync(SessionID, Language, Nothing)
        End Sub


        '''<remarks/>
        Public Overloads Sub LanguageSetAsync(ByVal SessionID As String, ByVal Language As LS_LANGUAGE, ByVal userState As Object)
            ' The delegate is built on first use and cached, so repeated calls do not create a new
            ' one each time.
            If (Me.LanguageSetOperationCompleted Is Nothing) Then
                Me.LanguageSetOperationCompleted = AddressOf Me.OnLanguageSetOperationCompleted
            End If
            ' InvokeAsync returns at once. The callback runs later on the synchronization context
            ' that was current when this call was made, so a caller on a UI thread gets its
            ' completion there.
            Me.InvokeAsync("LanguageSet", New Object() {SessionID, Language}, Me.LanguageSetOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' arg is the InvokeCompletedEventArgs that the base class passes to the callback given to
        ''' InvokeAsync, which is why the cast below holds.
        ''' </summary>
        Private Sub OnLanguageSetOperationCompleted(ByVal arg As Object)
            ' LanguageSetCompletedEvent is the hidden field behind the LanguageSetCompleted event
            ' and is Nothing while no handler is attached. In that case the outcome, including any
            ' Error, is dropped without notice.
            If (Not (Me.LanguageSetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' LanguageSet returns no value, so plain AsyncCompletedEventArgs carries only the
                ' error, the cancel flag and the user state; there are no Results to pass on.
                RaiseEvent LanguageSetCompleted(Me, New System.ComponentModel.AsyncCompletedEventArgs(invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/LanguageGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function LanguageGet(ByVal SessionID As String) As LS_LANGUAGE
            ' The string must match this method's own name, because Invoke finds the
            ' SoapDocumentMethod attribute through it; renaming only one side fails at run time,
            ' not at compile time. The array order must match the parameter order of the wrapped
            ' request.
            Dim results() As Object = Me.Invoke("LanguageGet", New Object() {SessionID})
            ' Element 0 of the response array is always the return value; any ByRef parameters
            ' follow from element 1 on, in declaration order.
            Return CType(results(0),LS_LANGUAGE)
        End Function

        '''<remarks/>
        Public Function BeginLanguageGet(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Begin starts the request and returns without waiting. The result can only be read
            ' through EndLanguageGet with the IAsyncResult returned here.
            Return Me.BeginInvoke("LanguageGet", New Object() {SessionID}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndLanguageGet(ByVal asyncResult As System.IAsyncResult) As LS_LANGUAGE
            ' EndInvoke waits if the call has not finished yet, and rethrows any fault or
            ' transport error raised during the call.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),LS_LANGUAGE)
        End Function

        '''<remarks/>
        Public Overloads Sub LanguageGetAsync(ByVal SessionID As String)
            ' With Nothing as user state, a handler cannot tell this call apart from another
            ' LanguageGet still outstanding.
            Me.LanguageGetAsync(SessionID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub LanguageGetAsync(ByVal SessionID As String, ByVal userState As Object)
            If (Me.LanguageGetOperationCompleted Is Nothing) Then
                Me.LanguageGetOperationCompleted = AddressOf Me.OnLanguageGetOperationCompleted
            End If
            Me.InvokeAsync("LanguageGet", New Object() {SessionID}, Me.LanguageGetOperationCompleted, userState)
        End Sub

        Private Sub OnLanguageGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.LanguageGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Error, Cancelled and Results all come from the same finished call; a handler
                ' should check Error and Cancelled before it uses the result.
                RaiseEvent LanguageGetCompleted(Me, New LanguageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DictionaryListGet(ByVal SessionID As String, ByVal Code As String) As csDtoDictionaryList
            Dim results() As Object = Me.Invoke("DictionaryListGet", New Object() {SessionID, Code})
            Return CType(results(0),csDtoDictionaryList)
        End Function

        '''<remarks/>
        Public Function BeginDictionaryListGet(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DictionaryListGet", New Object() {SessionID, Code}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndDictionaryListGet(ByVal asyncResult As System.IAsyncResult) As csDtoDictionaryList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoDictionaryList)
        End Function

        '''<remarks/>
        Public Overloads Sub DictionaryListGetAsync(ByVal SessionID As String, ByVal Code As String)
            ' With Nothing as user state, the completed event reports UserState as Nothing for
            ' this call.
            Me.DictionaryListGetAsync(SessionID, Code, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub DictionaryListGetAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.DictionaryListGetOperationCompleted Is Nothing) Then
                Me.DictionaryListGetOperationCompleted = AddressOf Me.OnDictionaryListGetOperationCompleted
            End If
            Me.InvokeAsync("DictionaryListGet", New Object() {SessionID, Code}, Me.DictionaryListGetOperationCompleted, userState)
        End Sub

        Private Sub OnDictionaryListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.DictionaryListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DictionaryListGetCompleted(Me, New DictionaryListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DinctionaryFindDescription", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DinctionaryFindDescription(ByVal SessionID As String, ByVal Code As String) As String
            ' DinctionaryFindDescription is written here exactly as in the SOAP action of the
            ' attribute above. The method name, this string and the service operation must stay
            ' identical.
            Dim results() As Object = Me.Invoke("DinctionaryFindDescription", New Object() {SessionID, Code})
            ' If the response carries no value, results(0) is Nothing and the caller gets Nothing
            ' rather than an exception.
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Function BeginDinctionaryFindDescription(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DinctionaryFindDescription", New Object() {SessionID, Code}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndDinctionaryFindDescription(ByVal asyncResult As System.IAsyncResult) As String
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),String)
        End Function

        '''<remarks/>
        Public Overloads Sub DinctionaryFindDescriptionAsync(ByVal SessionID As String, ByVal Code As String)
            Me.DinctionaryFindDescriptionAsync(SessionID, Code, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub DinctionaryFindDescriptionAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.DinctionaryFindDescriptionOperationCompleted Is Nothing) Then
                Me.DinctionaryFindDescriptionOperationCompleted = AddressOf Me.OnDinctionaryFindDescriptionOperationCompleted
            End If
            Me.InvokeAsync("DinctionaryFindDescription", New Object() {SessionID, Code}, Me.DinctionaryFindDescriptionOperationCompleted, userState)
        End Sub

        Private Sub OnDinctionaryFindDescriptionOperationCompleted(ByVal arg As Object)
            If (Not (Me.DinctionaryFindDescriptionCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DinctionaryFindDescriptionCompleted(Me, New DinctionaryFindDescriptionCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DictionaryUpdate(ByVal SessionID As String, ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
            ' pDictionaryItem is sent as it stands, and the service returns a version of it as
            ' element 1 of the response.
            Dim results() As Object = Me.Invoke("DictionaryUpdate", New Object() {SessionID, pDictionaryItem})
            ' The caller's variable is pointed at the object read from the response, not updated
            ' in place. Any other reference to the item that was sent still sees the old values.
            pDictionaryItem = CType(results(1),csDtoDictionaryItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginDictionaryUpdate(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' pDictionaryItem is ByVal here because the updated item only exists once the call has
            ' finished; it comes back through EndDictionaryUpdate.
            Return Me.BeginInvoke("DictionaryUpdate", New Object() {SessionID, pDictionaryItem}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndDictionaryUpdate(ByVal asyncResult As System.IAsyncResult, ByRef pDictionaryItem As csDtoDictionaryItem) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As on the synchronous path, element 1 holds the item the service sent back.
            pDictionaryItem = CType(results(1),csDtoDictionaryItem)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub DictionaryUpdateAsync(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem)
            Me.DictionaryUpdateAsync(SessionID, pDictionaryItem, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub DictionaryUpdateAsync(ByVal SessionID As String, ByVal pDictionaryItem As csDtoDictionaryItem, ByVal userState As Object)
            If (Me.DictionaryUpdateOperationCompleted Is Nothing) Then
                Me.DictionaryUpdateOperationCompleted = AddressOf Me.OnDictionaryUpdateOperationCompleted
            End If
            ' On this path the updated item is never written to a caller variable; it exists only
            ' in the Results array handed to the completed event.
            Me.InvokeAsync("DictionaryUpdate", New Object() {SessionID, pDictionaryItem}, Me.DictionaryUpdateOperationCompleted, userState)
        End Sub

        Private Sub OnDictionaryUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.DictionaryUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DictionaryUpdateCompleted(Me, New DictionaryUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/DictionaryDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function DictionaryDelete(ByVal SessionID As String, ByVal Code As String) As Boolean
            ' Only the Code identifies the entry to delete; the Boolean reply is the service's own
            ' report of the outcome.
            Dim results() As Object = Me.Invoke("DictionaryDelete", New Object() {SessionID, Code})
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginDictionaryDelete(ByVal SessionID As String, ByVal Code As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("DictionaryDelete", New Object() {SessionID, Code}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndDictionaryDelete(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub DictionaryDeleteAsync(ByVal SessionID As String, ByVal Code As String)
            Me.DictionaryDeleteAsync(SessionID, Code, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub DictionaryDeleteAsync(ByVal SessionID As String, ByVal Code As String, ByVal userState As Object)
            If (Me.DictionaryDeleteOperationCompleted Is Nothing) Then
                Me.DictionaryDeleteOperationCompleted = AddressOf Me.OnDictionaryDeleteOperationCompleted
            End If
            Me.InvokeAsync("DictionaryDelete", New Object() {SessionID, Code}, Me.DictionaryDeleteOperationCompleted, userState)
        End Sub

        Private Sub OnDictionaryDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.DictionaryDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent DictionaryDeleteCompleted(Me, New DictionaryDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFind", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyFind(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer) As csDtoTreeHierarchyItem
            Dim results() As Object = Me.Invoke("TreeHierarchyFind", New Object() {SessionID, Category, NodeID})
            Return CType(results(0),csDtoTreeHierarchyItem)
        End Function

        '''<remarks/>
        Public Function BeginTreeHierarchyFind(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TreeHierarchyFind", New Object() {SessionID, Category, NodeID}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndTreeHierarchyFind(ByVal asyncResult As System.IAsyncResult) As csDtoTreeHierarchyItem
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoTreeHierarchyItem)
        End Function

        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer)
            Me.TreeHierarchyFindAsync(SessionID, Category, NodeID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal NodeID As Integer, ByVal userState As Object)
            If (Me.TreeHierarchyFindOperationCompleted Is Nothing) Then
                Me.TreeHierarchyFindOperationCompleted = AddressOf Me.OnTreeHierarchyFindOperationCompleted
            End If
            Me.InvokeAsync("TreeHierarchyFind", New Object() {SessionID, Category, NodeID}, Me.TreeHierarchyFindOperationCompleted, userState)
        End Sub

        Private Sub OnTreeHierarchyFindOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyFindCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyFindCompleted(Me, New TreeHierarchyFindCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFindSiblings", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyFindSiblings(ByVal SessionID As String, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
            ' Unlike TreeHierarchyFind, Category and ParentID are ByRef. The service sends both
            ' back, and this call overwrites the caller's variables with those values.
            Dim results() As Object = Me.Invoke("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID})
            ' Element 1 is Category and element 2 is ParentID, following the ByRef parameters in
            ' declaration order. Both are Integer, so swapping these two lines would still compile
            ' and quietly cross the values.
            Category = CType(results(1),Integer)
            ParentID = CType(results(2),Integer)
            Return CType(results(0),csDtoTreeHierarchyList)
        End Function

        '''<remarks/>
        Public Function BeginTreeHierarchyFindSiblings(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Category and ParentID are ByVal here. The values the service sends back arrive
            ' through the ByRef parameters of EndTreeHierarchyFindSiblings instead.
            Return Me.BeginInvoke("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndTreeHierarchyFindSiblings(ByVal asyncResult As System.IAsyncResult, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The same index rule as the synchronous call applies: element 1 goes to Category and
            ' element 2 to ParentID.
            Category = CType(results(1),Integer)
            ParentID = CType(results(2),Integer)
            Return CType(results(0),csDtoTreeHierarchyList)
        End Function

        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindSiblingsAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer)
            Me.TreeHierarchyFindSiblingsAsync(SessionID, Category, ParentID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindSiblingsAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal userState As Object)
            If (Me.TreeHierarchyFindSiblingsOperationCompleted Is Nothing) Then
                Me.TreeHierarchyFindSiblingsOperationCompleted = AddressOf Me.OnTreeHierarchyFindSiblingsOperationCompleted
            End If
            ' The Async path never changes the caller's Category or ParentID; the values sent back
            ' stay inside the Results of the completed event.
            Me.InvokeAsync("TreeHierarchyFindSiblings", New Object() {SessionID, Category, ParentID}, Me.TreeHierarchyFindSiblingsOperationCompleted, userState)
        End Sub

        Private Sub OnTreeHierarchyFindSiblingsOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyFindSiblingsCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyFindSiblingsCompleted(Me, New TreeHierarchyFindSiblingsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyFindChildren", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyFindChildren(ByVal SessionID As String, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
            ' The parameters are sent back the same way as in TreeHierarchyFindSiblings: element 1
            ' is written to Category and element 2 to ParentID once the call returns.
            Dim results() As Object = Me.Invoke("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID})
            Category = CType(results(1),Integer)
            ParentID = CType(results(2),Integer)
            Return CType(results(0),csDtoTreeHierarchyList)
        End Function

        '''<remarks/>
        Public Function BeginTreeHierarchyFindChildren(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndTreeHierarchyFindChildren(ByVal asyncResult As System.IAsyncResult, ByRef Category As Integer, ByRef ParentID As Integer) As csDtoTreeHierarchyList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Element 1 goes to Category and element 2 to ParentID, in the same order as the
            ' synchronous call.
            Category = CType(results(1),Integer)
            ParentID = CType(results(2),Integer)
            Return CType(results(0),csDtoTreeHierarchyList)
        End Function

        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindChildrenAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer)
            Me.TreeHierarchyFindChildrenAsync(SessionID, Category, ParentID, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub TreeHierarchyFindChildrenAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal ParentID As Integer, ByVal userState As Object)
            If (Me.TreeHierarchyFindChildrenOperationCompleted Is Nothing) Then
                Me.TreeHierarchyFindChildrenOperationCompleted = AddressOf Me.OnTreeHierarchyFindChildrenOperationCompleted
            End If
            Me.InvokeAsync("TreeHierarchyFindChildren", New Object() {SessionID, Category, ParentID}, Me.TreeHierarchyFindChildrenOperationCompleted, userState)
        End Sub

        Private Sub OnTreeHierarchyFindChildrenOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyFindChildrenCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyFindChildrenCompleted(Me, New TreeHierarchyFindChildrenCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyDelete", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyDelete(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
            ' The list is sent, then replaced by the list in element 1 of the response. Afterwards
            ' the caller's variable refers to what the service returned, not to what was sent.
            Dim results() As Object = Me.Invoke("TreeHierarchyDelete", New Object() {SessionID, List})
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginTreeHierarchyDelete(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' List is ByVal here; the list the service returns is handed back only through
            ' EndTreeHierarchyDelete.
            Return Me.BeginInvoke("TreeHierarchyDelete", New Object() {SessionID, List}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndTreeHierarchyDelete(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub TreeHierarchyDeleteAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
            Me.TreeHierarchyDeleteAsync(SessionID, List, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub TreeHierarchyDeleteAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
            If (Me.TreeHierarchyDeleteOperationCompleted Is Nothing) Then
                Me.TreeHierarchyDeleteOperationCompleted = AddressOf Me.OnTreeHierarchyDeleteOperationCompleted
            End If
            ' On this path the returned list reaches the handler only inside the Results of the
            ' completed event; the list that was passed in is left as it was.
            Me.InvokeAsync("TreeHierarchyDelete", New Object() {SessionID, List}, Me.TreeHierarchyDeleteOperationCompleted, userState)
        End Sub

        Private Sub OnTreeHierarchyDeleteOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyDeleteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyDeleteCompleted(Me, New TreeHierarchyDeleteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyDeleteAll", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyDeleteAll(ByVal SessionID As String, ByVal Category As Integer) As Boolean
            ' Unlike TreeHierarchyDelete, no node list is sent; the call is scoped by SessionID
            ' and Category alone.
            Dim results() As Object = Me.Invoke("TreeHierarchyDeleteAll", New Object() {SessionID, Category})
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginTreeHierarchyDeleteAll(ByVal SessionID As String, ByVal Category As Integer, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("TreeHierarchyDeleteAll", New Object() {SessionID, Category}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndTreeHierarchyDeleteAll(ByVal asyncResult As System.IAsyncResult) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub TreeHierarchyDeleteAllAsync(ByVal SessionID As String, ByVal Category As Integer)
            ' With Nothing as user state, handlers receive UserState as Nothing for this call.
            Me.TreeHierarchyDeleteAllAsync(SessionID, Category, Nothing)
        End Sub


        '''<remarks/>
        Public Overloads Sub TreeHierarchyDeleteAllAsync(ByVal SessionID As String, ByVal Category As Integer, ByVal userState As Object)
            ' The delegate is created once and cached, so later calls reuse it. It is posted
            ' through the synchronization context captured when InvokeAsync is called, so under a
            ' UI context the completion event is raised on the UI thread.
            If (Me.TreeHierarchyDeleteAllOperationCompleted Is Nothing) Then
                Me.TreeHierarchyDeleteAllOperationCompleted = AddressOf Me.OnTreeHierarchyDeleteAllOperationCompleted
            End If
            ' The operation name must equal the name of an attributed method on this class. The
            ' base class takes the SOAP action, namespaces and parameter shape from that method's
            ' attribute.
            Me.InvokeAsync("TreeHierarchyDeleteAll", New Object() {SessionID, Category}, Me.TreeHierarchyDeleteAllOperationCompleted, userState)
        End Sub

        Private Sub OnTreeHierarchyDeleteAllOperationCompleted(ByVal arg As Object)
            ' The event's hidden backing field is Nothing while no handler is attached. In that
            ' case the outcome of the call, including any error, is dropped without notice.
            If (Not (Me.TreeHierarchyDeleteAllCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are passed on without being read. A failed or
                ' cancelled call therefore reaches the handler instead of throwing here.
                RaiseEvent TreeHierarchyDeleteAllCompleted(Me, New TreeHierarchyDeleteAllCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyAdd", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyAdd(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
            ' This blocks the calling thread until the response arrives or the proxy's Timeout
            ' passes. A SOAP fault from the service is thrown here as an exception, and no value
            ' is assigned to List.
            Dim results() As Object = Me.Invoke("TreeHierarchyAdd", New Object() {SessionID, List})
            ' List is replaced by the object deserialized from the response. The caller's variable
            ' then points to a new instance, and the one it held before is left unchanged by the
            ' service.
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginTreeHierarchyAdd(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' List is taken ByVal here. The list as the service returns it is available only
            ' through EndTreeHierarchyAdd.
            Return Me.BeginInvoke("TreeHierarchyAdd", New Object() {SessionID, List}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndTreeHierarchyAdd(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
            ' EndInvoke waits if the call has not finished yet. It also rethrows any failure from
            ' the background call, before List is touched.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub TreeHierarchyAddAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
            ' Nothing is passed as userState, so the handler cannot use UserState to tell
            ' overlapping calls of this operation apart.
            Me.TreeHierarchyAddAsync(SessionID, List, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub TreeHierarchyAddAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
            If (Me.TreeHierarchyAddOperationCompleted Is Nothing) Then
                Me.TreeHierarchyAddOperationCompleted = AddressOf Me.OnTreeHierarchyAddOperationCompleted
            End If
            ' userState comes back unchanged in the event args. It is also the token CancelAsync
            ' uses to cancel this particular call.
            Me.InvokeAsync("TreeHierarchyAdd", New Object() {SessionID, List}, Me.TreeHierarchyAddOperationCompleted, userState)
        End Sub

        Private Sub OnTreeHierarchyAddOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyAddCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyAddCompleted(Me, New TreeHierarchyAddCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/TreeHierarchyUpdate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function TreeHierarchyUpdate(ByVal SessionID As String, ByRef List As csDtoTreeHierarchyList) As Boolean
            Dim results() As Object = Me.Invoke("TreeHierarchyUpdate", New Object() {SessionID, List})
            ' As with the add call, the service's version of the list replaces the caller's
            ' reference after the call returns.
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Function BeginTreeHierarchyUpdate(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Only the request is started here. The returned list and the result flag come from
            ' EndTreeHierarchyUpdate.
            Return Me.BeginInvoke("TreeHierarchyUpdate", New Object() {SessionID, List}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndTreeHierarchyUpdate(ByVal asyncResult As System.IAsyncResult, ByRef List As csDtoTreeHierarchyList) As Boolean
            Dim results() As Object = Me.EndInvoke(asyncResult)
            List = CType(results(1),csDtoTreeHierarchyList)
            Return CType(results(0),Boolean)
        End Function

        '''<remarks/>
        Public Overloads Sub TreeHierarchyUpdateAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList)
            Me.TreeHierarchyUpdateAsync(SessionID, List, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub TreeHierarchyUpdateAsync(ByVal SessionID As String, ByVal List As csDtoTreeHierarchyList, ByVal userState As Object)
            If (Me.TreeHierarchyUpdateOperationCompleted Is Nothing) Then
                Me.TreeHierarchyUpdateOperationCompleted = AddressOf Me.OnTreeHierarchyUpdateOperationCompleted
            End If
            ' The arguments are copied into the request array at this point. Changes to List after
            ' this call are not sent.
            Me.InvokeAsync("TreeHierarchyUpdate", New Object() {SessionID, List}, Me.TreeHierarchyUpdateOperationCompleted, userState)
        End Sub

        Private Sub OnTreeHierarchyUpdateOperationCompleted(ByVal arg As Object)
            If (Not (Me.TreeHierarchyUpdateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent TreeHierarchyUpdateCompleted(Me, New TreeHierarchyUpdateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecute", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecute(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            ' pRecordSet is sent in the request as well as replaced from the response. Any content
            ' it holds adds to the message.
            Dim results() As Object = Me.Invoke("QueryExecute", New Object() {SessionID, Query, pRecordSet})
            ' Index 1 is the only ByRef parameter; the feedback list at index 0 is the return
            ' value.
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryExecute(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The record set produced by the service is not written back here. Read it through
            ' EndQueryExecute.
            Return Me.BeginInvoke("QueryExecute", New Object() {SessionID, Query, pRecordSet}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryExecute(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryExecuteAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet)
            Me.QueryExecuteAsync(SessionID, Query, pRecordSet, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryExecuteAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
            If (Me.QueryExecuteOperationCompleted Is Nothing) Then
                Me.QueryExecuteOperationCompleted = AddressOf Me.OnQueryExecuteOperationCompleted
            End If
            ' The record set the service returns ends up in the event args results, not in the
            ' pRecordSet argument passed here.
            Me.InvokeAsync("QueryExecute", New Object() {SessionID, Query, pRecordSet}, Me.QueryExecuteOperationCompleted, userState)
        End Sub

        Private Sub OnQueryExecuteOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryExecuteCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryExecuteCompleted(Me, New QueryExecuteCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteBatch", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecuteBatch(ByVal SessionID As String, ByVal QueryList As csDtoQueryList) As csDtoRecordSetList
            ' With no ByRef parameters, the response array carries only the return value at index
            ' 0.
            Dim results() As Object = Me.Invoke("QueryExecuteBatch", New Object() {SessionID, QueryList})
            Return CType(results(0),csDtoRecordSetList)
        End Function

        '''<remarks/>
        Public Function BeginQueryExecuteBatch(ByVal SessionID As String, ByVal QueryList As csDtoQueryList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryExecuteBatch", New Object() {SessionID, QueryList}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryExecuteBatch(ByVal asyncResult As System.IAsyncResult) As csDtoRecordSetList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Failures of the background call are rethrown by EndInvoke before this cast runs.
            Return CType(results(0),csDtoRecordSetList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryExecuteBatchAsync(ByVal SessionID As String, ByVal QueryList As csDtoQueryList)
            Me.QueryExecuteBatchAsync(SessionID, QueryList, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryExecuteBatchAsync(ByVal SessionID As String, ByVal QueryList As csDtoQueryList, ByVal userState As Object)
            If (Me.QueryExecuteBatchOperationCompleted Is Nothing) Then
                Me.QueryExecuteBatchOperationCompleted = AddressOf Me.OnQueryExecuteBatchOperationCompleted
            End If
            ' A batch goes out as a single request, and one completion event follows for the whole
            ' batch.
            Me.InvokeAsync("QueryExecuteBatch", New Object() {SessionID, QueryList}, Me.QueryExecuteBatchOperationCompleted, userState)
        End Sub

        Private Sub OnQueryExecuteBatchOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryExecuteBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryExecuteBatchCompleted(Me, New QueryExecuteBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteSQL", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecuteSQL(ByVal SessionID As String, ByVal SQLstatement As String, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            ' The SQL text is sent as given. This proxy does not check or alter it.
            Dim results() As Object = Me.Invoke("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet})
            ' The record set returned by the service replaces the caller's variable. Index 0 holds
            ' the feedback list.
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryExecuteSQL(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryExecuteSQL(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryExecuteSQLAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet)
            Me.QueryExecuteSQLAsync(SessionID, SQLstatement, pRecordSet, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryExecuteSQLAsync(ByVal SessionID As String, ByVal SQLstatement As String, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
            If (Me.QueryExecuteSQLOperationCompleted Is Nothing) Then
                Me.QueryExecuteSQLOperationCompleted = AddressOf Me.OnQueryExecuteSQLOperationCompleted
            End If
            ' Because a single cached delegate serves all calls of this operation, the handler
            ' separates concurrent SQL calls only by userState.
            Me.InvokeAsync("QueryExecuteSQL", New Object() {SessionID, SQLstatement, pRecordSet}, Me.QueryExecuteSQLOperationCompleted, userState)
        End Sub

        Private Sub OnQueryExecuteSQLOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryExecuteSQLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryExecuteSQLCompleted(Me, New QueryExecuteSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteSQLBatch", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecuteSQLBatch(ByVal SessionID As String, ByRef QuerySqlList As csDtoQuerySqlList) As csDtoRecordSetList
            ' The query list is sent in full and may come back changed. It is read from index 1
            ' after the call.
            Dim results() As Object = Me.Invoke("QueryExecuteSQLBatch", New Object() {SessionID, QuerySqlList})
            ' The caller's list variable is overwritten with the service's copy, so entries the
            ' service changed appear only through the new reference.
            QuerySqlList = CType(results(1),csDtoQuerySqlList)
            Return CType(results(0),csDtoRecordSetList)
        End Function

        '''<remarks/>
        Public Function BeginQueryExecuteSQLBatch(ByVal SessionID As String, ByVal QuerySqlList As csDtoQuerySqlList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryExecuteSQLBatch", New Object() {SessionID, QuerySqlList}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryExecuteSQLBatch(ByVal asyncResult As System.IAsyncResult, ByRef QuerySqlList As csDtoQuerySqlList) As csDtoRecordSetList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' As with the blocking call, the query list comes back at index 1 and the record set
            ' list at index 0.
            QuerySqlList = CType(results(1),csDtoQuerySqlList)
            Return CType(results(0),csDtoRecordSetList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryExecuteSQLBatchAsync(ByVal SessionID As String, ByVal QuerySqlList As csDtoQuerySqlList)
            Me.QueryExecuteSQLBatchAsync(SessionID, QuerySqlList, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryExecuteSQLBatchAsync(ByVal SessionID As String, ByVal QuerySqlList As csDtoQuerySqlList, ByVal userState As Object)
            If (Me.QueryExecuteSQLBatchOperationCompleted Is Nothing) Then
                Me.QueryExecuteSQLBatchOperationCompleted = AddressOf Me.OnQueryExecuteSQLBatchOperationCompleted
            End If
            ' Changes made by the service to the query list arrive in the event args results. The
            ' object passed in here is not updated.
            Me.InvokeAsync("QueryExecuteSQLBatch", New Object() {SessionID, QuerySqlList}, Me.QueryExecuteSQLBatchOperationCompleted, userState)
        End Sub

        Private Sub OnQueryExecuteSQLBatchOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryExecuteSQLBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryExecuteSQLBatchCompleted(Me, New QueryExecuteSQLBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryLookupSQLGrouping", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryLookupSQLGrouping(ByVal SessionID As String, ByRef pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String) As csDtoQueryLookupSQLGroupingList
            ' TargetParmTag and Delimiter are sent only. The query list is the one value returned
            ' besides the grouping result.
            Dim results() As Object = Me.Invoke("QueryLookupSQLGrouping", New Object() {SessionID, pQuerySqlList, TargetParmTag, Delimiter})
            ' Index 1 is the query list, because it is the only ByRef parameter. Index 0 is the
            ' grouping list.
            pQuerySqlList = CType(results(1),csDtoQuerySqlList)
            Return CType(results(0),csDtoQueryLookupSQLGroupingList)
        End Function

        '''<remarks/>
        Public Function BeginQueryLookupSQLGrouping(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryLookupSQLGrouping", New Object() {SessionID, pQuerySqlList, TargetParmTag, Delimiter}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryLookupSQLGrouping(ByVal asyncResult As System.IAsyncResult, ByRef pQuerySqlList As csDtoQuerySqlList) As csDtoQueryLookupSQLGroupingList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The return value is at index 0 and the query list at index 1, the same layout as the
            ' blocking call.
            pQuerySqlList = CType(results(1),csDtoQuerySqlList)
            Return CType(results(0),csDtoQueryLookupSQLGroupingList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryLookupSQLGroupingAsync(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String)
            Me.QueryLookupSQLGroupingAsync(SessionID, pQuerySqlList, TargetParmTag, Delimiter, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryLookupSQLGroupingAsync(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal TargetParmTag As String, ByVal Delimiter As String, ByVal userState As Object)
            If (Me.QueryLookupSQLGroupingOperationCompleted Is Nothing) Then
                Me.QueryLookupSQLGroupingOperationCompleted = AddressOf Me.OnQueryLookupSQLGroupingOperationCompleted
            End If
            ' The argument order here must match QueryLookupSQLGrouping, so the tag and the
            ' delimiter stay in third and fourth place.
            Me.InvokeAsync("QueryLookupSQLGrouping", New Object() {SessionID, pQuerySqlList, TargetParmTag, Delimiter}, Me.QueryLookupSQLGroupingOperationCompleted, userState)
        End Sub

        Private Sub OnQueryLookupSQLGroupingOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryLookupSQLGroupingCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryLookupSQLGroupingCompleted(Me, New QueryLookupSQLGroupingCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryPageGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryPageGet(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByRef pRecordSet As csDtoRecordSet, ByRef PageWasReady As Boolean) As csDtoQueryFeedBackList
            ' The array is serialized by position against this method's parameters, so its order
            ' must match the signature. pRecordSet and PageWasReady are sent to the service as
            ' well as read back, so whatever the caller passes in goes out with the request.
            Dim results() As Object = Me.Invoke("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady})
            ' The response array holds the return value at index 0, then each ByRef parameter in
            ' declared order: pRecordSet at 1 and PageWasReady at 2. Adding or reordering ByRef
            ' parameters shifts these indices and breaks the casts.
            pRecordSet = CType(results(1),csDtoRecordSet)
            PageWasReady = CType(results(2),Boolean)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryPageGet(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' PageWasReady and pRecordSet are taken ByVal. The values passed are only sent; the
            ' service's values come from EndQueryPageGet.
            Return Me.BeginInvoke("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryPageGet(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet, ByRef PageWasReady As Boolean) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The layout is the same as the blocking call: 0 is the feedback list, 1 the record
            ' set and 2 the ready flag. Begin took both values ByVal, so this is the only place
            ' the service's copies reach the caller.
            pRecordSet = CType(results(1),csDtoRecordSet)
            PageWasReady = CType(results(2),Boolean)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryPageGetAsync(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean)
            Me.QueryPageGetAsync(SessionID, Handle, PageNo, pRecordSet, PageWasReady, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryPageGetAsync(ByVal SessionID As String, ByVal Handle As String, ByVal PageNo As Integer, ByVal pRecordSet As csDtoRecordSet, ByVal PageWasReady As Boolean, ByVal userState As Object)
            If (Me.QueryPageGetOperationCompleted Is Nothing) Then
                Me.QueryPageGetOperationCompleted = AddressOf Me.OnQueryPageGetOperationCompleted
            End If
            ' The ready flag and the record set returned by the service appear in the event args
            ' results. The arguments passed here are not updated.
            Me.InvokeAsync("QueryPageGet", New Object() {SessionID, Handle, PageNo, pRecordSet, PageWasReady}, Me.QueryPageGetOperationCompleted, userState)
        End Sub

        Private Sub OnQueryPageGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryPageGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryPageGetCompleted(Me, New QueryPageGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryPageHandleClose", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryPageHandleClose(ByVal SessionID As String, ByVal Handle As String) As csDtoQueryFeedBackList
            ' Only the feedback list comes back. The handle string is sent but is not returned or
            ' changed.
            Dim results() As Object = Me.Invoke("QueryPageHandleClose", New Object() {SessionID, Handle})
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryPageHandleClose(ByVal SessionID As String, ByVal Handle As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Only the request is started here. Any failure surfaces at EndQueryPageHandleClose.
            Return Me.BeginInvoke("QueryPageHandleClose", New Object() {SessionID, Handle}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryPageHandleClose(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryPageHandleCloseAsync(ByVal SessionID As String, ByVal Handle As String)
            Me.QueryPageHandleCloseAsync(SessionID, Handle, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryPageHandleCloseAsync(ByVal SessionID As String, ByVal Handle As String, ByVal userState As Object)
            If (Me.QueryPageHandleCloseOperationCompleted Is Nothing) Then
                Me.QueryPageHandleCloseOperationCompleted = AddressOf Me.OnQueryPageHandleCloseOperationCompleted
            End If
            ' userState identifies this close request in the completion event and in CancelAsync.
            Me.InvokeAsync("QueryPageHandleClose", New Object() {SessionID, Handle}, Me.QueryPageHandleCloseOperationCompleted, userState)
        End Sub

        Private Sub OnQueryPageHandleCloseOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryPageHandleCloseCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results, Error and Cancelled are handed on unread. The handler has to check
                ' Error and Cancelled before trusting the feedback list.
                RaiseEvent QueryPageHandleCloseCompleted(Me, New QueryPageHandleCloseCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub


        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryExecuteTemplate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryExecuteTemplate(ByVal SessionID As String, ByVal TemplateCode As String, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            ' Invoke finds the operation by this string among this class's methods that carry
            ' SoapDocumentMethodAttribute, so the string has to match this method's name. The
            ' Begin and Async variants pass the same string and rely on this method's attribute,
            ' because they have none of their own. In wrapped literal style each parameter name
            ' becomes an XML element name, so renaming SessionID, TemplateCode or pRecordSet, or
            ' changing their case, changes the message sent. A SOAP fault is thrown here, and
            ' pRecordSet is then left as the caller passed it.
            Dim results() As Object = Me.Invoke("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet})
            ' Slot 0 holds the return value. Later slots hold the ByRef parameters in declaration
            ' order. The caller's variable is replaced by the record set read from the response,
            ' and if the reply carries none it becomes Nothing.
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryExecuteTemplate(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' pRecordSet is taken by value because the request only sends it. The updated record
            ' set comes back through EndQueryExecuteTemplate.
            Return Me.BeginInvoke("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryExecuteTemplate(ByVal asyncResult As System.IAsyncResult, ByRef pRecordSet As csDtoRecordSet) As csDtoQueryFeedBackList
            ' EndInvoke rethrows any failure from the call. In that case pRecordSet is not
            ' assigned.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The slot layout is the same as the one Invoke returns.
            pRecordSet = CType(results(1),csDtoRecordSet)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryExecuteTemplateAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet)
            ' With Nothing as userState, this call cannot be cancelled on its own through
            ' CancelAsync.
            Me.QueryExecuteTemplateAsync(SessionID, TemplateCode, pRecordSet, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryExecuteTemplateAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal pRecordSet As csDtoRecordSet, ByVal userState As Object)
            ' This check builds the delegate only once per instance.
            If (Me.QueryExecuteTemplateOperationCompleted Is Nothing) Then
                Me.QueryExecuteTemplateOperationCompleted = AddressOf Me.OnQueryExecuteTemplateOperationCompleted
            End If
            ' userState identifies this call among the pending ones. A userState that is already
            ' in use by an outstanding call is rejected, so concurrent calls each need their own.
            ' The pRecordSet passed here is never updated. The server's record set is only in the
            ' completion arguments.
            Me.InvokeAsync("QueryExecuteTemplate", New Object() {SessionID, TemplateCode, pRecordSet}, Me.QueryExecuteTemplateOperationCompleted, userState)
        End Sub

        ''' <summary>
        ''' Raised through the synchronization context captured when the call began. With a UI
        ''' context, handlers run on that UI thread and not on a worker thread.
        ''' </summary>
        Private Sub OnQueryExecuteTemplateOperationCompleted(ByVal arg As Object)
            ' QueryExecuteTemplateCompletedEvent is the backing field VB creates for the event.
            ' With no subscriber, the result of the call is discarded without notice, and so is
            ' any error or cancellation.
            If (Not (Me.QueryExecuteTemplateCompletedEvent) Is Nothing) Then
                ' The cast always holds because this method is only handed to InvokeAsync as its
                ' completion callback.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results uses the Invoke layout: slot 0 is the feedback list and slot 1 is the
                ' record set.
                RaiseEvent QueryExecuteTemplateCompleted(Me, New QueryExecuteTemplateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryTemplateLoad", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryTemplateLoad(ByVal SessionID As String, ByVal TemplateCode As String, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' Query is sent as well as received. Whatever the caller passes goes into the request
            ' before the loaded template replaces it.
            Dim results() As Object = Me.Invoke("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query})
            ' Slot 1 is the template read from the response. It is Nothing if the reply carries
            ' none.
            Query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryTemplateLoad(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The updated query is only available from EndQueryTemplateLoad.
            Return Me.BeginInvoke("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryTemplateLoad(ByVal asyncResult As System.IAsyncResult, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' EndInvoke rethrows a failed call, so Query is then not assigned.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryTemplateLoadAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem)
            Me.QueryTemplateLoadAsync(SessionID, TemplateCode, Query, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryTemplateLoadAsync(ByVal SessionID As String, ByVal TemplateCode As String, ByVal Query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryTemplateLoadOperationCompleted Is Nothing) Then
                Me.QueryTemplateLoadOperationCompleted = AddressOf Me.OnQueryTemplateLoadOperationCompleted
            End If
            ' The Query passed here is not updated. The loaded template is in the completion
            ' arguments at slot 1.
            Me.InvokeAsync("QueryTemplateLoad", New Object() {SessionID, TemplateCode, Query}, Me.QueryTemplateLoadOperationCompleted, userState)
        End Sub

        Private Sub OnQueryTemplateLoadOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the loaded template and any error are dropped.
            If (Not (Me.QueryTemplateLoadCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                ' Results slot 0 is the feedback list and slot 1 is the loaded query.
                RaiseEvent QueryTemplateLoadCompleted(Me, New QueryTemplateLoadCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryValidate", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryValidate(ByVal SessionID As String, ByVal Query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' Query is sent but only slot 0 is read. Any change the server makes to the query is
            ' not returned, unlike QueryValidateAndClean, which passes it ByRef.
            Dim results() As Object = Me.Invoke("QueryValidate", New Object() {SessionID, Query})
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryValidate(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryValidate", New Object() {SessionID, Query}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryValidate(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
            ' EndInvoke rethrows any failure from the call. Only the feedback list comes back.
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryValidateAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem)
            Me.QueryValidateAsync(SessionID, Query, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryValidateAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryValidateOperationCompleted Is Nothing) Then
                Me.QueryValidateOperationCompleted = AddressOf Me.OnQueryValidateOperationCompleted
            End If
            ' Only the feedback list comes back, in Results slot 0.
            Me.InvokeAsync("QueryValidate", New Object() {SessionID, Query}, Me.QueryValidateOperationCompleted, userState)
        End Sub

        Private Sub OnQueryValidateOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the validation feedback is dropped.
            If (Not (Me.QueryValidateCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryValidateCompleted(Me, New QueryValidateCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryValidateAndClean", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryValidateAndClean(ByVal sessionID As String, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' These parameter names are lower case, unlike SessionID and Query in the other
            ' operations. Because they become element names, the service expects sessionID and
            ' query spelled exactly this way.
            Dim results() As Object = Me.Invoke("QueryValidateAndClean", New Object() {sessionID, query})
            ' The cleaned query replaces the caller's. It becomes Nothing if the reply omits it.
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryValidateAndClean(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The query is sent by value. The cleaned query is read in EndQueryValidateAndClean.
            Return Me.BeginInvoke("QueryValidateAndClean", New Object() {sessionID, query}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryValidateAndClean(ByVal asyncResult As System.IAsyncResult, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryValidateAndCleanAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem)
            Me.QueryValidateAndCleanAsync(sessionID, query, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryValidateAndCleanAsync(ByVal sessionID As String, ByVal query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryValidateAndCleanOperationCompleted Is Nothing) Then
                Me.QueryValidateAndCleanOperationCompleted = AddressOf Me.OnQueryValidateAndCleanOperationCompleted
            End If
            ' The cleaned query is in the completion arguments at slot 1, not in the query passed
            ' here.
            Me.InvokeAsync("QueryValidateAndClean", New Object() {sessionID, query}, Me.QueryValidateAndCleanOperationCompleted, userState)
        End Sub

        Private Sub OnQueryValidateAndCleanOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the cleaned query and any error are dropped.
            If (Not (Me.QueryValidateAndCleanCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryValidateAndCleanCompleted(Me, New QueryValidateAndCleanCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryValidateSQL", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryValidateSQL(ByVal SessionID As String, ByVal SqlStatement As String) As csDtoQueryFeedBackList
            ' Both inputs are plain strings. The statement is not returned, only feedback in slot
            ' 0.
            Dim results() As Object = Me.Invoke("QueryValidateSQL", New Object() {SessionID, SqlStatement})
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryValidateSQL(ByVal SessionID As String, ByVal SqlStatement As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryValidateSQL", New Object() {SessionID, SqlStatement}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryValidateSQL(ByVal asyncResult As System.IAsyncResult) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryValidateSQLAsync(ByVal SessionID As String, ByVal SqlStatement As String)
            Me.QueryValidateSQLAsync(SessionID, SqlStatement, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryValidateSQLAsync(ByVal SessionID As String, ByVal SqlStatement As String, ByVal userState As Object)
            If (Me.QueryValidateSQLOperationCompleted Is Nothing) Then
                Me.QueryValidateSQLOperationCompleted = AddressOf Me.OnQueryValidateSQLOperationCompleted
            End If
            ' Only the feedback list comes back, in Results slot 0.
            Me.InvokeAsync("QueryValidateSQL", New Object() {SessionID, SqlStatement}, Me.QueryValidateSQLOperationCompleted, userState)
        End Sub

        Private Sub OnQueryValidateSQLOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the feedback and any error are dropped.
            If (Not (Me.QueryValidateSQLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryValidateSQLCompleted(Me, New QueryValidateSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertQueryToSQL", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertQueryToSQL(ByVal SessionID As String, ByRef pQueryItem As csDtoQueryItem, ByRef SQLstatement As String) As csDtoQueryFeedBackList
            ' SQLstatement is sent in the request as well as read back. Whatever text the caller
            ' holds travels with the query.
            Dim results() As Object = Me.Invoke("QueryConvertQueryToSQL", New Object() {SessionID, pQueryItem, SQLstatement})
            ' Slot 1 is the query item as returned by the server. It replaces the one passed in.
            pQueryItem = CType(results(1),csDtoQueryItem)
            ' Slot 2 is the generated statement. It becomes Nothing if the reply omits it.
            SQLstatement = CType(results(2),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryConvertQueryToSQL(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal SQLstatement As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both values go out by value. The generated SQL is only read in
            ' EndQueryConvertQueryToSQL.
            Return Me.BeginInvoke("QueryConvertQueryToSQL", New Object() {SessionID, pQueryItem, SQLstatement}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryConvertQueryToSQL(ByVal asyncResult As System.IAsyncResult, ByRef pQueryItem As csDtoQueryItem, ByRef SQLstatement As String) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The slot order follows the ByRef parameter order: slot 1 is the query item and slot
            ' 2 is the SQL.
            pQueryItem = CType(results(1),csDtoQueryItem)
            SQLstatement = CType(results(2),String)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryConvertQueryToSQLAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal SQLstatement As String)
            Me.QueryConvertQueryToSQLAsync(SessionID, pQueryItem, SQLstatement, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryConvertQueryToSQLAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal SQLstatement As String, ByVal userState As Object)
            If (Me.QueryConvertQueryToSQLOperationCompleted Is Nothing) Then
                Me.QueryConvertQueryToSQLOperationCompleted = AddressOf Me.OnQueryConvertQueryToSQLOperationCompleted
            End If
            ' The generated SQL is in the completion arguments at slot 2, with the query item at
            ' slot 1.
            Me.InvokeAsync("QueryConvertQueryToSQL", New Object() {SessionID, pQueryItem, SQLstatement}, Me.QueryConvertQueryToSQLOperationCompleted, userState)
        End Sub

        Private Sub OnQueryConvertQueryToSQLOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the generated SQL and any error are dropped.
            If (Not (Me.QueryConvertQueryToSQLCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertQueryToSQLCompleted(Me, New QueryConvertQueryToSQLCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertSQLToQuery", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertSQLToQuery(ByVal SessionID As String, ByVal SqlStatement As String, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' Query is sent along with the statement. Only the returned query in slot 1 reaches
            ' the caller.
            Dim results() As Object = Me.Invoke("QueryConvertSQLToQuery", New Object() {SessionID, SqlStatement, Query})
            Query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryConvertSQLToQuery(ByVal SessionID As String, ByVal SqlStatement As String, ByVal Query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The converted query is only read in EndQueryConvertSQLToQuery.
            Return Me.BeginInvoke("QueryConvertSQLToQuery", New Object() {SessionID, SqlStatement, Query}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryConvertSQLToQuery(ByVal asyncResult As System.IAsyncResult, ByRef Query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Query = CType(results(1),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryAsync(ByVal SessionID As String, ByVal SqlStatement As String, ByVal Query As csDtoQueryItem)
            Me.QueryConvertSQLToQueryAsync(SessionID, SqlStatement, Query, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryAsync(ByVal SessionID As String, ByVal SqlStatement As String, ByVal Query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryConvertSQLToQueryOperationCompleted Is Nothing) Then
                Me.QueryConvertSQLToQueryOperationCompleted = AddressOf Me.OnQueryConvertSQLToQueryOperationCompleted
            End If
            ' The converted query is in the completion arguments at slot 1.
            Me.InvokeAsync("QueryConvertSQLToQuery", New Object() {SessionID, SqlStatement, Query}, Me.QueryConvertSQLToQueryOperationCompleted, userState)
        End Sub

        Private Sub OnQueryConvertSQLToQueryOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the converted query and any error are dropped.
            If (Not (Me.QueryConvertSQLToQueryCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertSQLToQueryCompleted(Me, New QueryConvertSQLToQueryCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertSQLToQueryBatch", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertSQLToQueryBatch(ByVal SessionID As String, ByRef pQuerySqlList As csDtoQuerySqlList, ByRef pQueryList As csDtoQueryList) As csDtoQueryFeedBackList
            ' Both lists are sent and both are replaced from the reply. Slot 1 is the SQL list and
            ' slot 2 is the query list.
            Dim results() As Object = Me.Invoke("QueryConvertSQLToQueryBatch", New Object() {SessionID, pQuerySqlList, pQueryList})
            pQuerySqlList = CType(results(1),csDtoQuerySqlList)
            pQueryList = CType(results(2),csDtoQueryList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryConvertSQLToQueryBatch(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal pQueryList As csDtoQueryList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both lists are sent by value. The updated lists are only read in
            ' EndQueryConvertSQLToQueryBatch.
            Return Me.BeginInvoke("QueryConvertSQLToQueryBatch", New Object() {SessionID, pQuerySqlList, pQueryList}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryConvertSQLToQueryBatch(ByVal asyncResult As System.IAsyncResult, ByRef pQuerySqlList As csDtoQuerySqlList, ByRef pQueryList As csDtoQueryList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Swapping slots 1 and 2 would make these casts throw, because the two list types
            ' differ.
            pQuerySqlList = CType(results(1),csDtoQuerySqlList)
            pQueryList = CType(results(2),csDtoQueryList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryBatchAsync(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal pQueryList As csDtoQueryList)
            Me.QueryConvertSQLToQueryBatchAsync(SessionID, pQuerySqlList, pQueryList, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryBatchAsync(ByVal SessionID As String, ByVal pQuerySqlList As csDtoQuerySqlList, ByVal pQueryList As csDtoQueryList, ByVal userState As Object)
            If (Me.QueryConvertSQLToQueryBatchOperationCompleted Is Nothing) Then
                Me.QueryConvertSQLToQueryBatchOperationCompleted = AddressOf Me.OnQueryConvertSQLToQueryBatchOperationCompleted
            End If
            ' The updated lists are in the completion arguments at slots 1 and 2. The objects
            ' passed here are not changed.
            Me.InvokeAsync("QueryConvertSQLToQueryBatch", New Object() {SessionID, pQuerySqlList, pQueryList}, Me.QueryConvertSQLToQueryBatchOperationCompleted, userState)
        End Sub

        Private Sub OnQueryConvertSQLToQueryBatchOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the converted lists and any error are dropped.
            If (Not (Me.QueryConvertSQLToQueryBatchCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertSQLToQueryBatchCompleted(Me, New QueryConvertSQLToQueryBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertSQLToQueryNoValidation", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertSQLToQueryNoValidation(ByVal sessionID As String, ByRef sql As String, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            ' Here the SQL text is also returned and replaces the caller's string, in slot 1 ahead
            ' of the query in slot 2.
            Dim results() As Object = Me.Invoke("QueryConvertSQLToQueryNoValidation", New Object() {sessionID, sql, query})
            sql = CType(results(1),String)
            query = CType(results(2),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Function BeginQueryConvertSQLToQueryNoValidation(ByVal sessionID As String, ByVal sql As String, ByVal query As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' Both values go out by value. The returned SQL and query are only read in
            ' EndQueryConvertSQLToQueryNoValidation.
            Return Me.BeginInvoke("QueryConvertSQLToQueryNoValidation", New Object() {sessionID, sql, query}, callback, asyncState)
        End Function

        '''<remarks/>
        Public Function EndQueryConvertSQLToQueryNoValidation(ByVal asyncResult As System.IAsyncResult, ByRef sql As String, ByRef query As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' The order matches the declaration: slot 1 is sql and slot 2 is query.
            sql = CType(results(1),String)
            query = CType(results(2),csDtoQueryItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryNoValidationAsync(ByVal sessionID As String, ByVal sql As String, ByVal query As csDtoQueryItem)
            Me.QueryConvertSQLToQueryNoValidationAsync(sessionID, sql, query, Nothing)
        End Sub

        '''<remarks/>
        Public Overloads Sub QueryConvertSQLToQueryNoValidationAsync(ByVal sessionID As String, ByVal sql As String, ByVal query As csDtoQueryItem, ByVal userState As Object)
            If (Me.QueryConvertSQLToQueryNoValidationOperationCompleted Is Nothing) Then
                Me.QueryConvertSQLToQueryNoValidationOperationCompleted = AddressOf Me.OnQueryConvertSQLToQueryNoValidationOperationCompleted
            End If
            ' The returned SQL is at slot 1 and the query at slot 2 of the completion arguments.
            Me.InvokeAsync("QueryConvertSQLToQueryNoValidation", New Object() {sessionID, sql, query}, Me.QueryConvertSQLToQueryNoValidationOperationCompleted, userState)
        End Sub

        Private Sub OnQueryConvertSQLToQueryNoValidationOperationCompleted(ByVal arg As Object)
            ' With no subscriber, the returned SQL, the query and any error are dropped.
            If (Not (Me.QueryConvertSQLToQueryNoValidationCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertSQLToQueryNoValidationCompleted(Me, New QueryConvertSQLToQueryNoValidationCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        '''<remarks/>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryConvertSQLToQueryNoValidationBatch", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryConvertSQLToQueryNoValidationBatch(ByVal sessionID As String, ByRef sql() As String, ByRef query() As csDtoQueryItem) As csDtoQueryFeedBackList
            ' This operation blocks the calling thread until the reply arrives. Both arrays are
            ' replaced by the ones read from the response, not filled in place.
            Dim results() As Object = Me.Invoke("QueryConvertSQLToQueryNoValidationBatch", New Object() {sessionID, sql, query})
            ' If the reply omits the array, sql becomes Nothing. A value of any other type throws
            ' InvalidCastException.
            sql = CType(results(1),String())
            query = CType(results(2),csDtoQueryItem())
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function


        Public Function BeginQueryConvertSQLToQueryNoValidationBatch(ByVal sessionID As String, ByVal sql() As String, ByVal query() As csDtoQueryItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' The name string must match the service operation this class exposes, because the
            ' base class looks up the SOAP metadata by that name. The array order must match the
            ' operation's parameter order, which here is sessionID, sql, query.
            Return Me.BeginInvoke("QueryConvertSQLToQueryNoValidationBatch", New Object() {sessionID, sql, query}, callback, asyncState)
        End Function

        ''' <summary>
        ''' EndInvoke returns the same layout as Invoke. Index 0 holds the return value, and indexes
        ''' 1 and 2 hold the sql and query values the service sent back. Reordering these casts
        ''' assigns each value to the wrong output.
        ''' </summary>
        Public Function EndQueryConvertSQLToQueryNoValidationBatch(ByVal asyncResult As System.IAsyncResult, ByRef sql() As String, ByRef query() As csDtoQueryItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' sql and query go out with the request and are overwritten with the service's values
            ' on return. A caller that needs its original arrays must keep its own reference
            ' before calling.
            sql = CType(results(1),String())
            query = CType(results(2),csDtoQueryItem())
            ' CType throws InvalidCastException if the response element does not deserialize to
            ' this type. It is not converted silently.
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryConvertSQLToQueryNoValidationBatchAsync(ByVal sessionID As String, ByVal sql() As String, ByVal query() As csDtoQueryItem)
            Me.QueryConvertSQLToQueryNoValidationBatchAsync(sessionID, sql, query, Nothing)
        End Sub

        Public Overloads Sub QueryConvertSQLToQueryNoValidationBatchAsync(ByVal sessionID As String, ByVal sql() As String, ByVal query() As csDtoQueryItem, ByVal userState As Object)
            ' The delegate is built only once. Repeated calls then share one callback, and
            ' concurrent calls are told apart only by their userState.
            If (Me.QueryConvertSQLToQueryNoValidationBatchOperationCompleted Is Nothing) Then
                Me.QueryConvertSQLToQueryNoValidationBatchOperationCompleted = AddressOf Me.OnQueryConvertSQLToQueryNoValidationBatchOperationCompleted
            End If
            ' While calls are pending, userState must differ from that of every other pending
            ' call. The base class rejects a second simultaneous call that shares a state object.
            ' The completion callback runs on the synchronization context that was current here,
            ' which is the UI thread when this is called from a Windows Forms control.
            Me.InvokeAsync("QueryConvertSQLToQueryNoValidationBatch", New Object() {sessionID, sql, query}, Me.QueryConvertSQLToQueryNoValidationBatchOperationCompleted, userState)
        End Sub

        Private Sub OnQueryConvertSQLToQueryNoValidationBatchOperationCompleted(ByVal arg As Object)
            ' If no handler is attached, the result is dropped. That includes any error the call
            ' produced, so nothing reports a failure.
            If (Not (Me.QueryConvertSQLToQueryNoValidationBatchCompletedEvent) Is Nothing) Then
                ' Error, Cancelled and UserState are passed through as they are. Results keeps the
                ' same layout as the EndInvoke array.
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryConvertSQLToQueryNoValidationBatchCompleted(Me, New QueryConvertSQLToQueryNoValidationBatchCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' With Literal use and the Wrapped style, the request element is named after the
        ''' operation, and each parameter name becomes a child element name. Renaming a parameter,
        ''' or changing its letter case, changes the XML on the wire. The action URI and the
        ''' namespaces must equal the service's values exactly.
        ''' </summary>
        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupDynamicList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupDynamicList() As csDtoLookupDynamicList
            ' A zero-length array means the request carries no parameters. Adding an argument here
            ' without a matching parameter on the service breaks the request.
            Dim results() As Object = Me.Invoke("StubsQueryLookupDynamicList", New Object(-1) {})
            Return CType(results(0),csDtoLookupDynamicList)
        End Function

        Public Function BeginStubsQueryLookupDynamicList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            ' With no parameters, the begin/end pair only defers the call, and asyncState is
            ' handed back unchanged in the IAsyncResult.
            Return Me.BeginInvoke("StubsQueryLookupDynamicList", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndStubsQueryLookupDynamicList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupDynamicList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupDynamicList)
        End Function

        Public Overloads Sub StubsQueryLookupDynamicListAsync()
            ' Passing Nothing as userState means this call cannot be cancelled selectively through
            ' CancelAsync.
            Me.StubsQueryLookupDynamicListAsync(Nothing)
        End Sub

        Public Overloads Sub StubsQueryLookupDynamicListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupDynamicListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupDynamicListOperationCompleted = AddressOf Me.OnStubsQueryLookupDynamicListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupDynamicList", New Object(-1) {}, Me.StubsQueryLookupDynamicListOperationCompleted, userState)
        End Sub

        Private Sub OnStubsQueryLookupDynamicListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupDynamicListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupDynamicListCompleted(Me, New StubsQueryLookupDynamicListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupFixedList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupFixedList() As csDtoLookupFixedList
            Dim results() As Object = Me.Invoke("StubsQueryLookupFixedList", New Object(-1) {})
            Return CType(results(0),csDtoLookupFixedList)
        End Function

        Public Function BeginStubsQueryLookupFixedList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StubsQueryLookupFixedList", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndStubsQueryLookupFixedList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupFixedList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupFixedList)
        End Function

        Public Overloads Sub StubsQueryLookupFixedListAsync()
            Me.StubsQueryLookupFixedListAsync(Nothing)
        End Sub

        Public Overloads Sub StubsQueryLookupFixedListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupFixedListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupFixedListOperationCompleted = AddressOf Me.OnStubsQueryLookupFixedListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupFixedList", New Object(-1) {}, Me.StubsQueryLookupFixedListOperationCompleted, userState)
        End Sub

        Private Sub OnStubsQueryLookupFixedListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupFixedListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupFixedListCompleted(Me, New StubsQueryLookupFixedListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupPeriodList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupPeriodList() As csDtoLookupPeriodList
            Dim results() As Object = Me.Invoke("StubsQueryLookupPeriodList", New Object(-1) {})
            Return CType(results(0),csDtoLookupPeriodList)
        End Function

        Public Function BeginStubsQueryLookupPeriodList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StubsQueryLookupPeriodList", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndStubsQueryLookupPeriodList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupPeriodList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupPeriodList)
        End Function

        Public Overloads Sub StubsQueryLookupPeriodListAsync()
            Me.StubsQueryLookupPeriodListAsync(Nothing)
        End Sub

        Public Overloads Sub StubsQueryLookupPeriodListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupPeriodListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupPeriodListOperationCompleted = AddressOf Me.OnStubsQueryLookupPeriodListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupPeriodList", New Object(-1) {}, Me.StubsQueryLookupPeriodListOperationCompleted, userState)
        End Sub

        Private Sub OnStubsQueryLookupPeriodListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupPeriodListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupPeriodListCompleted(Me, New StubsQueryLookupPeriodListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupDateList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupDateList() As csDtoLookupDateList
            Dim results() As Object = Me.Invoke("StubsQueryLookupDateList", New Object(-1) {})
            Return CType(results(0),csDtoLookupDateList)
        End Function

        Public Function BeginStubsQueryLookupDateList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StubsQueryLookupDateList", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndStubsQueryLookupDateList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupDateList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupDateList)
        End Function

        Public Overloads Sub StubsQueryLookupDateListAsync()
            Me.StubsQueryLookupDateListAsync(Nothing)
        End Sub

        Public Overloads Sub StubsQueryLookupDateListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupDateListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupDateListOperationCompleted = AddressOf Me.OnStubsQueryLookupDateListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupDateList", New Object(-1) {}, Me.StubsQueryLookupDateListOperationCompleted, userState)
        End Sub

        Private Sub OnStubsQueryLookupDateListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupDateListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupDateListCompleted(Me, New StubsQueryLookupDateListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/StubsQueryLookupHierarchyList", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function StubsQueryLookupHierarchyList() As csDtoLookupHierarchyList
            Dim results() As Object = Me.Invoke("StubsQueryLookupHierarchyList", New Object(-1) {})
            Return CType(results(0),csDtoLookupHierarchyList)
        End Function

        Public Function BeginStubsQueryLookupHierarchyList(ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("StubsQueryLookupHierarchyList", New Object(-1) {}, callback, asyncState)
        End Function

        Public Function EndStubsQueryLookupHierarchyList(ByVal asyncResult As System.IAsyncResult) As csDtoLookupHierarchyList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            Return CType(results(0),csDtoLookupHierarchyList)
        End Function

        Public Overloads Sub StubsQueryLookupHierarchyListAsync()
            Me.StubsQueryLookupHierarchyListAsync(Nothing)
        End Sub

        Public Overloads Sub StubsQueryLookupHierarchyListAsync(ByVal userState As Object)
            If (Me.StubsQueryLookupHierarchyListOperationCompleted Is Nothing) Then
                Me.StubsQueryLookupHierarchyListOperationCompleted = AddressOf Me.OnStubsQueryLookupHierarchyListOperationCompleted
            End If
            Me.InvokeAsync("StubsQueryLookupHierarchyList", New Object(-1) {}, Me.StubsQueryLookupHierarchyListOperationCompleted, userState)
        End Sub

        Private Sub OnStubsQueryLookupHierarchyListOperationCompleted(ByVal arg As Object)
            If (Not (Me.StubsQueryLookupHierarchyListCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent StubsQueryLookupHierarchyListCompleted(Me, New StubsQueryLookupHierarchyListCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFieldDetailsGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFieldDetailsGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByRef FieldItem As csDtoFieldItem) As csDtoQueryFeedBackList
            ' FieldItem is ByRef, so it is sent with the request as well as received. Whatever the
            ' caller passes goes to the service as input.
            Dim results() As Object = Me.Invoke("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem})
            ' Index 1 is the FieldItem the service returned. It replaces the caller's reference,
            ' even when the service sends back a null element.
            FieldItem = CType(results(1),csDtoFieldItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' The begin form takes FieldItem by value because the updated value only comes back
        ''' through EndQueryFieldDetailsGet.
        ''' </summary>
        Public Function BeginQueryFieldDetailsGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem}, callback, asyncState)
        End Function

        Public Function EndQueryFieldDetailsGet(ByVal asyncResult As System.IAsyncResult, ByRef FieldItem As csDtoFieldItem) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            ' Leaving out the End call also loses the returned FieldItem and any exception the
            ' call raised.
            FieldItem = CType(results(1),csDtoFieldItem)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryFieldDetailsGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem)
            Me.QueryFieldDetailsGetAsync(SessionID, Query, CodePath, FieldItem, Nothing)
        End Sub

        Public Overloads Sub QueryFieldDetailsGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePath As String, ByVal FieldItem As csDtoFieldItem, ByVal userState As Object)
            If (Me.QueryFieldDetailsGetOperationCompleted Is Nothing) Then
                Me.QueryFieldDetailsGetOperationCompleted = AddressOf Me.OnQueryFieldDetailsGetOperationCompleted
            End If
            Me.InvokeAsync("QueryFieldDetailsGet", New Object() {SessionID, Query, CodePath, FieldItem}, Me.QueryFieldDetailsGetOperationCompleted, userState)
        End Sub

        Private Sub OnQueryFieldDetailsGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryFieldDetailsGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryFieldDetailsGetCompleted(Me, New QueryFieldDetailsGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryFieldDetailsListGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryFieldDetailsListGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByRef CodePathList As csDtoFieldCodePathList, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            ' CodePathList and pFieldList are both sent and returned. Index 1 maps to CodePathList
            ' and index 2 to pFieldList, following the parameter order.
            Dim results() As Object = Me.Invoke("QueryFieldDetailsListGet", New Object() {SessionID, Query, CodePathList, pFieldList})
            CodePathList = CType(results(1),csDtoFieldCodePathList)
            pFieldList = CType(results(2),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        ''' <summary>
        ''' Both lists travel by value here. Their updated forms are available only from
        ''' EndQueryFieldDetailsListGet.
        ''' </summary>
        Public Function BeginQueryFieldDetailsListGet(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePathList As csDtoFieldCodePathList, ByVal pFieldList As csDtoFieldList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryFieldDetailsListGet", New Object() {SessionID, Query, CodePathList, pFieldList}, callback, asyncState)
        End Function

        Public Function EndQueryFieldDetailsListGet(ByVal asyncResult As System.IAsyncResult, ByRef CodePathList As csDtoFieldCodePathList, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            CodePathList = CType(results(1),csDtoFieldCodePathList)
            pFieldList = CType(results(2),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryFieldDetailsListGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePathList As csDtoFieldCodePathList, ByVal pFieldList As csDtoFieldList)
            Me.QueryFieldDetailsListGetAsync(SessionID, Query, CodePathList, pFieldList, Nothing)
        End Sub

        Public Overloads Sub QueryFieldDetailsListGetAsync(ByVal SessionID As String, ByVal Query As csDtoQueryItem, ByVal CodePathList As csDtoFieldCodePathList, ByVal pFieldList As csDtoFieldList, ByVal userState As Object)
            If (Me.QueryFieldDetailsListGetOperationCompleted Is Nothing) Then
                Me.QueryFieldDetailsListGetOperationCompleted = AddressOf Me.OnQueryFieldDetailsListGetOperationCompleted
            End If
            Me.InvokeAsync("QueryFieldDetailsListGet", New Object() {SessionID, Query, CodePathList, pFieldList}, Me.QueryFieldDetailsListGetOperationCompleted, userState)
        End Sub

        Private Sub OnQueryFieldDetailsListGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryFieldDetailsListGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryFieldDetailsListGetCompleted(Me, New QueryFieldDetailsListGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QueryMandatoryFiltersGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QueryMandatoryFiltersGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            ' pFieldList is sent as input and replaced by the service's list at index 1. The
            ' caller's list object is not updated in place.
            Dim results() As Object = Me.Invoke("QueryMandatoryFiltersGet", New Object() {SessionID, pQueryItem, pFieldList})
            pFieldList = CType(results(1),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQueryMandatoryFiltersGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QueryMandatoryFiltersGet", New Object() {SessionID, pQueryItem, pFieldList}, callback, asyncState)
        End Function

        Public Function EndQueryMandatoryFiltersGet(ByVal asyncResult As System.IAsyncResult, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pFieldList = CType(results(1),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QueryMandatoryFiltersGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList)
            Me.QueryMandatoryFiltersGetAsync(SessionID, pQueryItem, pFieldList, Nothing)
        End Sub

        Public Overloads Sub QueryMandatoryFiltersGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList, ByVal userState As Object)
            If (Me.QueryMandatoryFiltersGetOperationCompleted Is Nothing) Then
                Me.QueryMandatoryFiltersGetOperationCompleted = AddressOf Me.OnQueryMandatoryFiltersGetOperationCompleted
            End If
            Me.InvokeAsync("QueryMandatoryFiltersGet", New Object() {SessionID, pQueryItem, pFieldList}, Me.QueryMandatoryFiltersGetOperationCompleted, userState)
        End Sub

        Private Sub OnQueryMandatoryFiltersGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QueryMandatoryFiltersGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QueryMandatoryFiltersGetCompleted(Me, New QueryMandatoryFiltersGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        <System.Web.Services.Protocols.SoapDocumentMethodAttribute("http://www.vendor.example/Agora.WS/Alrivik/QuerySuperFiltersGet", RequestNamespace:="http://www.vendor.example/Agora.WS/Alrivik", ResponseNamespace:="http://www.vendor.example/Agora.WS/Alrivik", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
        Public Function QuerySuperFiltersGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            ' This has the same layout as QueryMandatoryFiltersGet. Index 0 is the feedback list,
            ' and index 1 replaces pFieldList.
            Dim results() As Object = Me.Invoke("QuerySuperFiltersGet", New Object() {SessionID, pQueryItem, pFieldList})
            pFieldList = CType(results(1),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Function BeginQuerySuperFiltersGet(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
            Return Me.BeginInvoke("QuerySuperFiltersGet", New Object() {SessionID, pQueryItem, pFieldList}, callback, asyncState)
        End Function

        Public Function EndQuerySuperFiltersGet(ByVal asyncResult As System.IAsyncResult, ByRef pFieldList As csDtoFieldList) As csDtoQueryFeedBackList
            Dim results() As Object = Me.EndInvoke(asyncResult)
            pFieldList = CType(results(1),csDtoFieldList)
            Return CType(results(0),csDtoQueryFeedBackList)
        End Function

        Public Overloads Sub QuerySuperFiltersGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList)
            Me.QuerySuperFiltersGetAsync(SessionID, pQueryItem, pFieldList, Nothing)
        End Sub

        Public Overloads Sub QuerySuperFiltersGetAsync(ByVal SessionID As String, ByVal pQueryItem As csDtoQueryItem, ByVal pFieldList As csDtoFieldList, ByVal userState As Object)
            If (Me.QuerySuperFiltersGetOperationCompleted Is Nothing) Then
                Me.QuerySuperFiltersGetOperationCompleted = AddressOf Me.OnQuerySuperFiltersGetOperationCompleted
            End If
            Me.InvokeAsync("QuerySuperFiltersGet", New Object() {SessionID, pQueryItem, pFieldList}, Me.QuerySuperFiltersGetOperationCompleted, userState)
        End Sub

        Private Sub OnQuerySuperFiltersGetOperationCompleted(ByVal arg As Object)
            If (Not (Me.QuerySuperFiltersGetCompletedEvent) Is Nothing) Then
                Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
                RaiseEvent QuerySuperFiltersGetCompleted(Me, New QuerySuperFiltersGetCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
            End If
        End Sub

        ''' <summary>
        ''' userState must be the same object that was given to an event-based call. Calls started
        ''' without a userState are not matched by it. A cancelled call still raises its completion
        ''' event, with Cancelled set.
        ''' </summary>
        Public Shadows Sub CancelAsync(ByVal userState As Object)
            MyBase.CancelAsync(userState)
        End Sub

    End Class

End Namespace
