// Client of SharePoint's Copy web service (_vti_bin/Copy.asmx), in the form of a generated web-reference proxy.
namespace Dorveren.ZALVOTIA.SharePoint.Publish.CopyReference {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="CopySoap", Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class Copy : SoapHttpClientProtocol {

        /// <summary>
        /// Each instance starts at the Copy service address held in the application settings; Url
        /// can be set afterwards to reach another site.
        /// </summary>
        public Copy() {
            this.Url = global::Dorveren.ZALVOTIA.SharePoint.Publish.Properties.Settings.Default.Dorveren_ZALVOTIA_SharePoint_Publish_CopyReference_Copy;
        }

        /// <summary>Stores the bytes at each destination URL; 0 when the call ran, the outcome per destination in Results.</summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CopyIntoItems", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public uint CopyIntoItems(string SourceUrl, string[] DestinationUrls, FieldInformation[] Fields, [XmlElementAttribute(DataType="base64Binary")] byte[] Stream, out CopyResult[] Results) {
            // Invoke sends the four inputs as one wrapped literal SOAP request and returns the
            // return value first, then the out parameters in declaration order.
            object[] results = this.Invoke("CopyIntoItems", new object[] {SourceUrl, DestinationUrls, Fields, Stream});
            // Results holds one CopyResult for each destination. A zero return only says the call
            // ran, so each result's ErrorCode still needs checking.
            Results = ((CopyResult[])(results[1]));
            return ((uint)(results[0]));
        }
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class FieldInformation {
        /// <summary>
        /// The three members are written as XML attributes of the element, not as child elements.
        /// </summary>
        [XmlAttributeAttribute()]
        public string DisplayName;
        [XmlAttributeAttribute()]
        public string InternalName;
        [XmlAttributeAttribute()]
        public string Value;
    }

    [System.SerializableAttribute()]
    [XmlTypeAttribute(Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class CopyResult {
        /// <summary>
        /// ErrorCode and ErrorMessage arrive as text, and DestinationUrl tells which of the
        /// requested destinations the result belongs to.
        /// </summary>
        [XmlAttributeAttribute()]
        public string ErrorCode;
        [XmlAttributeAttribute()]
        public string ErrorMessage;
        [XmlAttributeAttribute()]
        public string DestinationUrl;
    }
}
