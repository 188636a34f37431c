// Client of SharePoint's Versions web service (_vti_bin/Versions.asmx), in the form of a generated web-reference proxy.
namespace Dorveren.ZALVOTIA.SharePoint.Publish.VersionsReference1 {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="VersionsSoap", Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class Versions : SoapHttpClientProtocol {

        /// <summary>
        /// Starts at the Versions service address from the settings; Url has to point at the site
        /// that holds the file.
        /// </summary>
        public Versions() {
            this.Url = global::Dorveren.ZALVOTIA.SharePoint.Publish.Properties.Settings.Default.Dorveren_ZALVOTIA_SharePoint_Publish_VersionsReference1_Versions;
        }

        /// <summary>A results element with one result per version; the current one is marked "@".</summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetVersions", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        [return: XmlAnyElementAttribute()]
        public System.Xml.XmlElement GetVersions(string fileName) {
            // XmlAnyElement keeps the answer whole as a raw XmlElement. Callers walk its result
            // children themselves to find the version they need.
            object[] results = this.Invoke("GetVersions", new object[] {fileName});
            return ((System.Xml.XmlElement)(results[0]));
        }

        /// <summary>
        /// fileVersion names the one version to delete, in the form the GetVersions results give
        /// it.
        /// </summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/DeleteVersion", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        [return: XmlAnyElementAttribute()]
        public System.Xml.XmlElement DeleteVersion(string fileName, string fileVersion) {
            // Both arguments travel as text, and the answer again comes back as a raw element
            // rather than a typed object.
            object[] results = this.Invoke("DeleteVersion", new object[] {fileName, fileVersion});
            return ((System.Xml.XmlElement)(results[0]));
        }
    }
}
