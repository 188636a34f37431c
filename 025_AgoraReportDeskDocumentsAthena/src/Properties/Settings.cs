namespace Agora.ReportDesk.Documents.Athena.Properties {

    /// <summary>
    /// The part's settings: the address of the Alrivik web service (Agora.WS) that the EIFServices
    /// proxy starts with; the server configuration panel sets the address it tests.
    /// </summary>
    internal sealed partial class Settings : global::System.Configuration.ApplicationSettingsBase {

        private static Settings defaultInstance = ((Settings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new Settings())));

        public static Settings Default {
            get {
                return defaultInstance;
            }
        }

        [global::System.Configuration.ApplicationScopedSettingAttribute()]
        [global::System.Configuration.SpecialSettingAttribute(global::System.Configuration.SpecialSetting.WebServiceUrl)]
        [global::System.Configuration.DefaultSettingValueAttribute("http://localhost/Agora.WS/Alrivik.asmx")]
        public string Agora_ReportDesk_Documents_Athena_EIFServices_Alrivik {
            get {
                return ((string)(this["Agora_ReportDesk_Documents_Athena_EIFServices_Alrivik"]));
            }
        }
    }
}
