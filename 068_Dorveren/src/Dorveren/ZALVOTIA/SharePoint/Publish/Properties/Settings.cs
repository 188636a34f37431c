/*
 * Holds application-scoped web service endpoint URLs behind one shared Settings instance. Each
 * property looks its value up by key through the ApplicationSettingsBase indexer, and the
 * DefaultSettingValueAttribute value is used when configuration supplies none. The properties are
 * get-only, since application-scoped settings can't be written at run time. PublishHelper assigns
 * Url on every proxy it creates, so a change here does not redirect its calls.
 */
namespace Dorveren.ZALVOTIA.SharePoint.Publish.Properties {
    
    
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")]
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {
        
        /// <summary>
        /// Synchronized wraps the instance so all threads share one thread-safe settings object,
        /// built once when the type is initialized.
        /// </summary>
        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));
        
        /// <summary>
        /// Every read returns the same wrapped instance, so values loaded once are seen by all
        /// callers.
        /// </summary>
        public static Settings Default {
            get {
                return defaultInstance;
            }
        }
        
        /// <summary>
        /// The WebServiceUrl special setting marks the value as a service address, and the default
        /// is used only until configuration overrides it.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Copy.asmx")]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        public string Dorveren_ZALVOTIA_SharePoint_Publish_CopyReference_Copy {
            get {
                // The indexer key must match the property name exactly for the lookup to find the
                // setting, and the indexer returns object, so the cast to string is needed.
                return ((string)(this["Dorveren_ZALVOTIA_SharePoint_Publish_CopyReference_Copy"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost:49976/ICEFileUploader.asmx")]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        public string Dorveren_ZALVOTIA_SharePoint_Publish_ReportFileUploaderWS_ReportFileUploadService {
            get {
                return ((string)(this["Dorveren_ZALVOTIA_SharePoint_Publish_ReportFileUploaderWS_ReportFileUploadService"]));
            }
        }
        
        /// <summary>
        /// Both Lists entries share one default endpoint but use different keys, so overriding one
        /// in configuration leaves the other unchanged.
        /// </summary>
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://sharepoint-host.example/_vti_bin/Lists.asmx")]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        public string Dorveren_ZALVOTIA_SharePoint_Publish_ListWebReference1_Lists {
            get {
                return ((string)(this["Dorveren_ZALVOTIA_SharePoint_Publish_ListWebReference1_Lists"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://sharepoint-host.example/_vti_bin/Lists.asmx")]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        public string Dorveren_ZALVOTIA_SharePoint_Publish_ListReference_Lists {
            // This key is the one tied to the ListReference proxy namespace that PublishHelper
            // actually constructs.
            get {
                return ((string)(this["Dorveren_ZALVOTIA_SharePoint_Publish_ListReference_Lists"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/sitedata.asmx")]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        public string Dorveren_ZALVOTIA_SharePoint_Publish_SiteDataService_SiteData {
            get {
                // The SiteData endpoint is the one ParseSiteUrl depends on, but ParseSiteUrl
                // builds its own URL from the parsed service root rather than reading this value.
                return ((string)(this["Dorveren_ZALVOTIA_SharePoint_Publish_SiteDataService_SiteData"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/Versions.asmx")]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        public string Dorveren_ZALVOTIA_SharePoint_Publish_VersionsReference1_Versions {
            // The Versions default covers both version lookup and version deletion, which use the
            // same proxy type.
            get {
                return ((string)(this["Dorveren_ZALVOTIA_SharePoint_Publish_VersionsReference1_Versions"]));
            }
        }
        
        [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost/_vti_bin/DWS.asmx")]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        public string Dorveren_ZALVOTIA_SharePoint_Publish_DWSWebReference_Dws {
            get {
                // PublishHelper.CreateFolder sets the Dws endpoint from the parsed site root, so
                // this value is only a fallback.
                return ((string)(this["Dorveren_ZALVOTIA_SharePoint_Publish_DWSWebReference_Dws"]));
            }
        }
    }
}
