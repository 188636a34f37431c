// Client of SharePoint's Lists web service (_vti_bin/Lists.asmx), in the form of a generated web-reference proxy.
namespace Dorveren.ZALVOTIA.SharePoint.Publish.ListReference {
    using System.Web.Services;
    using System.Web.Services.Protocols;
    using System.Xml.Serialization;


    [System.Diagnostics.DebuggerStepThroughAttribute()]
    [System.ComponentModel.DesignerCategoryAttribute("code")]
    [WebServiceBindingAttribute(Name="ListsSoap", Namespace="http://schemas.microsoft.com/sharepoint/soap/")]
    public partial class Lists : SoapHttpClientProtocol {

        /// <summary>
        /// Starts at the Lists service address from the settings. Url has to point at the site that
        /// holds the list, because the list name is looked up there.
        /// </summary>
        public Lists() {
            this.Url = global::Dorveren.ZALVOTIA.SharePoint.Publish.Properties.Settings.Default.Dorveren_ZALVOTIA_SharePoint_Publish_ListReference_Lists;
        }

        /// <summary>The list's schema: a List element whose attributes carry its settings.</summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/GetList", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        [return: XmlAnyElementAttribute()]
        public System.Xml.XmlElement GetList(string listName) {
            // XmlAnyElement on the return keeps the answer as a raw XmlElement. Callers read
            // settings such as versioning from its attributes themselves, not through typed
            // members.
            object[] results = this.Invoke("GetList", new object[] {listName});
            return ((System.Xml.XmlElement)(results[0]));
        }

        /// <summary>
        /// CheckOutFile, CheckInFile and UndoCheckOut each send their arguments as strings and
        /// return the service's bool. A false answer comes back as a value, not as an exception.
        /// </summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CheckOutFile", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public bool CheckOutFile(string pageUrl, string checkoutToLocal, string lastmodified) {
            // checkoutToLocal and lastmodified travel as text, so a flag or a date must already be
            // written in the form the service reads.
            object[] results = this.Invoke("CheckOutFile", new object[] {pageUrl, checkoutToLocal, lastmodified});
            return ((bool)(results[0]));
        }

        /// <summary>
        /// CheckinType is text as well; the caller passes the service's own code for the kind of
        /// check-in.
        /// </summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/CheckInFile", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public bool CheckInFile(string pageUrl, string comment, string CheckinType) {
            object[] results = this.Invoke("CheckInFile", new object[] {pageUrl, comment, CheckinType});
            return ((bool)(results[0]));
        }

        /// <summary>
        /// Ends a checkout made through CheckOutFile on the same pageUrl.
        /// </summary>
        [SoapDocumentMethodAttribute("http://schemas.microsoft.com/sharepoint/soap/UndoCheckOut", RequestNamespace="http://schemas.microsoft.com/sharepoint/soap/", ResponseNamespace="http://schemas.microsoft.com/sharepoint/soap/", Use=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle=SoapParameterStyle.Wrapped)]
        public bool UndoCheckOut(string pageUrl) {
            object[] results = this.Invoke("UndoCheckOut", new object[] {pageUrl});
            return ((bool)(results[0]));
        }
    }
}
