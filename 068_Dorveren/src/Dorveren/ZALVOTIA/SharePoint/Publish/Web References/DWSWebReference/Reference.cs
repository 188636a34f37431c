// Client of SharePoint's document workspace web service (_vti_bin/DWS.asmx), in the form of a generated web-reference proxy.
namespace Dorveren.ZALVOTIA.SharePoint.Publish.DWSWebReference {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="DwsSoap", Namespace="http://schemas.microsoft.com/sharepoint/soap/dws/")]
    public partial class Dws : SoapHttpClientProtocol {

        public Dws() {
            this.Url = global::Dorveren.ZALVOTIA.SharePoint.Publish.Properties.Settings.Default.Dorveren_ZALVOTIA_SharePoint_Publish_DWSWebReference_Dws;
        }

        /// <summary>Creates the folder (a server-relative URL); the answer is a Result or an Error element as text.</summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/dws/CreateFolder", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/dws/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/dws/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public string CreateFolder(string url) {
            object[] results = this.Invoke("CreateFolder", new object[] {url});
            return ((string)(results[0]));
        }
    }
}
