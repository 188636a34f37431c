// Client of the report file upload web service (ICEFileUploader.asmx), in the form of a generated web-reference proxy.
namespace Dorveren.ZALVOTIA.SharePoint.Publish.ReportFileUploaderWS {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="ReportFileUploadServiceSoap", Namespace="http://tempuri.org/")]
    public partial class ReportFileUploadService : SoapHttpClientProtocol {

        /// <summary>
        /// The default endpoint comes from the application settings; Url can be set to another
        /// service address before the call.
        /// </summary>
        public ReportFileUploadService() {
            this.Url = global::Dorveren.ZALVOTIA.SharePoint.Publish.Properties.Settings.Default.Dorveren_ZALVOTIA_SharePoint_Publish_ReportFileUploaderWS_ReportFileUploadService;
        }

        /// <summary>
        /// The namespace is the default tempuri.org one. The server's SOAP action and body elements
        /// must use the same namespace for the call to match.
        /// </summary>
        [SoapDocumentMethodAttribute("http://tempuri.org/UploadReportFile", RequestNamespace="http://tempuri.org/", ResponseNamespace="http://tempuri.org/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public string UploadReportFile([XmlElementAttribute(DataType="base64Binary")] byte[] reportFileStream, string fileName) {
            // The whole file travels in one request as Base64 text, about four bytes for every
            // three. The answer is the service's string result.
            object[] results = this.Invoke("UploadReportFile", new object[] {reportFileStream, fileName});
            return ((string)(results[0]));
        }
    }
}
