namespace GarreDor.Web.ServiceModels {
    // Data contract of an application that IConfigurationService lists and stores. Members the client
    // does not name travel unchanged in ExtensionData from GetApplications back to AddOrReplaceApplication.
    [System.Runtime.Serialization.DataContractAttribute(Name="Application", Namespace="http://schemas.datacontract.org/2004/07/GarreDor.Web.ServiceModels")]
    public partial class Application : System.Runtime.Serialization.IExtensibleDataObject {
        
        private System.Runtime.Serialization.ExtensionDataObject extensionDataField;
        
        private GarreDor.Web.ApplicationStatusEnum statusField;
        
        public System.Runtime.Serialization.ExtensionDataObject ExtensionData {
            get { return this.extensionDataField; }
            set { this.extensionDataField = value; }
        }
        
        [System.Runtime.Serialization.DataMemberAttribute()]
        public GarreDor.Web.ApplicationStatusEnum Status {
            get { return this.statusField; }
            set { this.statusField = value; }
        }
    }
}
