namespace Agora.ReportDesk.Documents.Athena.EIFServices {
    using System.Diagnostics;
    using System.Xml.Serialization;
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.ComponentModel;
    using System.Runtime.CompilerServices;
    

    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "2.0.50727.42")]
    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [System.Web.Services.WebServiceBindingAttribute(Name="AlrivikSoap", Namespace="http://www.renverex.com.au/Agora.WS/Alrivik")]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(object[]))]
    [System.Xml.Serialization.XmlIncludeAttribute(typeof(csDtoRecordSetItem[]))]
    public partial class Alrivik : System.Web.Services.Protocols.SoapHttpClientProtocol {
        
        private System.Threading.SendOrPostCallback HelloWorldOperationCompleted;
        
        private System.Threading.SendOrPostCallback PingOperationCompleted;

        private System.Threading.SendOrPostCallback VersionBuildOperationCompleted;

        private System.Threading.SendOrPostCallback VersionFentenoBaseOperationCompleted;

        private System.Threading.SendOrPostCallback ResetOperationCompleted;

        private System.Threading.SendOrPostCallback SessionStartOperationCompleted;

        private System.Threading.SendOrPostCallback SessionIdGetOperationCompleted;

        private System.Threading.SendOrPostCallback SessionTerminateOperationCompleted;

        private System.Threading.SendOrPostCallback SystemAssemblyDetailsGetOperationCompleted;

        private System.Threading.SendOrPostCallback SystemSerialisationDetailsGetOperationCompleted;

        private System.Threading.SendOrPostCallback SystemEmailSettingsGetOperationCompleted;

        private System.Threading.SendOrPostCallback SystemDataLinkSettingsGetOperationCompleted;

        private System.Threading.SendOrPostCallback SystemDataLinkSettingsSetOperationCompleted;

        private System.Threading.SendOrPostCallback UserLogonOperationCompleted;

        private System.Threading.SendOrPostCallback UserSingleSignOnHashOperationCompleted;

        private System.Threading.SendOrPostCallback UserLogoffOperationCompleted;

        private System.Threading.SendOrPostCallback UserValidateOperationCompleted;

        private System.Threading.SendOrPostCallback UserPasswordChangeOperationCompleted;

        private System.Threading.SendOrPostCallback UserFindOperationCompleted;

        private System.Threading.SendOrPostCallback UserListGetOperationCompleted;

        private System.Threading.SendOrPostCallback UserRemoteSecurityFindOperationCompleted;

        private System.Threading.SendOrPostCallback UserRemoteSecurityListGetOperationCompleted;

        private System.Threading.SendOrPostCallback UserRemoteSecurityGroupFindOperationCompleted;

        private System.Threading.SendOrPostCallback UserRemoteSecurityGroupListGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ProductListGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ProductFindOperationCompleted;
        
        private System.Threading.SendOrPostCallback ProductIsValidOperationCompleted;
        
        private System.Threading.SendOrPostCallback ProductDirectoryListGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ProductDirectoryDetailsGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ProductDirectoryComparisonOperationCompleted;
        
        private System.Threading.SendOrPostCallback ProductDirectoryImageGetOperationCompleted;

        private System.Threading.SendOrPostCallback ProductDirectoryImageSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback TableListGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback TableDetailsGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback TableLookupGetOperationCompleted;

        private System.Threading.SendOrPostCallback TableLookupHiddenGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeListGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeBranchListGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeRecursiveGetOperationCompleted;

        private System.Threading.SendOrPostCallback LanguageTransKeysGetOperationCompleted;

        private System.Threading.SendOrPostCallback LanguageTransMesOperationCompleted;

        private System.Threading.SendOrPostCallback LanguageListGetOperationCompleted;

        private System.Threading.SendOrPostCallback LanguageSetOperationCompleted;

        private System.Threading.SendOrPostCallback LanguageGetOperationCompleted;

        private System.Threading.SendOrPostCallback DictionaryListGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback DinctionaryFindDescriptionOperationCompleted;
        
        private System.Threading.SendOrPostCallback DictionaryUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback DictionaryDeleteOperationCompleted;

        private System.Threading.SendOrPostCallback TreeHierarchyFindOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeHierarchyFindSiblingsOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeHierarchyFindChildrenOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeHierarchyDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeHierarchyDeleteAllOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeHierarchyAddOperationCompleted;
        
        private System.Threading.SendOrPostCallback TreeHierarchyUpdateOperationCompleted;
        
        private System.Threading.SendOrPostCallback QueryExecuteOperationCompleted;
        
        private System.Threading.SendOrPostCallback QueryExecuteBatchOperationCompleted;
        
        private System.Threading.SendOrPostCallback QueryExecuteSQLOperationCompleted;

        private System.Threading.SendOrPostCallback QueryExecuteSQLBatchOperationCompleted;

        private System.Threading.SendOrPostCallback QueryLookupSQLGroupingOperationCompleted;

        private System.Threading.SendOrPostCallback QueryPageGetOperationCompleted;

        private System.Threading.SendOrPostCallback QueryPageHandleCloseOperationCompleted;

        private System.Threading.SendOrPostCallback QueryExecuteTemplateOperationCompleted;

        private System.Threading.SendOrPostCallback QueryTemplateLoadOperationCompleted;
        
        private System.Threading.SendOrPostCallback QueryValidateOperationCompleted;
        
        private System.Threading.SendOrPostCallback QueryValidateAndCleanOperationCompleted;
        
        private System.Threading.SendOrPostCallback QueryValidateSQLOperationCompleted;

        private System.Threading.SendOrPostCallback QueryConvertQueryToSQLOperationCompleted;

        private System.Threading.SendOrPostCallback QueryConvertSQLToQueryOperationCompleted;

        private System.Threading.SendOrPostCallback QueryConvertSQLToQueryBatchOperationCompleted;
        
        private System.Threading.SendOrPostCallback StubsQueryLookupDynamicListOperationCompleted;
        
        private System.Threading.SendOrPostCallback StubsQueryLookupFixedListOperationCompleted;

        private System.Threading.SendOrPostCallback StubsQueryLookupPeriodListOperationCompleted;

        private System.Threading.SendOrPostCallback StubsQueryLookupDateListOperationCompleted;

        private System.Threading.SendOrPostCallback StubsQueryLookupHierarchyListOperationCompleted;
        
        private System.Threading.SendOrPostCallback QueryFieldDetailsGetOperationCompleted;

        private System.Threading.SendOrPostCallback QueryFieldDetailsListGetOperationCompleted;

        private System.Threading.SendOrPostCallback QueryMandatoryFiltersGetOperationCompleted;

        private System.Threading.SendOrPostCallback QuerySuperFiltersGetOperationCompleted;

        private System.Threading.SendOrPostCallback QuerySuperFieldValuesGetOperationCompleted;

        private System.Threading.SendOrPostCallback QueryConvertFilterValuesToNeutralOperationCompleted;

        private System.Threading.SendOrPostCallback QueryConvertDescriptionsToCodePathsOperationCompleted;

        private System.Threading.SendOrPostCallback QueryConvertFilterValuesToLanguageOperationCompleted;

        private System.Threading.SendOrPostCallback QueryFieldLookupGetOperationCompleted;

        private System.Threading.SendOrPostCallback QueryBufferGetOperationCompleted;

        private System.Threading.SendOrPostCallback QueryBufferSetOperationCompleted;

        private System.Threading.SendOrPostCallback QueryOutputItemAddOperationCompleted;

        private System.Threading.SendOrPostCallback QueryOutputItemsAddOperationCompleted;

        private System.Threading.SendOrPostCallback QueryFilterItemAddOperationCompleted;

        private System.Threading.SendOrPostCallback QueryFilterItemDeleteOperationCompleted;

        private System.Threading.SendOrPostCallback QueryOutputItemDeleteOperationCompleted;

        private System.Threading.SendOrPostCallback QueryOutputItemsDeleteOperationCompleted;
        
        private System.Threading.SendOrPostCallback ServerRegisterRecordSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ServerRegisterRecordGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ServerRegisterListGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ServerRegisterValueGetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ServerRegisterValueSetOperationCompleted;
        
        private System.Threading.SendOrPostCallback ServerRegisterDeleteOperationCompleted;
        
        private bool useDefaultCredentialsSetExplicitly;
        
        /// <remarks/>
        public Alrivik() {
            this.Url = global::Agora.ReportDesk.Documents.Athena.Properties.Settings.Default.Agora_ReportDesk_Documents_Athena_EIFServices_Alrivik;
            if ((this.IsLocalFileSystemWebService(this.Url) == true)) {
                this.UseDefaultCredentials = true;
                this.useDefaultCredentialsSetExplicitly = false;
            }
            else {
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }
        
        public new string Url {
            get {
                return base.Url;
            }
            set {
                if ((((this.IsLocalFileSystemWebService(base.Url) == true) 
                            && (this.useDefaultCredentialsSetExplicitly == false)) 
                            && (this.IsLocalFileSystemWebService(value) == false))) {
                    base.UseDefaultCredentials = false;
                }
                base.Url = value;
            }
        }
        
        public new bool UseDefaultCredentials {
            get {
                return base.UseDefaultCredentials;
            }
            set {
                base.UseDefaultCredentials = value;
                this.useDefaultCredentialsSetExplicitly = true;
            }
        }

        #region HelloWorldCompleted

        private HelloWorldCompletedEventHandler HelloWorldCompletedEvent;

        /// <remarks/>
        public event HelloWorldCompletedEventHandler HelloWorldCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.HelloWorldCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.HelloWorldCompletedEvent -= value;
            }
        }

        #endregion

        #region PingCompleted

        private PingCompletedEventHandler PingCompletedEvent;

        /// <remarks/>
        public event PingCompletedEventHandler PingCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.PingCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.PingCompletedEvent -= value;
            }
        }
        #endregion

        #region VersionBuildCompleted

        private VersionBuildCompletedEventHandler VersionBuildCompletedEvent;
        
        /// <remarks/>
        public event VersionBuildCompletedEventHandler VersionBuildCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.VersionBuildCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.VersionBuildCompletedEvent -= value;
            }
        }
        #endregion

        #region VersionFentenoBaseCompleted

        private VersionFentenoBaseCompletedEventHandler VersionFentenoBaseCompletedEvent;

        /// <remarks/>
        public event VersionFentenoBaseCompletedEventHandler VersionFentenoBaseCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.VersionFentenoBaseCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.VersionFentenoBaseCompletedEvent -= value;
            }
        }

        #endregion

        #region ResetCompleted

        private ResetCompletedEventHandler ResetCompletedEvent;

        /// <remarks/>
        public event ResetCompletedEventHandler ResetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ResetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ResetCompletedEvent -= value;
            }
        }
        #endregion

        #region SessionStartCompleted

        private SessionStartCompletedEventHandler SessionStartCompletedEvent;

        /// <remarks/>
        public event SessionStartCompletedEventHandler SessionStartCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.SessionStartCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.SessionStartCompletedEvent -= value;
            }
        }
        #endregion

        #region SessionIdGetCompleted

        private SessionIdGetCompletedEventHandler SessionIdGetCompletedEvent;

        /// <remarks/>
        public event SessionIdGetCompletedEventHandler SessionIdGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.SessionIdGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.SessionIdGetCompletedEvent -= value;
            }
        }
        #endregion

        #region SessionTerminateCompleted

        private SessionTerminateCompletedEventHandler SessionTerminateCompletedEvent;

        /// <remarks/>
        public event SessionTerminateCompletedEventHandler SessionTerminateCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.SessionTerminateCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.SessionTerminateCompletedEvent -= value;
            }
        }
        #endregion

        #region SystemAssemblyDetailsGetCompleted

        private SystemAssemblyDetailsGetCompletedEventHandler SystemAssemblyDetailsGetCompletedEvent;

        /// <remarks/>
        public event SystemAssemblyDetailsGetCompletedEventHandler SystemAssemblyDetailsGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.SystemAssemblyDetailsGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.SystemAssemblyDetailsGetCompletedEvent -= value;
            }
        }
        #endregion

        #region SystemSerialisationDetailsGetCompleted

        private SystemSerialisationDetailsGetCompletedEventHandler SystemSerialisationDetailsGetCompletedEvent;

        /// <remarks/>
        public event SystemSerialisationDetailsGetCompletedEventHandler SystemSerialisationDetailsGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.SystemSerialisationDetailsGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.SystemSerialisationDetailsGetCompletedEvent -= value;
            }
        }
        #endregion

        #region SystemEmailSettingsGetCompleted

        private SystemEmailSettingsGetCompletedEventHandler SystemEmailSettingsGetCompletedEvent;

        /// <remarks/>
        public event SystemEmailSettingsGetCompletedEventHandler SystemEmailSettingsGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.SystemEmailSettingsGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.SystemEmailSettingsGetCompletedEvent -= value;
            }
        }
        #endregion

        #region SystemDataLinkSettingsGetCompleted

        private SystemDataLinkSettingsGetCompletedEventHandler SystemDataLinkSettingsGetCompletedEvent;

        /// <remarks/>
        public event SystemDataLinkSettingsGetCompletedEventHandler SystemDataLinkSettingsGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.SystemDataLinkSettingsGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.SystemDataLinkSettingsGetCompletedEvent -= value;
            }
        }
        #endregion

        #region SystemDataLinkSettingsSetCompleted

        private SystemDataLinkSettingsSetCompletedEventHandler SystemDataLinkSettingsSetCompletedEvent;

        /// <remarks/>
        public event SystemDataLinkSettingsSetCompletedEventHandler SystemDataLinkSettingsSetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.SystemDataLinkSettingsSetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.SystemDataLinkSettingsSetCompletedEvent -= value;
            }
        }
        #endregion

        #region UserLogonCompleted

        private UserLogonCompletedEventHandler UserLogonCompletedEvent;

        /// <remarks/>
        public event UserLogonCompletedEventHandler UserLogonCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserLogonCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserLogonCompletedEvent -= value;
            }
        }
        #endregion

        #region UserSingleSignOnHashCompleted

        private UserSingleSignOnHashCompletedEventHandler UserSingleSignOnHashCompletedEvent;

        /// <remarks/>
        public event UserSingleSignOnHashCompletedEventHandler UserSingleSignOnHashCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserSingleSignOnHashCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserSingleSignOnHashCompletedEvent -= value;
            }
        }
        #endregion

        #region UserLogoffCompleted

        private UserLogoffCompletedEventHandler UserLogoffCompletedEvent;

        /// <remarks/>
        public event UserLogoffCompletedEventHandler UserLogoffCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserLogoffCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserLogoffCompletedEvent -= value;
            }
        }
        #endregion

        #region UserValidateCompleted

        private UserValidateCompletedEventHandler UserValidateCompletedEvent;

        /// <remarks/>
        public event UserValidateCompletedEventHandler UserValidateCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserValidateCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserValidateCompletedEvent -= value;
            }
        }
        #endregion

        #region UserPasswordChangeCompleted

        private UserPasswordChangeCompletedEventHandler UserPasswordChangeCompletedEvent;

        /// <remarks/>
        public event UserPasswordChangeCompletedEventHandler UserPasswordChangeCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserPasswordChangeCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserPasswordChangeCompletedEvent -= value;
            }
        }
        #endregion

        #region UserFindCompleted

        private UserFindCompletedEventHandler UserFindCompletedEvent;

        /// <remarks/>
        public event UserFindCompletedEventHandler UserFindCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserFindCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserFindCompletedEvent -= value;
            }
        }
        #endregion

        #region UserListGetCompleted

        private UserListGetCompletedEventHandler UserListGetCompletedEvent;

        /// <remarks/>
        public event UserListGetCompletedEventHandler UserListGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserListGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region UserRemoteSecurityFindCompleted

        private UserRemoteSecurityFindCompletedEventHandler UserRemoteSecurityFindCompletedEvent;

        /// <remarks/>
        public event UserRemoteSecurityFindCompletedEventHandler UserRemoteSecurityFindCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserRemoteSecurityFindCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserRemoteSecurityFindCompletedEvent -= value;
            }
        }
        #endregion

        #region UserRemoteSecurityListGetCompleted

        private UserRemoteSecurityListGetCompletedEventHandler UserRemoteSecurityListGetCompletedEvent;

        /// <remarks/>
        public event UserRemoteSecurityListGetCompletedEventHandler UserRemoteSecurityListGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserRemoteSecurityListGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserRemoteSecurityListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region UserRemoteSecurityGroupFindCompleted

        private UserRemoteSecurityGroupFindCompletedEventHandler UserRemoteSecurityGroupFindCompletedEvent;

        /// <remarks/>
        public event UserRemoteSecurityGroupFindCompletedEventHandler UserRemoteSecurityGroupFindCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserRemoteSecurityGroupFindCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserRemoteSecurityGroupFindCompletedEvent -= value;
            }
        }
        #endregion

        #region UserRemoteSecurityGroupListGetCompleted

        private UserRemoteSecurityGroupListGetCompletedEventHandler UserRemoteSecurityGroupListGetCompletedEvent;

        /// <remarks/>
        public event UserRemoteSecurityGroupListGetCompletedEventHandler UserRemoteSecurityGroupListGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.UserRemoteSecurityGroupListGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.UserRemoteSecurityGroupListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region ProductListGetCompleted

        private ProductListGetCompletedEventHandler ProductListGetCompletedEvent;

        /// <remarks/>
        public event ProductListGetCompletedEventHandler ProductListGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ProductListGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ProductListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region ProductFindCompleted

        private ProductFindCompletedEventHandler ProductFindCompletedEvent;
        
        /// <remarks/>
        public event ProductFindCompletedEventHandler ProductFindCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ProductFindCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ProductFindCompletedEvent -= value;
            }
        }
        #endregion

        #region ProductIsValidCompleted

        private ProductIsValidCompletedEventHandler ProductIsValidCompletedEvent;

        /// <remarks/>
        public event ProductIsValidCompletedEventHandler ProductIsValidCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ProductIsValidCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ProductIsValidCompletedEvent -= value;
            }
        }
        #endregion

        #region ProductDirectoryListGetCompleted

        private ProductDirectoryListGetCompletedEventHandler ProductDirectoryListGetCompletedEvent;

        /// <remarks/>
        public event ProductDirectoryListGetCompletedEventHandler ProductDirectoryListGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ProductDirectoryListGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ProductDirectoryListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region ProductDirectoryDetailsGetCompleted

        private ProductDirectoryDetailsGetCompletedEventHandler ProductDirectoryDetailsGetCompletedEvent;

        /// <remarks/>
        public event ProductDirectoryDetailsGetCompletedEventHandler ProductDirectoryDetailsGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ProductDirectoryDetailsGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ProductDirectoryDetailsGetCompletedEvent -= value;
            }
        }
        #endregion

        #region ProductDirectoryComparisonCompleted

        private ProductDirectoryComparisonCompletedEventHandler ProductDirectoryComparisonCompletedEvent;
        
        /// <remarks/>
        public event ProductDirectoryComparisonCompletedEventHandler ProductDirectoryComparisonCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ProductDirectoryComparisonCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ProductDirectoryComparisonCompletedEvent -= value;
            }
        }
        #endregion

        #region ProductDirectoryImageGetCompleted

        private ProductDirectoryImageGetCompletedEventHandler ProductDirectoryImageGetCompletedEvent;

        /// <remarks/>
        public event ProductDirectoryImageGetCompletedEventHandler ProductDirectoryImageGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ProductDirectoryImageGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ProductDirectoryImageGetCompletedEvent -= value;
            }
        }
        #endregion

        #region ProductDirectoryImageSetCompleted

        private ProductDirectoryImageSetCompletedEventHandler ProductDirectoryImageSetCompletedEvent;
        
        /// <remarks/>
        public event ProductDirectoryImageSetCompletedEventHandler ProductDirectoryImageSetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.ProductDirectoryImageSetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.ProductDirectoryImageSetCompletedEvent -= value;
            }
        }
        #endregion

        #region TableListGetCompleted

        private TableListGetCompletedEventHandler TableListGetCompletedEvent;

        /// <remarks/>
        public event TableListGetCompletedEventHandler TableListGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.TableListGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.TableListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region TableDetailsGetCompleted

        private TableDetailsGetCompletedEventHandler TableDetailsGetCompletedEvent;

        /// <remarks/>
        public event TableDetailsGetCompletedEventHandler TableDetailsGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.TableDetailsGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.TableDetailsGetCompletedEvent -= value;
            }
        }
        #endregion

        #region TableLookupGetCompleted

        private TableLookupGetCompletedEventHandler TableLookupGetCompletedEvent;
        
        /// <remarks/>
        public event TableLookupGetCompletedEventHandler TableLookupGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.TableLookupGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.TableLookupGetCompletedEvent -= value;
            }
        }
        #endregion

        #region TableLookupHiddenGetCompleted

        private TableLookupHiddenGetCompletedEventHandler TableLookupHiddenGetCompletedEvent;

        /// <remarks/>
        public event TableLookupHiddenGetCompletedEventHandler TableLookupHiddenGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.TableLookupHiddenGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.TableLookupHiddenGetCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeListGetCompleted

        private TreeListGetCompletedEventHandler TreeListGetCompletedEvent;

        /// <remarks/>
        public event TreeListGetCompletedEventHandler TreeListGetCompleted {
            [MethodImpl(MethodImplOptions.Synchronized)]
            add {
                this.TreeListGetCompletedEvent += value;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove {
                this.TreeListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeBranchListGetCompleted

        private TreeBranchListGetCompletedEventHandler TreeBranchListGetCompletedEvent;

        /// <remarks/>
        public event TreeBranchListGetCompletedEventHandler TreeBranchListGetCompleted {
            add {
                this.TreeBranchListGetCompletedEvent += value;
            }
            remove {
                this.TreeBranchListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeRecursiveGetCompleted

        private TreeRecursiveGetCompletedEventHandler TreeRecursiveGetCompletedEvent;

        /// <remarks/>
        public event TreeRecursiveGetCompletedEventHandler TreeRecursiveGetCompleted {
            add {
                this.TreeRecursiveGetCompletedEvent += value;
            }
            remove {
                this.TreeRecursiveGetCompletedEvent -= value;
            }
        }
        #endregion

        #region LanguageTransKeysGetCompleted

        private LanguageTransKeysGetCompletedEventHandler LanguageTransKeysGetCompletedEvent;

        /// <remarks/>
        public event LanguageTransKeysGetCompletedEventHandler LanguageTransKeysGetCompleted {
            add {
                this.LanguageTransKeysGetCompletedEvent += value;
            }
            remove {
                this.LanguageTransKeysGetCompletedEvent -= value;
            }
        }
        #endregion

        #region LanguageTransMesCompleted

        private LanguageTransMesCompletedEventHandler LanguageTransMesCompletedEvent;

        /// <remarks/>
        public event LanguageTransMesCompletedEventHandler LanguageTransMesCompleted {
            add {
                this.LanguageTransMesCompletedEvent += value;
            }
            remove {
                this.LanguageTransMesCompletedEvent -= value;
            }
        }
        #endregion

        #region LanguageListGetCompleted

        private LanguageListGetCompletedEventHandler LanguageListGetCompletedEvent;

        /// <remarks/>
        public event LanguageListGetCompletedEventHandler LanguageListGetCompleted {
            add {
                this.LanguageListGetCompletedEvent += value;
            }
            remove {
                this.LanguageListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region LanguageSetCompleted

        private LanguageSetCompletedEventHandler LanguageSetCompletedEvent;

        /// <remarks/>
        public event LanguageSetCompletedEventHandler LanguageSetCompleted {
            add {
                this.LanguageSetCompletedEvent += value;
            }
            remove {
                this.LanguageSetCompletedEvent -= value;
            }
        }
        #endregion

        #region LanguageGetCompleted

        private LanguageGetCompletedEventHandler LanguageGetCompletedEvent;

        /// <remarks/>
        public event LanguageGetCompletedEventHandler LanguageGetCompleted {
            add {
                this.LanguageGetCompletedEvent += value;
            }
            remove {
                this.LanguageGetCompletedEvent -= value;
            }
        }
        #endregion

        #region DictionaryListGetCompleted

        private DictionaryListGetCompletedEventHandler DictionaryListGetCompletedEvent;
        
        /// <remarks/>
        public event DictionaryListGetCompletedEventHandler DictionaryListGetCompleted {
            add {
                this.DictionaryListGetCompletedEvent += value;
            }
            remove {
                this.DictionaryListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region DinctionaryFindDescriptionCompleted

        private DinctionaryFindDescriptionCompletedEventHandler DinctionaryFindDescriptionCompletedEvent;
        
        /// <remarks/>
        public event DinctionaryFindDescriptionCompletedEventHandler DinctionaryFindDescriptionCompleted {
            add {
                this.DinctionaryFindDescriptionCompletedEvent += value;
            }
            remove {
                this.DinctionaryFindDescriptionCompletedEvent -= value;
            }
        }
        #endregion

        #region DictionaryUpdateCompleted

        private DictionaryUpdateCompletedEventHandler DictionaryUpdateCompletedEvent;

        /// <remarks/>
        public event DictionaryUpdateCompletedEventHandler DictionaryUpdateCompleted {
            add {
                this.DictionaryUpdateCompletedEvent += value;
            }
            remove {
                this.DictionaryUpdateCompletedEvent -= value;
            }
        }
        #endregion

        #region DictionaryDeleteCompleted

        private DictionaryDeleteCompletedEventHandler DictionaryDeleteCompletedEvent;
        
        /// <remarks/>
        public event DictionaryDeleteCompletedEventHandler DictionaryDeleteCompleted {
            add {
                this.DictionaryDeleteCompletedEvent += value;
            }
            remove {
                this.DictionaryDeleteCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeHierarchyFindCompleted

        private TreeHierarchyFindCompletedEventHandler TreeHierarchyFindCompletedEvent;

        /// <remarks/>
        public event TreeHierarchyFindCompletedEventHandler TreeHierarchyFindCompleted {
            add {
                this.TreeHierarchyFindCompletedEvent += value;
            }
            remove {
                this.TreeHierarchyFindCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeHierarchyFindSiblingsCompleted

        private TreeHierarchyFindSiblingsCompletedEventHandler TreeHierarchyFindSiblingsCompletedEvent;
        
        /// <remarks/>
        public event TreeHierarchyFindSiblingsCompletedEventHandler TreeHierarchyFindSiblingsCompleted {
            add {
                this.TreeHierarchyFindSiblingsCompletedEvent += value;
            }
            remove {
                this.TreeHierarchyFindSiblingsCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeHierarchyFindChildrenCompleted

        private TreeHierarchyFindChildrenCompletedEventHandler TreeHierarchyFindChildrenCompletedEvent;
        
        /// <remarks/>
        public event TreeHierarchyFindChildrenCompletedEventHandler TreeHierarchyFindChildrenCompleted {
            add {
                this.TreeHierarchyFindChildrenCompletedEvent += value;
            }
            remove {
                this.TreeHierarchyFindChildrenCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeHierarchyDeleteCompleted

        private TreeHierarchyDeleteCompletedEventHandler TreeHierarchyDeleteCompletedEvent;

        /// <remarks/>
        public event TreeHierarchyDeleteCompletedEventHandler TreeHierarchyDeleteCompleted {
            add {
                this.TreeHierarchyDeleteCompletedEvent += value;
            }
            remove {
                this.TreeHierarchyDeleteCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeHierarchyDeleteAllCompleted

        private TreeHierarchyDeleteAllCompletedEventHandler TreeHierarchyDeleteAllCompletedEvent;
        
        /// <remarks/>
        public event TreeHierarchyDeleteAllCompletedEventHandler TreeHierarchyDeleteAllCompleted {
            add {
                this.TreeHierarchyDeleteAllCompletedEvent += value;
            }
            remove {
                this.TreeHierarchyDeleteAllCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeHierarchyAddCompleted

        private TreeHierarchyAddCompletedEventHandler TreeHierarchyAddCompletedEvent;

        /// <remarks/>
        public event TreeHierarchyAddCompletedEventHandler TreeHierarchyAddCompleted {
            add {
                this.TreeHierarchyAddCompletedEvent += value;
            }
            remove {
                this.TreeHierarchyAddCompletedEvent -= value;
            }
        }
        #endregion

        #region TreeHierarchyUpdateCompleted

        private TreeHierarchyUpdateCompletedEventHandler TreeHierarchyUpdateCompletedEvent;
        
        /// <remarks/>
        public event TreeHierarchyUpdateCompletedEventHandler TreeHierarchyUpdateCompleted {
            add {
                this.TreeHierarchyUpdateCompletedEvent += value;
            }
            remove {
                this.TreeHierarchyUpdateCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryExecuteCompleted

        private QueryExecuteCompletedEventHandler QueryExecuteCompletedEvent;
        
        /// <remarks/>
        public event QueryExecuteCompletedEventHandler QueryExecuteCompleted {
            add {
                this.QueryExecuteCompletedEvent += value;
            }
            remove {
                this.QueryExecuteCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryExecuteBatchCompleted

        private QueryExecuteBatchCompletedEventHandler QueryExecuteBatchCompletedEvent;
        
        /// <remarks/>
        public event QueryExecuteBatchCompletedEventHandler QueryExecuteBatchCompleted {
            add {
                this.QueryExecuteBatchCompletedEvent += value;
            }
            remove {
                this.QueryExecuteBatchCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryExecuteSQLCompleted

        private QueryExecuteSQLCompletedEventHandler QueryExecuteSQLCompletedEvent;
        
        /// <remarks/>
        public event QueryExecuteSQLCompletedEventHandler QueryExecuteSQLCompleted {
            add {
                this.QueryExecuteSQLCompletedEvent += value;
            }
            remove {
                this.QueryExecuteSQLCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryExecuteSQLBatchCompleted

        private QueryExecuteSQLBatchCompletedEventHandler QueryExecuteSQLBatchCompletedEvent;
        
        /// <remarks/>
        public event QueryExecuteSQLBatchCompletedEventHandler QueryExecuteSQLBatchCompleted {
            add {
                this.QueryExecuteSQLBatchCompletedEvent += value;
            }
            remove {
                this.QueryExecuteSQLBatchCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryLookupSQLGroupingCompleted

        private QueryLookupSQLGroupingCompletedEventHandler QueryLookupSQLGroupingCompletedEvent;

        /// <remarks/>
        public event QueryLookupSQLGroupingCompletedEventHandler QueryLookupSQLGroupingCompleted {
            add {
                this.QueryLookupSQLGroupingCompletedEvent += value;
            }
            remove {
                this.QueryLookupSQLGroupingCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryPageGetCompleted

        private QueryPageGetCompletedEventHandler QueryPageGetCompletedEvent;

        /// <remarks/>
        public event QueryPageGetCompletedEventHandler QueryPageGetCompleted {
            add {
                this.QueryPageGetCompletedEvent += value;
            }
            remove {
                this.QueryPageGetCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryPageHandleCloseCompleted

        private QueryPageHandleCloseCompletedEventHandler QueryPageHandleCloseCompletedEvent;

        /// <remarks/>
        public event QueryPageHandleCloseCompletedEventHandler QueryPageHandleCloseCompleted {
            add {
                this.QueryPageHandleCloseCompletedEvent += value;
            }
            remove {
                this.QueryPageHandleCloseCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryExecuteTemplateCompleted

        private QueryExecuteTemplateCompletedEventHandler QueryExecuteTemplateCompletedEvent;
        
        /// <remarks/>
        public event QueryExecuteTemplateCompletedEventHandler QueryExecuteTemplateCompleted {
            add {
                this.QueryExecuteTemplateCompletedEvent += value;
            }
            remove {
                this.QueryExecuteTemplateCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryTemplateLoadCompleted

        private QueryTemplateLoadCompletedEventHandler QueryTemplateLoadCompletedEvent;
        
        /// <remarks/>
        public event QueryTemplateLoadCompletedEventHandler QueryTemplateLoadCompleted {
            add {
                this.QueryTemplateLoadCompletedEvent += value;
            }
            remove {
                this.QueryTemplateLoadCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryValidateCompleted

        private QueryValidateCompletedEventHandler QueryValidateCompletedEvent;
        
        /// <remarks/>
        public event QueryValidateCompletedEventHandler QueryValidateCompleted {
            add {
                this.QueryValidateCompletedEvent += value;
            }
            remove {
                this.QueryValidateCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryValidateAndCleanCompleted

        private QueryValidateAndCleanCompletedEventHandler QueryValidateAndCleanCompletedEvent;
        
        /// <remarks/>
        public event QueryValidateAndCleanCompletedEventHandler QueryValidateAndCleanCompleted {
            add {
                this.QueryValidateAndCleanCompletedEvent += value;
            }
            remove {
                this.QueryValidateAndCleanCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryValidateSQLCompleted

        private QueryValidateSQLCompletedEventHandler QueryValidateSQLCompletedEvent;
        
        /// <remarks/>
        public event QueryValidateSQLCompletedEventHandler QueryValidateSQLCompleted {
            add {
                this.QueryValidateSQLCompletedEvent += value;
            }
            remove {
                this.QueryValidateSQLCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryConvertQueryToSQLCompleted

        private QueryConvertQueryToSQLCompletedEventHandler QueryConvertQueryToSQLCompletedEvent;
        
        /// <remarks/>
        public event QueryConvertQueryToSQLCompletedEventHandler QueryConvertQueryToSQLCompleted {
            add {
                this.QueryConvertQueryToSQLCompletedEvent += value;
            }
            remove {
                this.QueryConvertQueryToSQLCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryConvertSQLToQueryCompleted

        private QueryConvertSQLToQueryCompletedEventHandler QueryConvertSQLToQueryCompletedEvent;
        
        /// <remarks/>
        public event QueryConvertSQLToQueryCompletedEventHandler QueryConvertSQLToQueryCompleted {
            add {
                this.QueryConvertSQLToQueryCompletedEvent += value;
            }
            remove {
                this.QueryConvertSQLToQueryCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryConvertSQLToQueryBatchCompleted

        private QueryConvertSQLToQueryBatchCompletedEventHandler QueryConvertSQLToQueryBatchCompletedEvent;

        /// <remarks/>
        public event QueryConvertSQLToQueryBatchCompletedEventHandler QueryConvertSQLToQueryBatchCompleted {
            add {
                this.QueryConvertSQLToQueryBatchCompletedEvent += value;
            }
            remove {
                this.QueryConvertSQLToQueryBatchCompletedEvent -= value;
            }
        }
        #endregion

        #region StubsQueryLookupDynamicListCompleted

        private StubsQueryLookupDynamicListCompletedEventHandler StubsQueryLookupDynamicListCompletedEvent;
        
        /// <remarks/>
        public event StubsQueryLookupDynamicListCompletedEventHandler StubsQueryLookupDynamicListCompleted {
            add {
                this.StubsQueryLookupDynamicListCompletedEvent += value;
            }
            remove {
                this.StubsQueryLookupDynamicListCompletedEvent -= value;
            }
        }
        #endregion

        #region StubsQueryLookupFixedListCompleted

        private StubsQueryLookupFixedListCompletedEventHandler StubsQueryLookupFixedListCompletedEvent;
        
        /// <remarks/>
        public event StubsQueryLookupFixedListCompletedEventHandler StubsQueryLookupFixedListCompleted {
            add {
                this.StubsQueryLookupFixedListCompletedEvent += value;
            }
            remove {
                this.StubsQueryLookupFixedListCompletedEvent -= value;
            }
        }
        #endregion

        #region StubsQueryLookupPeriodListCompleted

        private StubsQueryLookupPeriodListCompletedEventHandler StubsQueryLookupPeriodListCompletedEvent;

        /// <remarks/>
        public event StubsQueryLookupPeriodListCompletedEventHandler StubsQueryLookupPeriodListCompleted {
            add {
                this.StubsQueryLookupPeriodListCompletedEvent += value;
            }
            remove {
                this.StubsQueryLookupPeriodListCompletedEvent -= value;
            }
        }
        #endregion

        #region StubsQueryLookupDateListCompleted

        private StubsQueryLookupDateListCompletedEventHandler StubsQueryLookupDateListCompletedEvent;

        /// <remarks/>
        public event StubsQueryLookupDateListCompletedEventHandler StubsQueryLookupDateListCompleted {
            add {
                this.StubsQueryLookupDateListCompletedEvent += value;
            }
            remove {
                this.StubsQueryLookupDateListCompletedEvent -= value;
            }
        }
        #endregion

        #region StubsQueryLookupHierarchyListCompleted

        private StubsQueryLookupHierarchyListCompletedEventHandler StubsQueryLookupHierarchyListCompletedEvent;

        /// <remarks/>
        public event StubsQueryLookupHierarchyListCompletedEventHandler StubsQueryLookupHierarchyListCompleted {
            add {
                this.StubsQueryLookupHierarchyListCompletedEvent += value;
            }
            remove {
                this.StubsQueryLookupHierarchyListCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryFieldDetailsGetCompleted

        private QueryFieldDetailsGetCompletedEventHandler QueryFieldDetailsGetCompletedEvent;
        
        /// <remarks/>
        public event QueryFieldDetailsGetCompletedEventHandler QueryFieldDetailsGetCompleted {
            add {
                this.QueryFieldDetailsGetCompletedEvent += value;
            }
            remove {
                this.QueryFieldDetailsGetCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryFieldDetailsListGetCompleted

        private QueryFieldDetailsListGetCompletedEventHandler QueryFieldDetailsListGetCompletedEvent;

        /// <remarks/>
        public event QueryFieldDetailsListGetCompletedEventHandler QueryFieldDetailsListGetCompleted {
            add {
                this.QueryFieldDetailsListGetCompletedEvent += value;
            }
            remove {
                this.QueryFieldDetailsListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryMandatoryFiltersGetCompleted

        private QueryMandatoryFiltersGetCompletedEventHandler QueryMandatoryFiltersGetCompletedEvent;

        /// <remarks/>
        public event QueryMandatoryFiltersGetCompletedEventHandler QueryMandatoryFiltersGetCompleted {
            add {
                this.QueryMandatoryFiltersGetCompletedEvent += value;
            }
            remove {
                this.QueryMandatoryFiltersGetCompletedEvent -= value;
            }
        }
        #endregion

        #region QuerySuperFiltersGetCompleted

        private QuerySuperFiltersGetCompletedEventHandler QuerySuperFiltersGetCompletedEvent;

        /// <remarks/>
        public event QuerySuperFiltersGetCompletedEventHandler QuerySuperFiltersGetCompleted {
            add {
                this.QuerySuperFiltersGetCompletedEvent += value;
            }
            remove {
                this.QuerySuperFiltersGetCompletedEvent -= value;
            }
        }
        #endregion

        #region QuerySuperFieldValuesGetCompleted

        private QuerySuperFieldValuesGetCompletedEventHandler QuerySuperFieldValuesGetCompletedEvent;

        /// <remarks/>
        public event QuerySuperFieldValuesGetCompletedEventHandler QuerySuperFieldValuesGetCompleted {
            add {
                this.QuerySuperFieldValuesGetCompletedEvent += value;
            }
            remove {
                this.QuerySuperFieldValuesGetCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryConvertFilterValuesToNeutralCompleted

        private QueryConvertFilterValuesToNeutralCompletedEventHandler QueryConvertFilterValuesToNeutralCompletedEvent;
        
        /// <remarks/>
        public event QueryConvertFilterValuesToNeutralCompletedEventHandler QueryConvertFilterValuesToNeutralCompleted {
            add {
                this.QueryConvertFilterValuesToNeutralCompletedEvent += value;
            }
            remove {
                this.QueryConvertFilterValuesToNeutralCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryConvertDescriptionsToCodePathsCompleted

        private QueryConvertDescriptionsToCodePathsCompletedEventHandler QueryConvertDescriptionsToCodePathsCompletedEvent;
        
        /// <remarks/>
        public event QueryConvertDescriptionsToCodePathsCompletedEventHandler QueryConvertDescriptionsToCodePathsCompleted {
            add {
                this.QueryConvertDescriptionsToCodePathsCompletedEvent += value;
            }
            remove {
                this.QueryConvertDescriptionsToCodePathsCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryConvertFilterValuesToLanguageCompleted

        private QueryConvertFilterValuesToLanguageCompletedEventHandler QueryConvertFilterValuesToLanguageCompletedEvent;
        
        /// <remarks/>
        public event QueryConvertFilterValuesToLanguageCompletedEventHandler QueryConvertFilterValuesToLanguageCompleted {
            add {
                this.QueryConvertFilterValuesToLanguageCompletedEvent += value;
            }
            remove {
                this.QueryConvertFilterValuesToLanguageCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryFieldLookupGetCompleted

        private QueryFieldLookupGetCompletedEventHandler QueryFieldLookupGetCompletedEvent;

        /// <remarks/>
        public event QueryFieldLookupGetCompletedEventHandler QueryFieldLookupGetCompleted {
            add {
                this.QueryFieldLookupGetCompletedEvent += value;
            }
            remove {
                this.QueryFieldLookupGetCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryBufferGetCompleted

        private QueryBufferGetCompletedEventHandler QueryBufferGetCompletedEvent;

        /// <remarks/>
        public event QueryBufferGetCompletedEventHandler QueryBufferGetCompleted {
            add {
                this.QueryBufferGetCompletedEvent += value;
            }
            remove {
                this.QueryBufferGetCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryBufferSetCompleted

        private QueryBufferSetCompletedEventHandler QueryBufferSetCompletedEvent;

        /// <remarks/>
        public event QueryBufferSetCompletedEventHandler QueryBufferSetCompleted {
            add {
                this.QueryBufferSetCompletedEvent += value;
            }
            remove {
                this.QueryBufferSetCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryOutputItemAddCompleted

        private QueryOutputItemAddCompletedEventHandler QueryOutputItemAddCompletedEvent;

        /// <remarks/>
        public event QueryOutputItemAddCompletedEventHandler QueryOutputItemAddCompleted {
            add {
                this.QueryOutputItemAddCompletedEvent += value;
            }
            remove {
                this.QueryOutputItemAddCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryOutputItemsAddCompleted

        private QueryOutputItemsAddCompletedEventHandler QueryOutputItemsAddCompletedEvent;

        /// <remarks/>
        public event QueryOutputItemsAddCompletedEventHandler QueryOutputItemsAddCompleted {
            add {
                this.QueryOutputItemsAddCompletedEvent += value;
            }
            remove {
                this.QueryOutputItemsAddCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryFilterItemAddCompleted

        private QueryFilterItemAddCompletedEventHandler QueryFilterItemAddCompletedEvent;

        /// <remarks/>
        public event QueryFilterItemAddCompletedEventHandler QueryFilterItemAddCompleted {
            add {
                this.QueryFilterItemAddCompletedEvent += value;
            }
            remove {
                this.QueryFilterItemAddCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryFilterItemDeleteCompleted

        private QueryFilterItemDeleteCompletedEventHandler QueryFilterItemDeleteCompletedEvent;

        /// <remarks/>
        public event QueryFilterItemDeleteCompletedEventHandler QueryFilterItemDeleteCompleted {
            add {
                this.QueryFilterItemDeleteCompletedEvent += value;
            }
            remove {
                this.QueryFilterItemDeleteCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryOutputItemDeleteCompleted

        private QueryOutputItemDeleteCompletedEventHandler QueryOutputItemDeleteCompletedEvent;

        /// <remarks/>
        public event QueryOutputItemDeleteCompletedEventHandler QueryOutputItemDeleteCompleted {
            add {
                this.QueryOutputItemDeleteCompletedEvent += value;
            }
            remove {
                this.QueryOutputItemDeleteCompletedEvent -= value;
            }
        }
        #endregion

        #region QueryOutputItemsDeleteCompleted

        private QueryOutputItemsDeleteCompletedEventHandler QueryOutputItemsDeleteCompletedEvent;

        /// <remarks/>
        public event QueryOutputItemsDeleteCompletedEventHandler QueryOutputItemsDeleteCompleted {
            add {
                this.QueryOutputItemsDeleteCompletedEvent += value;
            }
            remove {
                this.QueryOutputItemsDeleteCompletedEvent -= value;
            }
        }
        #endregion

        #region ServerRegisterRecordSetCompleted

        private ServerRegisterRecordSetCompletedEventHandler ServerRegisterRecordSetCompletedEvent;
        
        /// <remarks/>
        public event ServerRegisterRecordSetCompletedEventHandler ServerRegisterRecordSetCompleted {
            add {
                this.ServerRegisterRecordSetCompletedEvent += value;
            }
            remove {
                this.ServerRegisterRecordSetCompletedEvent -= value;
            }
        }
        #endregion

        #region ServerRegisterRecordGetCompleted

        private ServerRegisterRecordGetCompletedEventHandler ServerRegisterRecordGetCompletedEvent;
        
        /// <remarks/>
        public event ServerRegisterRecordGetCompletedEventHandler ServerRegisterRecordGetCompleted {
            add {
                this.ServerRegisterRecordGetCompletedEvent += value;
            }
            remove {
                this.ServerRegisterRecordGetCompletedEvent -= value;
            }
        }
        #endregion

        #region ServerRegisterListGetCompleted

        private ServerRegisterListGetCompletedEventHandler ServerRegisterListGetCompletedEvent;
        
        /// <remarks/>
        public event ServerRegisterListGetCompletedEventHandler ServerRegisterListGetCompleted {
            add {
                this.ServerRegisterListGetCompletedEvent += value;
            }
            remove {
                this.ServerRegisterListGetCompletedEvent -= value;
            }
        }
        #endregion

        #region ServerRegisterValueGetCompleted

        private ServerRegisterValueGetCompletedEventHandler ServerRegisterValueGetCompletedEvent;

        /// <remarks/>
        public event ServerRegisterValueGetCompletedEventHandler ServerRegisterValueGetCompleted {
            add {
                this.ServerRegisterValueGetCompletedEvent += value;
            }
            remove {
                this.ServerRegisterValueGetCompletedEvent -= value;
            }
        }
        #endregion

        #region ServerRegisterValueSetCompleted

        private ServerRegisterValueSetCompletedEventHandler ServerRegisterValueSetCompletedEvent;

        /// <remarks/>
        public event ServerRegisterValueSetCompletedEventHandler ServerRegisterValueSetCompleted {
            add {
                this.ServerRegisterValueSetCompletedEvent += value;
            }
            remove {
                this.ServerRegisterValueSetCompletedEvent -= value;
            }
        }
        #endregion

        #region ServerRegisterDeleteCompleted

        private ServerRegisterDeleteCompletedEventHandler ServerRegisterDeleteCompletedEvent;
        
        /// <remarks/>
        public event ServerRegisterDeleteCompletedEventHandler ServerRegisterDeleteCompleted {
            add {
                this.ServerRegisterDeleteCompletedEvent += value;
            }
            remove {
                this.ServerRegisterDeleteCompletedEvent -= value;
            }
        }
        #endregion
    }
}
