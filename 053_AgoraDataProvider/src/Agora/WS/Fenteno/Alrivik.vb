' Client-side proxy for a SOAP web service reached over HTTP. The class inherits
' SoapHttpClientProtocol, so each call serializes its arguments with XmlSerializer into a SOAP
' envelope, posts it to Url and turns the reply back into objects. The XmlInclude attributes on
' the class register arrays of csDtoRecordSetItem and arrays of Object as known types, which
' XmlSerializer needs when such arrays travel in members typed as Object. The binding attribute
' ties the class to the binding named AlrivikSoap in the given XML namespace, and
' DebuggerStepThrough makes the debugger step over its members. The private SendOrPostCallback
' fields share their operation names with the public Completed events declared after the
' constructor, and the constructor fixes the default endpoint.
Option Explicit On
Option Strict On

Namespace Agora.WS.Fenteno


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
        ''' Each callback field here is declared without an initializer, so it starts as Nothing
        ''' until something assigns it. SendOrPostCallback is the delegate type that
        ''' SynchronizationContext.Post and AsyncOperation.Post run on their target context, such as
        ''' the thread that owns a user interface. Each field holds one delegate, and its name is
        ''' the operation name plus OperationCompleted. Here that gives QuerySuperFieldValuesGet,
        ''' matching the QuerySuperFieldValuesGetCompleted event below.
        ''' </summary>
        Private QuerySuperFieldValuesGetOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The compiler does not link this field to the QueryConvertFilterValuesToNeutralCompleted
        ''' event. The pairing holds only by naming, so a rename must be applied to the field, the
        ''' event and its handler type together to keep them recognisably matched.
        ''' </summary>
        Private QueryConvertFilterValuesToNeutralOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertDescriptionsToCodePathsOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryConvertFilterValuesToLanguageOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFieldLookupGetOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The Get and Set buffer operations each have their own callback field rather than sharing
        ''' one. A delegate stored for one therefore cannot be confused with the other's, even
        ''' though both names start with QueryBuffer.
        ''' </summary>
        Private QueryBufferGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryBufferSetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemAddOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemsAddOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFilterItemAddOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFilterItemDeleteOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemDeleteOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryOutputItemsDeleteOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' The fields from here through QueryOutputItemSortCancelOperationCompleted form one run of
        ''' sort-related callbacks. The events declared below cover only the New, ModeChange,
        ''' MoveNext, MoveNextMultiple and MovePrevious operations from this run.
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
        ''' From here the prefixes change to Server, then HelloWorld, Ping, Version, Reset, Session,
        ''' System, User, Product, Table, Tree, Language, Dictionary and more Query and Stubs names.
        ''' Declaration order has no effect on behaviour, because each field is reached only through
        ''' its own name.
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
        ''' The identifier reads Dinctionary, unlike its Dictionary neighbours. Any reference to it
        ''' must spell it exactly that way, because Visual Basic ignores letter case in names but
        ''' not differences in spelling.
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

        ''' <summary>
        ''' These names start with StubsQueryLookup, so a text search for QueryLookup finds them
        ''' together with QueryLookupSQLGroupingOperationCompleted above. The five Stubs fields
        ''' differ only in the word between Lookup and List.
        ''' </summary>
        Private StubsQueryLookupDynamicListOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupFixedListOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupPeriodListOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupDateListOperationCompleted As System.Threading.SendOrPostCallback

        Private StubsQueryLookupHierarchyListOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFieldDetailsGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryFieldDetailsListGetOperationCompleted As System.Threading.SendOrPostCallback

        Private QueryMandatoryFiltersGetOperationCompleted As System.Threading.SendOrPostCallback

        ''' <summary>
        ''' This is the last callback field before the constructor. Because Alrivik is declared
        ''' Partial, this field and all the others are visible to every other part of the class
        ''' compiled into the same assembly.
        ''' </summary>
        Private QuerySuperFiltersGetOperationCompleted As System.Threading.SendOrPostCallback

        '''<remarks/>
        Public Sub New()
            ' MyBase.New has to be the first statement of a Visual Basic constructor. It lets
            ' SoapHttpClientProtocol set up its own state before this class assigns anything.
            MyBase.New()
            ' The default endpoint points at the local machine. SoapHttpClientProtocol sends each
            ' request to whatever Url holds at that moment, so a caller reaching another host must
            ' assign Url after construction and before calling. The value is a plain string and is
            ' not checked here, so a wrong host or path shows up only when a request fails, not
            ' when the object is created.
            Me.Url = "http://localhost/Agora.WS/Alrivik.asmx"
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

    End Class

End Namespace
