Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
    ''' <summary>
    ''' Each delegate fixes the signature of one operation's Completed event: sender As Object plus
    ''' that operation's own args type. Every operation has a distinct args type, so a handler
    ''' written for one event does not match another, even where two names differ only by a suffix.
    ''' Renaming a delegate or its args type breaks every event declared with it and every handler
    ''' wired to that event.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertSQLToQueryCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertSQLToQueryCompletedEventArgs)
    
    ''' <summary>
    ''' The Batch and NoValidation variants each get their own handler type. A handler written for
    ''' QueryConvertSQLToQuery cannot be reused here without changing its parameter type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertSQLToQueryNoValidationBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertSQLToQueryNoValidationBatchCompletedEventArgs)
    
    ''' <summary>
    ''' This handler is kept separate from both the plain and the Batch conversion handlers, even
    ''' though the three operations share a name stem.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryConvertSQLToQueryNoValidationCompletedEventHandler(ByVal sender As Object, ByVal e As QueryConvertSQLToQueryNoValidationCompletedEventArgs)
    
    ''' <summary>
    ''' Batch and single execution complete through different args types. Code that starts both
    ''' kinds of call needs one handler for each.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteBatchCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteCompletedEventArgs)
    
    ''' <summary>
    ''' QueryExecuteSQLBatch and QueryExecuteSQL, below, each have their own handler type and are
    ''' separate from QueryExecuteBatch and QueryExecute. All four completion paths need their own
    ''' wiring.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteSQLBatchCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteSQLBatchCompletedEventArgs)
    
    ''' <summary>
    ''' The sender parameter is Object. To reach the client that raised the event, a handler has to
    ''' cast it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteSQLCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteSQLCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryExecuteTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As QueryExecuteTemplateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFieldDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFieldDetailsGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFieldDetailsListGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFieldDetailsListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFieldLookupGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFieldLookupGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFilterItemAddCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFilterItemAddCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryFilterItemDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As QueryFilterItemDeleteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryGetReferenceNamesCompletedEventHandler(ByVal sender As Object, ByVal e As QueryGetReferenceNamesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryLookupSQLGroupingCompletedEventHandler(ByVal sender As Object, ByVal e As QueryLookupSQLGroupingCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryMandatoryFiltersGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryMandatoryFiltersGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemAddCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemAddCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemDeleteCompletedEventArgs)
    
    ''' <summary>
    ''' Each sort step (cancel, mode change, move next or previous, single or multiple, new)
    ''' completes through its own handler type. A UI that chains these calls wires one handler per
    ''' step.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortCancelCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortCancelCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortModeChangeCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortModeChangeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortMoveNextCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortMoveNextCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortMoveNextMultipleCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortMoveNextMultipleCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortMovePreviousCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortMovePreviousCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortMovePreviousMultipleCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortMovePreviousMultipleCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemSortNewCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemSortNewCompletedEventArgs)
    
    ''' <summary>
    ''' The plural Add and Delete operations have their own handler types, separate from the
    ''' singular QueryOutputItemAdd and QueryOutputItemDelete.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemsAddCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemsAddCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryOutputItemsDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As QueryOutputItemsDeleteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryPageGetCompletedEventHandler(ByVal sender As Object, ByVal e As QueryPageGetCompletedEventArgs)
    
    ''' <summary>
    ''' Closing a page handle reports completion through its own handler, separate from
    ''' QueryPageGet.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryPageHandleCloseCompletedEventHandler(ByVal sender As Object, ByVal e As QueryPageHandleCloseCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QuerySuperFieldValuesGetCompletedEventHandler(ByVal sender As Object, ByVal e As QuerySuperFieldValuesGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QuerySuperFiltersGetCompletedEventHandler(ByVal sender As Object, ByVal e As QuerySuperFiltersGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryTemplateLoadCompletedEventHandler(ByVal sender As Object, ByVal e As QueryTemplateLoadCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryUpdateSqlWithReferenceNamesCompletedEventHandler(ByVal sender As Object, ByVal e As QueryUpdateSqlWithReferenceNamesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryUpdateSqlWithReferenceValuesCompletedEventHandler(ByVal sender As Object, ByVal e As QueryUpdateSqlWithReferenceValuesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryValidateAndCleanCompletedEventHandler(ByVal sender As Object, ByVal e As QueryValidateAndCleanCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryValidateCompletedEventHandler(ByVal sender As Object, ByVal e As QueryValidateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub QueryValidateSQLCompletedEventHandler(ByVal sender As Object, ByVal e As QueryValidateSQLCompletedEventArgs)
    
    ''' <summary>
    ''' This is the only handler here whose e is the plain AsyncCompletedEventArgs, so the Reset
    ''' operation hands back no result value. A handler can tell success only from e.Error being
    ''' Nothing and e.Cancelled being False. e.UserState returns whatever token was supplied when
    ''' the call began, which is how overlapping Reset calls are told apart.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ResetCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
    
    ''' <summary>
    ''' The ServerRegister operations pair a Get and a Set for both records and values, plus list
    ''' and delete. Every one has its own handler type, so a Set completion cannot land in a Get
    ''' handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterDeleteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterListGetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterRecordGetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterRecordGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterRecordSetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterRecordSetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterValueGetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterValueGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub ServerRegisterValueSetCompletedEventHandler(ByVal sender As Object, ByVal e As ServerRegisterValueSetCompletedEventArgs)
    
    ''' <summary>
    ''' The session and user operations each complete independently. When a later call depends on an
    ''' earlier one finishing, that order must come from the handlers, because nothing in these
    ''' signatures enforces it.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SessionIdGetCompletedEventHandler(ByVal sender As Object, ByVal e As SessionIdGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SessionIsValidCompletedEventHandler(ByVal sender As Object, ByVal e As SessionIsValidCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SessionStartCompletedEventHandler(ByVal sender As Object, ByVal e As SessionStartCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SessionTerminateCompletedEventHandler(ByVal sender As Object, ByVal e As SessionTerminateCompletedEventArgs)
    
    ''' <summary>
    ''' The five lookup list handlers differ only in their args types. Each list kind needs its own
    ''' handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupDateListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupDateListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupDynamicListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupDynamicListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupFixedListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupFixedListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupHierarchyListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupHierarchyListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub StubsQueryLookupPeriodListCompletedEventHandler(ByVal sender As Object, ByVal e As StubsQueryLookupPeriodListCompletedEventArgs)
    
    ''' <summary>
    ''' If the Completed event is raised through SoapHttpClientProtocol.InvokeAsync, completion is
    ''' posted to the SynchronizationContext captured when the call began. A call started on the
    ''' Windows Forms UI thread then runs its handler on that thread, where it can touch controls
    ''' directly.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemAssemblyDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemAssemblyDetailsGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemDataLinkSettingsGetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemDataLinkSettingsGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemDataLinkSettingsSetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemDataLinkSettingsSetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemEmailSettingsGetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemEmailSettingsGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub SystemSerialisationDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As SystemSerialisationDetailsGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TableDetailsGetCompletedEventHandler(ByVal sender As Object, ByVal e As TableDetailsGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TableListGetCompletedEventHandler(ByVal sender As Object, ByVal e As TableListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TableLookupGetCompletedEventHandler(ByVal sender As Object, ByVal e As TableLookupGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TableLookupHiddenGetCompletedEventHandler(ByVal sender As Object, ByVal e As TableLookupHiddenGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeBranchListGetCompletedEventHandler(ByVal sender As Object, ByVal e As TreeBranchListGetCompletedEventArgs)
    
    ''' <summary>
    ''' Tree add, update, delete and delete-all each complete separately. Several of them issued in
    ''' a row can finish in any order unless each is started from the previous one's handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyAddCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyAddCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyDeleteAllCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyDeleteAllCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyDeleteCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyDeleteCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyFindChildrenCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyFindChildrenCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyFindCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyFindCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyFindSiblingsCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyFindSiblingsCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeHierarchyUpdateCompletedEventHandler(ByVal sender As Object, ByVal e As TreeHierarchyUpdateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeListGetCompletedEventHandler(ByVal sender As Object, ByVal e As TreeListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub TreeRecursiveGetCompletedEventHandler(ByVal sender As Object, ByVal e As TreeRecursiveGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserFindCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserListGetCompletedEventHandler(ByVal sender As Object, ByVal e As UserListGetCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserLogoffCompletedEventHandler(ByVal sender As Object, ByVal e As UserLogoffCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserLogonCompletedEventHandler(ByVal sender As Object, ByVal e As UserLogonCompletedEventArgs)
    
    ''' <summary>
    ''' Password change and logon complete through unrelated args types. A handler for one cannot
    ''' read the other's result.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserPasswordChangeCompletedEventHandler(ByVal sender As Object, ByVal e As UserPasswordChangeCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserRemoteSecurityFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityFindCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "2.0.50727.42")>  _
    Public Delegate Sub UserRemoteSecurityGroupFindCompletedEventHandler(ByVal sender As Object, ByVal e As UserRemoteSecurityGroupFindCompletedEventArgs)
    
    
    
    
    
    
    
End Namespace
