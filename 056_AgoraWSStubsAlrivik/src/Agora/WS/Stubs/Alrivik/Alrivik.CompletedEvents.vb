Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Global.Agora.WS.Stubs.Alrivik
    Partial Public Class Alrivik
        Inherits System.Web.Services.Protocols.SoapHttpClientProtocol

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

        ''' <summary>
        ''' Visual Basic backs each event here with a hidden field named after it plus Event, such
        ''' as QueryOutputItemSortCancelCompletedEvent. Callbacks in this class, like
        ''' OnLanguageGetOperationCompleted, read that field to decide whether to raise, so renaming
        ''' an event means renaming those references too.
        ''' </summary>
        Public Event QueryOutputItemSortCancelCompleted As QueryOutputItemSortCancelCompletedEventHandler

        Public Event QueryUpdateSqlWithReferenceValuesCompleted As QueryUpdateSqlWithReferenceValuesCompletedEventHandler

        Public Event QueryUpdateSqlWithReferenceNamesCompleted As QueryUpdateSqlWithReferenceNamesCompletedEventHandler

        ''' <summary>
        ''' Like LanguageSetCompleted, which is raised with plain AsyncCompletedEventArgs, this
        ''' event carries no result value, only Error, Cancelled and UserState.
        ''' </summary>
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

        ''' <summary>
        ''' Raised only for calls made through LanguageGetAsync. LanguageGet blocks and returns the
        ''' value, and BeginLanguageGet reports to its own AsyncCallback, so neither of those paths
        ''' fires this event.
        ''' </summary>
        Public Event LanguageGetCompleted As LanguageGetCompletedEventHandler

        Public Event DictionaryListGetCompleted As DictionaryListGetCompletedEventHandler

        ''' <summary>
        ''' The name matches DinctionaryFindDescriptionAsync and its callback, which tests the
        ''' hidden DinctionaryFindDescriptionCompletedEvent field. Changing the spelling here alone
        ''' stops that callback compiling.
        ''' </summary>
        Public Event DinctionaryFindDescriptionCompleted As DinctionaryFindDescriptionCompletedEventHandler

        ''' <summary>
        ''' After DictionaryUpdateAsync, this event is the only way to see the item the service
        ''' returns. Its args wrap the whole Results array, with the Boolean at element 0 and the
        ''' returned item at element 1.
        ''' </summary>
        Public Event DictionaryUpdateCompleted As DictionaryUpdateCompletedEventHandler

        ''' <summary>
        ''' On the Async path a fault is not thrown to the caller of DictionaryDeleteAsync. It
        ''' reaches handlers as the Error in this event's args, and is lost if no handler is
        ''' attached when the call finishes.
        ''' </summary>
        Public Event DictionaryDeleteCompleted As DictionaryDeleteCompletedEventHandler

        ''' <summary>
        ''' Overlapping TreeHierarchyFindAsync calls all raise this one event, in whatever order
        ''' they finish. Pass a distinct userState to each call and compare e.UserState in the
        ''' handler.
        ''' </summary>
        Public Event TreeHierarchyFindCompleted As TreeHierarchyFindCompletedEventHandler

        ''' <summary>
        ''' The Category and ParentID that the service sends back sit in this event's Results at
        ''' elements 1 and 2, after the list at element 0. This is the same layout the synchronous
        ''' TreeHierarchyFindSiblings reads.
        ''' </summary>
        Public Event TreeHierarchyFindSiblingsCompleted As TreeHierarchyFindSiblingsCompletedEventHandler
    End Class

End Namespace
