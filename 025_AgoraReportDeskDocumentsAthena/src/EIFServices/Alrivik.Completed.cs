// The Completed delegates and event argument classes that the Alrivik proxy's asynchronous calls
// hand to their subscribers (the part of the generated proxy that was not kept).
namespace Agora.ReportDesk.Documents.Athena.EIFServices {
    using System;
    using System.ComponentModel;

    /// <summary>
    /// Each delegate here takes a sender and an e derived from AsyncCompletedEventArgs. Those with
    /// a class of their own below, such as DictionaryDeleteCompletedEventArgs, carry a results
    /// array besides the inherited Error, Cancelled and UserState.
    /// </summary>
    public delegate void DictionaryDeleteCompletedEventHandler(object sender, DictionaryDeleteCompletedEventArgs e);
    public delegate void DictionaryListGetCompletedEventHandler(object sender, DictionaryListGetCompletedEventArgs e);
    public delegate void DictionaryUpdateCompletedEventHandler(object sender, DictionaryUpdateCompletedEventArgs e);
    /// <summary>
    /// The Dinctionary spelling is shared with its args class below, so the delegate and the class
    /// have to stay matched if either is renamed.
    /// </summary>
    public delegate void DinctionaryFindDescriptionCompletedEventHandler(object sender, DinctionaryFindDescriptionCompletedEventArgs e);
    /// <summary>
    /// HelloWorld gets the plain AsyncCompletedEventArgs, so its subscribers see only Error,
    /// Cancelled and UserState and no results array.
    /// </summary>
    public delegate void HelloWorldCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void LanguageGetCompletedEventHandler(object sender, LanguageGetCompletedEventArgs e);
    public delegate void LanguageListGetCompletedEventHandler(object sender, LanguageListGetCompletedEventArgs e);
    /// <summary>
    /// LanguageSet also uses the base args with no results, unlike Set calls such as QueryBufferSet
    /// that have their own class.
    /// </summary>
    public delegate void LanguageSetCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void LanguageTransKeysGetCompletedEventHandler(object sender, LanguageTransKeysGetCompletedEventArgs e);
    public delegate void LanguageTransMesCompletedEventHandler(object sender, LanguageTransMesCompletedEventArgs e);
    /// <summary>
    /// Like HelloWorld, Ping reports only failure or cancellation, through the base args.
    /// </summary>
    public delegate void PingCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void ProductDirectoryComparisonCompletedEventHandler(object sender, ProductDirectoryComparisonCompletedEventArgs e);
    public delegate void ProductDirectoryDetailsGetCompletedEventHandler(object sender, ProductDirectoryDetailsGetCompletedEventArgs e);
    public delegate void ProductDirectoryImageGetCompletedEventHandler(object sender, ProductDirectoryImageGetCompletedEventArgs e);
    public delegate void ProductDirectoryImageSetCompletedEventHandler(object sender, ProductDirectoryImageSetCompletedEventArgs e);
    public delegate void ProductDirectoryListGetCompletedEventHandler(object sender, ProductDirectoryListGetCompletedEventArgs e);
    public delegate void ProductFindCompletedEventHandler(object sender, ProductFindCompletedEventArgs e);
    public delegate void ProductIsValidCompletedEventHandler(object sender, ProductIsValidCompletedEventArgs e);
    public delegate void ProductListGetCompletedEventHandler(object sender, ProductListGetCompletedEventArgs e);
    public delegate void QueryBufferGetCompletedEventHandler(object sender, QueryBufferGetCompletedEventArgs e);
    public delegate void QueryBufferSetCompletedEventHandler(object sender, QueryBufferSetCompletedEventArgs e);
    public delegate void QueryConvertDescriptionsToCodePathsCompletedEventHandler(object sender, QueryConvertDescriptionsToCodePathsCompletedEventArgs e);
    public delegate void QueryConvertFilterValuesToLanguageCompletedEventHandler(object sender, QueryConvertFilterValuesToLanguageCompletedEventArgs e);
    public delegate void QueryConvertFilterValuesToNeutralCompletedEventHandler(object sender, QueryConvertFilterValuesToNeutralCompletedEventArgs e);
    public delegate void QueryConvertQueryToSQLCompletedEventHandler(object sender, QueryConvertQueryToSQLCompletedEventArgs e);
    public delegate void QueryConvertSQLToQueryCompletedEventHandler(object sender, QueryConvertSQLToQueryCompletedEventArgs e);
    public delegate void QueryConvertSQLToQueryBatchCompletedEventHandler(object sender, QueryConvertSQLToQueryBatchCompletedEventArgs e);
    public delegate void QueryExecuteCompletedEventHandler(object sender, QueryExecuteCompletedEventArgs e);
    public delegate void QueryExecuteBatchCompletedEventHandler(object sender, QueryExecuteBatchCompletedEventArgs e);
    public delegate void QueryExecuteSQLCompletedEventHandler(object sender, QueryExecuteSQLCompletedEventArgs e);
    public delegate void QueryExecuteSQLBatchCompletedEventHandler(object sender, QueryExecuteSQLBatchCompletedEventArgs e);
    public delegate void QueryExecuteTemplateCompletedEventHandler(object sender, QueryExecuteTemplateCompletedEventArgs e);
    public delegate void QueryFieldDetailsGetCompletedEventHandler(object sender, QueryFieldDetailsGetCompletedEventArgs e);
    public delegate void QueryFieldDetailsListGetCompletedEventHandler(object sender, QueryFieldDetailsListGetCompletedEventArgs e);
    public delegate void QueryFieldLookupGetCompletedEventHandler(object sender, QueryFieldLookupGetCompletedEventArgs e);
    public delegate void QueryFilterItemAddCompletedEventHandler(object sender, QueryFilterItemAddCompletedEventArgs e);
    public delegate void QueryFilterItemDeleteCompletedEventHandler(object sender, QueryFilterItemDeleteCompletedEventArgs e);
    public delegate void QueryLookupSQLGroupingCompletedEventHandler(object sender, QueryLookupSQLGroupingCompletedEventArgs e);
    public delegate void QueryMandatoryFiltersGetCompletedEventHandler(object sender, QueryMandatoryFiltersGetCompletedEventArgs e);
    public delegate void QueryOutputItemAddCompletedEventHandler(object sender, QueryOutputItemAddCompletedEventArgs e);
    public delegate void QueryOutputItemDeleteCompletedEventHandler(object sender, QueryOutputItemDeleteCompletedEventArgs e);
    public delegate void QueryOutputItemsAddCompletedEventHandler(object sender, QueryOutputItemsAddCompletedEventArgs e);
    public delegate void QueryOutputItemsDeleteCompletedEventHandler(object sender, QueryOutputItemsDeleteCompletedEventArgs e);
    public delegate void QueryPageGetCompletedEventHandler(object sender, QueryPageGetCompletedEventArgs e);
    public delegate void QueryPageHandleCloseCompletedEventHandler(object sender, QueryPageHandleCloseCompletedEventArgs e);
    public delegate void QuerySuperFieldValuesGetCompletedEventHandler(object sender, QuerySuperFieldValuesGetCompletedEventArgs e);
    public delegate void QuerySuperFiltersGetCompletedEventHandler(object sender, QuerySuperFiltersGetCompletedEventArgs e);
    public delegate void QueryTemplateLoadCompletedEventHandler(object sender, QueryTemplateLoadCompletedEventArgs e);
    public delegate void QueryValidateCompletedEventHandler(object sender, QueryValidateCompletedEventArgs e);
    public delegate void QueryValidateAndCleanCompletedEventHandler(object sender, QueryValidateAndCleanCompletedEventArgs e);
    public delegate void QueryValidateSQLCompletedEventHandler(object sender, QueryValidateSQLCompletedEventArgs e);
    /// <summary>
    /// Reset has no results class; a subscriber learns only whether the call failed or was
    /// cancelled.
    /// </summary>
    public delegate void ResetCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    /// <summary>
    /// ServerRegisterDelete uses the base args, while the ServerRegister list, record and value
    /// reads each have a results class.
    /// </summary>
    public delegate void ServerRegisterDeleteCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void ServerRegisterListGetCompletedEventHandler(object sender, ServerRegisterListGetCompletedEventArgs e);
    public delegate void ServerRegisterRecordGetCompletedEventHandler(object sender, ServerRegisterRecordGetCompletedEventArgs e);
    public delegate void ServerRegisterRecordSetCompletedEventHandler(object sender, ServerRegisterRecordSetCompletedEventArgs e);
    /// <summary>
    /// Its args class is declared last in this file, after VersionFentenoBase, rather than among
    /// the other ServerRegister classes.
    /// </summary>
    public delegate void ServerRegisterValueGetCompletedEventHandler(object sender, ServerRegisterValueGetCompletedEventArgs e);
    /// <summary>
    /// ServerRegisterValueSet carries no results, whereas ServerRegisterRecordSet gets its own args
    /// class; the delegate type decides this, not the Get or Set in the name.
    /// </summary>
    public delegate void ServerRegisterValueSetCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void SessionIdGetCompletedEventHandler(object sender, SessionIdGetCompletedEventArgs e);
    public delegate void SessionStartCompletedEventHandler(object sender, SessionStartCompletedEventArgs e);
    public delegate void SessionTerminateCompletedEventHandler(object sender, SessionTerminateCompletedEventArgs e);
    public delegate void StubsQueryLookupDateListCompletedEventHandler(object sender, StubsQueryLookupDateListCompletedEventArgs e);
    public delegate void StubsQueryLookupDynamicListCompletedEventHandler(object sender, StubsQueryLookupDynamicListCompletedEventArgs e);
    public delegate void StubsQueryLookupFixedListCompletedEventHandler(object sender, StubsQueryLookupFixedListCompletedEventArgs e);
    public delegate void StubsQueryLookupHierarchyListCompletedEventHandler(object sender, StubsQueryLookupHierarchyListCompletedEventArgs e);
    public delegate void StubsQueryLookupPeriodListCompletedEventHandler(object sender, StubsQueryLookupPeriodListCompletedEventArgs e);
    public delegate void SystemAssemblyDetailsGetCompletedEventHandler(object sender, SystemAssemblyDetailsGetCompletedEventArgs e);
    public delegate void SystemDataLinkSettingsGetCompletedEventHandler(object sender, SystemDataLinkSettingsGetCompletedEventArgs e);
    public delegate void SystemDataLinkSettingsSetCompletedEventHandler(object sender, SystemDataLinkSettingsSetCompletedEventArgs e);
    public delegate void SystemEmailSettingsGetCompletedEventHandler(object sender, SystemEmailSettingsGetCompletedEventArgs e);
    public delegate void SystemSerialisationDetailsGetCompletedEventHandler(object sender, SystemSerialisationDetailsGetCompletedEventArgs e);
    public delegate void TableDetailsGetCompletedEventHandler(object sender, TableDetailsGetCompletedEventArgs e);
    public delegate void TableListGetCompletedEventHandler(object sender, TableListGetCompletedEventArgs e);
    public delegate void TableLookupGetCompletedEventHandler(object sender, TableLookupGetCompletedEventArgs e);
    public delegate void TableLookupHiddenGetCompletedEventHandler(object sender, TableLookupHiddenGetCompletedEventArgs e);
    public delegate void TreeBranchListGetCompletedEventHandler(object sender, TreeBranchListGetCompletedEventArgs e);
    public delegate void TreeHierarchyAddCompletedEventHandler(object sender, TreeHierarchyAddCompletedEventArgs e);
    public delegate void TreeHierarchyDeleteCompletedEventHandler(object sender, TreeHierarchyDeleteCompletedEventArgs e);
    public delegate void TreeHierarchyDeleteAllCompletedEventHandler(object sender, TreeHierarchyDeleteAllCompletedEventArgs e);
    public delegate void TreeHierarchyFindCompletedEventHandler(object sender, TreeHierarchyFindCompletedEventArgs e);
    public delegate void TreeHierarchyFindChildrenCompletedEventHandler(object sender, TreeHierarchyFindChildrenCompletedEventArgs e);
    public delegate void TreeHierarchyFindSiblingsCompletedEventHandler(object sender, TreeHierarchyFindSiblingsCompletedEventArgs e);
    public delegate void TreeHierarchyUpdateCompletedEventHandler(object sender, TreeHierarchyUpdateCompletedEventArgs e);
    public delegate void TreeListGetCompletedEventHandler(object sender, TreeListGetCompletedEventArgs e);
    public delegate void TreeRecursiveGetCompletedEventHandler(object sender, TreeRecursiveGetCompletedEventArgs e);
    public delegate void UserFindCompletedEventHandler(object sender, UserFindCompletedEventArgs e);
    public delegate void UserListGetCompletedEventHandler(object sender, UserListGetCompletedEventArgs e);
    public delegate void UserLogoffCompletedEventHandler(object sender, UserLogoffCompletedEventArgs e);
    public delegate void UserLogonCompletedEventHandler(object sender, UserLogonCompletedEventArgs e);
    public delegate void UserPasswordChangeCompletedEventHandler(object sender, UserPasswordChangeCompletedEventArgs e);
    public delegate void UserRemoteSecurityFindCompletedEventHandler(object sender, UserRemoteSecurityFindCompletedEventArgs e);
    public delegate void UserRemoteSecurityGroupFindCompletedEventHandler(object sender, UserRemoteSecurityGroupFindCompletedEventArgs e);
    public delegate void UserRemoteSecurityGroupListGetCompletedEventHandler(object sender, UserRemoteSecurityGroupListGetCompletedEventArgs e);
    public delegate void UserRemoteSecurityListGetCompletedEventHandler(object sender, UserRemoteSecurityListGetCompletedEventArgs e);
    public delegate void UserSingleSignOnHashCompletedEventHandler(object sender, UserSingleSignOnHashCompletedEventArgs e);
    public delegate void UserValidateCompletedEventHandler(object sender, UserValidateCompletedEventArgs e);
    /// <summary>
    /// VersionBuild is the seventh and last delegate here to take the base AsyncCompletedEventArgs;
    /// VersionFentenoBase has its own class.
    /// </summary>
    public delegate void VersionBuildCompletedEventHandler(object sender, AsyncCompletedEventArgs e);
    public delegate void VersionFentenoBaseCompletedEventHandler(object sender, VersionFentenoBaseCompletedEventArgs e);

    public partial class DictionaryDeleteCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to DictionaryDeleteCompletedEventHandler; results is private and is set by
        /// the internal constructor, so subscribers cannot replace it.
        /// </summary>
        private object[] results;
        /// <summary>
        /// exception, cancelled and userState go straight to the AsyncCompletedEventArgs
        /// constructor, which exposes them as Error, Cancelled and UserState; every constructor
        /// below does the same and keeps only results itself.
        /// </summary>
        internal DictionaryDeleteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class DictionaryListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to DictionaryListGetCompletedEventHandler; the array is kept by reference,
        /// so changes its creator makes after construction show through.
        /// </summary>
        private object[] results;
        internal DictionaryListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class DictionaryUpdateCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to DictionaryUpdateCompletedEventHandler; a null results is stored as is,
        /// since the constructor makes no check.
        /// </summary>
        private object[] results;
        internal DictionaryUpdateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class DinctionaryFindDescriptionCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to DinctionaryFindDescriptionCompletedEventHandler; the internal constructor
        /// means only code in this assembly can build one.
        /// </summary>
        private object[] results;
        internal DinctionaryFindDescriptionCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class LanguageGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to LanguageGetCompletedEventHandler; results is stored even when exception
        /// is set, so check Error before using it.
        /// </summary>
        private object[] results;
        internal LanguageGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class LanguageListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to LanguageListGetCompletedEventHandler; UserState returns the userState
        /// given here, which lets one handler tell overlapping calls apart.
        /// </summary>
        private object[] results;
        internal LanguageListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class LanguageTransKeysGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to LanguageTransKeysGetCompletedEventHandler; it keeps results alongside the
        /// inherited Error, Cancelled and UserState.
        /// </summary>
        private object[] results;
        internal LanguageTransKeysGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class LanguageTransMesCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to LanguageTransMesCompletedEventHandler; a true cancelled shows as
        /// Cancelled, and results is still stored next to it.
        /// </summary>
        private object[] results;
        internal LanguageTransMesCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ProductDirectoryComparisonCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ProductDirectoryComparisonCompletedEventHandler; an exception passed in
        /// is exposed unchanged as Error.
        /// </summary>
        private object[] results;
        internal ProductDirectoryComparisonCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ProductDirectoryDetailsGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ProductDirectoryDetailsGetCompletedEventHandler; it has the same shape as
        /// each results class here, one private object array and an internal constructor.
        /// </summary>
        private object[] results;
        internal ProductDirectoryDetailsGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ProductDirectoryImageGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ProductDirectoryImageGetCompletedEventHandler; results is typed object[],
        /// so each element needs a cast by whatever reads it.
        /// </summary>
        private object[] results;
        internal ProductDirectoryImageGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ProductDirectoryImageSetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ProductDirectoryImageSetCompletedEventHandler; unlike LanguageSet, this
        /// Set call has its own class and so carries a results array.
        /// </summary>
        private object[] results;
        internal ProductDirectoryImageSetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ProductDirectoryListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ProductDirectoryListGetCompletedEventHandler; the array reference is
        /// kept, not copied, so its creator and the event share one array.
        /// </summary>
        private object[] results;
        internal ProductDirectoryListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ProductFindCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ProductFindCompletedEventHandler; exception, cancelled and userState are
        /// passed to the base unchanged.
        /// </summary>
        private object[] results;
        internal ProductFindCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ProductIsValidCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ProductIsValidCompletedEventHandler; results stays whatever array was
        /// passed in, including null or an empty array.
        /// </summary>
        private object[] results;
        internal ProductIsValidCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ProductListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ProductListGetCompletedEventHandler; because the constructor is internal,
        /// subscribers in other assemblies cannot create one.
        /// </summary>
        private object[] results;
        internal ProductListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryBufferGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryBufferGetCompletedEventHandler; check Error and Cancelled first, as
        /// results is stored even for a failed call.
        /// </summary>
        private object[] results;
        internal QueryBufferGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryBufferSetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryBufferSetCompletedEventHandler; this Set delegate still expects a
        /// results class, unlike ServerRegisterValueSet.
        /// </summary>
        private object[] results;
        internal QueryBufferSetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryConvertDescriptionsToCodePathsCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryConvertDescriptionsToCodePathsCompletedEventHandler; the constructor
        /// takes its arguments in the order results, exception, cancelled, userState.
        /// </summary>
        private object[] results;
        internal QueryConvertDescriptionsToCodePathsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryConvertFilterValuesToLanguageCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryConvertFilterValuesToLanguageCompletedEventHandler; its results
        /// array is held privately with no check on length or content.
        /// </summary>
        private object[] results;
        internal QueryConvertFilterValuesToLanguageCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryConvertFilterValuesToNeutralCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryConvertFilterValuesToNeutralCompletedEventHandler; Error, Cancelled
        /// and UserState come from the base, and results from this class.
        /// </summary>
        private object[] results;
        internal QueryConvertFilterValuesToNeutralCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryConvertQueryToSQLCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryConvertQueryToSQLCompletedEventHandler; after a failure, results is
        /// whatever array the creator passed, so test Error first.
        /// </summary>
        private object[] results;
        internal QueryConvertQueryToSQLCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryConvertSQLToQueryCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryConvertSQLToQueryCompletedEventHandler; the batch variant that
        /// follows has a separate class and a delegate of its own.
        /// </summary>
        private object[] results;
        internal QueryConvertSQLToQueryCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryConvertSQLToQueryBatchCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryConvertSQLToQueryBatchCompletedEventHandler; it has the same members
        /// as the single version, but the delegate types differ, so a handler for one cannot be
        /// attached to the other.
        /// </summary>
        private object[] results;
        internal QueryConvertSQLToQueryBatchCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryExecuteCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryExecuteCompletedEventHandler; the constructor stores results without
        /// copying the array or its elements.
        /// </summary>
        private object[] results;
        internal QueryExecuteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryExecuteBatchCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryExecuteBatchCompletedEventHandler; check Cancelled before reading
        /// results, since the constructor stores both.
        /// </summary>
        private object[] results;
        internal QueryExecuteBatchCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryExecuteSQLCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryExecuteSQLCompletedEventHandler; results is the only state this
        /// class adds to AsyncCompletedEventArgs.
        /// </summary>
        private object[] results;
        internal QueryExecuteSQLCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryExecuteSQLBatchCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryExecuteSQLBatchCompletedEventHandler; as with each class here, its
        /// constructor cannot be called from another assembly.
        /// </summary>
        private object[] results;
        internal QueryExecuteSQLBatchCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryExecuteTemplateCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryExecuteTemplateCompletedEventHandler; a null exception and a false
        /// cancelled leave Error null and Cancelled false.
        /// </summary>
        private object[] results;
        internal QueryExecuteTemplateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryFieldDetailsGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryFieldDetailsGetCompletedEventHandler; results refers to the
        /// creator's array and shares it rather than copying it.
        /// </summary>
        private object[] results;
        internal QueryFieldDetailsGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryFieldDetailsListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryFieldDetailsListGetCompletedEventHandler; it is distinct from
        /// QueryFieldDetailsGet and has its own delegate type.
        /// </summary>
        private object[] results;
        internal QueryFieldDetailsListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryFieldLookupGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryFieldLookupGetCompletedEventHandler; results accepts any object
        /// array, including null, without validation.
        /// </summary>
        private object[] results;
        internal QueryFieldLookupGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryFilterItemAddCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryFilterItemAddCompletedEventHandler; userState passes through to
        /// UserState untouched, so it can be any object or null.
        /// </summary>
        private object[] results;
        internal QueryFilterItemAddCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryFilterItemDeleteCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryFilterItemDeleteCompletedEventHandler; it has a results class,
        /// although ServerRegisterDelete does not.
        /// </summary>
        private object[] results;
        internal QueryFilterItemDeleteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryLookupSQLGroupingCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryLookupSQLGroupingCompletedEventHandler; Error holds any exception
        /// passed in, and is null when none was given.
        /// </summary>
        private object[] results;
        internal QueryLookupSQLGroupingCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryMandatoryFiltersGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryMandatoryFiltersGetCompletedEventHandler; the private results field
        /// is assigned only by the constructor in this class.
        /// </summary>
        private object[] results;
        internal QueryMandatoryFiltersGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryOutputItemAddCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryOutputItemAddCompletedEventHandler; the single-item add has its own
        /// class, separate from QueryOutputItemsAdd.
        /// </summary>
        private object[] results;
        internal QueryOutputItemAddCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryOutputItemDeleteCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryOutputItemDeleteCompletedEventHandler; it pairs with the single-item
        /// delete delegate, not the plural QueryOutputItemsDelete.
        /// </summary>
        private object[] results;
        internal QueryOutputItemDeleteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryOutputItemsAddCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryOutputItemsAddCompletedEventHandler; it holds its results array by
        /// reference alongside the base completion state.
        /// </summary>
        private object[] results;
        internal QueryOutputItemsAddCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryOutputItemsDeleteCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryOutputItemsDeleteCompletedEventHandler; failure or cancellation is
        /// reported through the base, and results is stored either way.
        /// </summary>
        private object[] results;
        internal QueryOutputItemsDeleteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryPageGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryPageGetCompletedEventHandler; the array passed in is kept as the
        /// same instance, so later edits to it are visible here.
        /// </summary>
        private object[] results;
        internal QueryPageGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryPageHandleCloseCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryPageHandleCloseCompletedEventHandler; results is assigned even when
        /// exception is not null.
        /// </summary>
        private object[] results;
        internal QueryPageHandleCloseCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QuerySuperFieldValuesGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QuerySuperFieldValuesGetCompletedEventHandler; only code in this assembly
        /// can create it, through the internal constructor.
        /// </summary>
        private object[] results;
        internal QuerySuperFieldValuesGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QuerySuperFiltersGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QuerySuperFiltersGetCompletedEventHandler; it inherits Error, Cancelled
        /// and UserState and adds only results.
        /// </summary>
        private object[] results;
        internal QuerySuperFiltersGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryTemplateLoadCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryTemplateLoadCompletedEventHandler; the base keeps exception,
        /// cancelled and userState, and this class keeps results.
        /// </summary>
        private object[] results;
        internal QueryTemplateLoadCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryValidateCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryValidateCompletedEventHandler; it is separate from
        /// QueryValidateAndClean and QueryValidateSQL, each of which has its own delegate.
        /// </summary>
        private object[] results;
        internal QueryValidateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryValidateAndCleanCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryValidateAndCleanCompletedEventHandler; its results array is stored
        /// unchecked, whatever its length.
        /// </summary>
        private object[] results;
        internal QueryValidateAndCleanCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class QueryValidateSQLCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to QueryValidateSQLCompletedEventHandler; test Error and Cancelled before
        /// relying on results.
        /// </summary>
        private object[] results;
        internal QueryValidateSQLCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ServerRegisterListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ServerRegisterListGetCompletedEventHandler; the ServerRegister reads and
        /// RecordSet have classes here, while Delete and ValueSet use the base args.
        /// </summary>
        private object[] results;
        internal ServerRegisterListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ServerRegisterRecordGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ServerRegisterRecordGetCompletedEventHandler; results keeps the array
        /// instance it was given.
        /// </summary>
        private object[] results;
        internal ServerRegisterRecordGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ServerRegisterRecordSetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ServerRegisterRecordSetCompletedEventHandler; this Set call has a results
        /// class, unlike ServerRegisterValueSet.
        /// </summary>
        private object[] results;
        internal ServerRegisterRecordSetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class SessionIdGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to SessionIdGetCompletedEventHandler; the internal constructor is the only
        /// place results is set.
        /// </summary>
        private object[] results;
        internal SessionIdGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class SessionStartCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to SessionStartCompletedEventHandler; UserState returns the userState passed
        /// at construction.
        /// </summary>
        private object[] results;
        internal SessionStartCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class SessionTerminateCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to SessionTerminateCompletedEventHandler; unlike Reset, this call's
        /// completion carries a results array.
        /// </summary>
        private object[] results;
        internal SessionTerminateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class StubsQueryLookupDateListCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to StubsQueryLookupDateListCompletedEventHandler; the five StubsQueryLookup
        /// classes share exactly this shape.
        /// </summary>
        private object[] results;
        internal StubsQueryLookupDateListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class StubsQueryLookupDynamicListCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to StubsQueryLookupDynamicListCompletedEventHandler; results is stored by
        /// reference without a null check.
        /// </summary>
        private object[] results;
        internal StubsQueryLookupDynamicListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class StubsQueryLookupFixedListCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to StubsQueryLookupFixedListCompletedEventHandler; a failure passed in shows
        /// as Error, and results is stored either way.
        /// </summary>
        private object[] results;
        internal StubsQueryLookupFixedListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class StubsQueryLookupHierarchyListCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to StubsQueryLookupHierarchyListCompletedEventHandler; Cancelled reports the
        /// cancelled argument exactly as given.
        /// </summary>
        private object[] results;
        internal StubsQueryLookupHierarchyListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class StubsQueryLookupPeriodListCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to StubsQueryLookupPeriodListCompletedEventHandler; it is the last
        /// StubsQueryLookup class and has the same field and constructor as the rest.
        /// </summary>
        private object[] results;
        internal StubsQueryLookupPeriodListCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class SystemAssemblyDetailsGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to SystemAssemblyDetailsGetCompletedEventHandler; results is private, so
        /// only members of this class can read it.
        /// </summary>
        private object[] results;
        internal SystemAssemblyDetailsGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class SystemDataLinkSettingsGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to SystemDataLinkSettingsGetCompletedEventHandler; its Set counterpart also
        /// has a class of its own.
        /// </summary>
        private object[] results;
        internal SystemDataLinkSettingsGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class SystemDataLinkSettingsSetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to SystemDataLinkSettingsSetCompletedEventHandler; unlike
        /// ServerRegisterValueSet, this Set delegate is given a results array.
        /// </summary>
        private object[] results;
        internal SystemDataLinkSettingsSetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class SystemEmailSettingsGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to SystemEmailSettingsGetCompletedEventHandler; the results array is neither
        /// copied nor checked.
        /// </summary>
        private object[] results;
        internal SystemEmailSettingsGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class SystemSerialisationDetailsGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to SystemSerialisationDetailsGetCompletedEventHandler; check Error first,
        /// since results is set even for a failed call.
        /// </summary>
        private object[] results;
        internal SystemSerialisationDetailsGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TableDetailsGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TableDetailsGetCompletedEventHandler; userState comes back as UserState,
        /// unchanged.
        /// </summary>
        private object[] results;
        internal TableDetailsGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TableListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TableListGetCompletedEventHandler; the object[] elements need casting to
        /// their real types by whatever reads them.
        /// </summary>
        private object[] results;
        internal TableListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TableLookupGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TableLookupGetCompletedEventHandler; TableLookupHiddenGet is a separate
        /// type with its own delegate.
        /// </summary>
        private object[] results;
        internal TableLookupGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TableLookupHiddenGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TableLookupHiddenGetCompletedEventHandler; results, exception, cancelled
        /// and userState are taken in that order.
        /// </summary>
        private object[] results;
        internal TableLookupHiddenGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeBranchListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeBranchListGetCompletedEventHandler; the internal constructor keeps
        /// creation inside this assembly.
        /// </summary>
        private object[] results;
        internal TreeBranchListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeHierarchyAddCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeHierarchyAddCompletedEventHandler; results holds the creator's own
        /// array, not a copy.
        /// </summary>
        private object[] results;
        internal TreeHierarchyAddCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeHierarchyDeleteCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeHierarchyDeleteCompletedEventHandler; TreeHierarchyDeleteAll has a
        /// separate class and delegate.
        /// </summary>
        private object[] results;
        internal TreeHierarchyDeleteCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeHierarchyDeleteAllCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeHierarchyDeleteAllCompletedEventHandler; an exception passed in
        /// becomes Error, and results is kept alongside it.
        /// </summary>
        private object[] results;
        internal TreeHierarchyDeleteAllCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeHierarchyFindCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeHierarchyFindCompletedEventHandler; the Children and Siblings finds
        /// each have their own type.
        /// </summary>
        private object[] results;
        internal TreeHierarchyFindCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeHierarchyFindChildrenCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeHierarchyFindChildrenCompletedEventHandler; results is stored without
        /// any check on null or length.
        /// </summary>
        private object[] results;
        internal TreeHierarchyFindChildrenCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeHierarchyFindSiblingsCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeHierarchyFindSiblingsCompletedEventHandler; Error and Cancelled
        /// reflect the constructor arguments directly.
        /// </summary>
        private object[] results;
        internal TreeHierarchyFindSiblingsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeHierarchyUpdateCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeHierarchyUpdateCompletedEventHandler; only this class's members can
        /// reach the private results field.
        /// </summary>
        private object[] results;
        internal TreeHierarchyUpdateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeListGetCompletedEventHandler; UserState shows which call finished
        /// when several calls share one handler.
        /// </summary>
        private object[] results;
        internal TreeListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class TreeRecursiveGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to TreeRecursiveGetCompletedEventHandler; results is kept by reference,
        /// exactly as passed.
        /// </summary>
        private object[] results;
        internal TreeRecursiveGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserFindCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserFindCompletedEventHandler; the constructor's exception becomes Error
        /// and cancelled becomes Cancelled.
        /// </summary>
        private object[] results;
        internal UserFindCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserListGetCompletedEventHandler; results is the only member this class
        /// adds.
        /// </summary>
        private object[] results;
        internal UserListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserLogoffCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserLogoffCompletedEventHandler; unlike Reset or Ping, completion here
        /// carries a results array.
        /// </summary>
        private object[] results;
        internal UserLogoffCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserLogonCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserLogonCompletedEventHandler; test Error and Cancelled before using
        /// results.
        /// </summary>
        private object[] results;
        internal UserLogonCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserPasswordChangeCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserPasswordChangeCompletedEventHandler; results is stored even when a
        /// failure is passed in.
        /// </summary>
        private object[] results;
        internal UserPasswordChangeCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserRemoteSecurityFindCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserRemoteSecurityFindCompletedEventHandler; the group find is a separate
        /// type with its own delegate.
        /// </summary>
        private object[] results;
        internal UserRemoteSecurityFindCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserRemoteSecurityGroupFindCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserRemoteSecurityGroupFindCompletedEventHandler; it has the same field
        /// and constructor as the other UserRemoteSecurity classes.
        /// </summary>
        private object[] results;
        internal UserRemoteSecurityGroupFindCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserRemoteSecurityGroupListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserRemoteSecurityGroupListGetCompletedEventHandler; the array passed in
        /// is held as is.
        /// </summary>
        private object[] results;
        internal UserRemoteSecurityGroupListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserRemoteSecurityListGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserRemoteSecurityListGetCompletedEventHandler; only code in this
        /// assembly can create it.
        /// </summary>
        private object[] results;
        internal UserRemoteSecurityListGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserSingleSignOnHashCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserSingleSignOnHashCompletedEventHandler; results is typed object[], so
        /// its elements need casting.
        /// </summary>
        private object[] results;
        internal UserSingleSignOnHashCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class UserValidateCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to UserValidateCompletedEventHandler; a cancelled call still has its results
        /// field set to whatever was passed.
        /// </summary>
        private object[] results;
        internal UserValidateCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class VersionFentenoBaseCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to VersionFentenoBaseCompletedEventHandler; unlike VersionBuild, this call
        /// has a results class.
        /// </summary>
        private object[] results;
        internal VersionFentenoBaseCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

    public partial class ServerRegisterValueGetCompletedEventArgs : AsyncCompletedEventArgs {
        /// <summary>
        /// Handed as e to ServerRegisterValueGetCompletedEventHandler; it is declared after
        /// VersionFentenoBase but built the same way as every other class here.
        /// </summary>
        private object[] results;
        internal ServerRegisterValueGetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState) {
            this.results = results;
        }
    }

}
