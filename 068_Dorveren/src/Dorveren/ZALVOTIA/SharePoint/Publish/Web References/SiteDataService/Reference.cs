// Client of SharePoint's SiteData web service (_vti_bin/sitedata.asmx), in the form of a generated web-reference proxy.
namespace Dorveren.ZALVOTIA.SharePoint.Publish.SiteDataService {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="SiteDataSoap", Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class SiteData : SoapHttpClientProtocol {

        /// <summary>
        /// Starts at the SiteData service address from the application settings.
        /// </summary>
        public SiteData() {
            this.Url = global::Dorveren.ZALVOTIA.SharePoint.Publish.Properties.Settings.Default.Dorveren_ZALVOTIA_SharePoint_Publish_SiteDataService_SiteData;
        }

        /// <summary>The URL and the id of the site that holds Url.</summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetSiteUrl", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public uint GetSiteUrl(string Url, out string siteUrl, out string siteId) {
            // Only Url is sent. The answer holds the return code first, then siteUrl and siteId in
            // that order, which the next lines unpack by index.
            object[] results = this.Invoke("GetSiteUrl", new object[] {Url});
            siteUrl = ((string)(results[1]));
            siteId = ((string)(results[2]));
            // The uint is the service's status code. siteUrl and siteId are assigned whatever it
            // is, so check it before using them.
            return ((uint)(results[0]));
        }
    }
}
