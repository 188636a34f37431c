/*
 * SOAP client for the BIRT file server. Each method calls Invoke with the operation name and an
 * argument array, then casts element 0 of the returned array, which holds the operation's return
 * value. The constructor sets a default Url, and callers may replace it before the first call. The
 * operations cover availability and access checks, folder creation and removal, and file upload.
 */
using System.Web.Services;
using System.Web.Services.Protocols;

namespace Agora.ReportDesk.Documents.Birt.BirtFileServer
{
    /// <summary>
    /// Client proxy of the BIRT file server web service (BirtFileServer.asmx), which keeps the report
    /// designs that the BIRT web viewer runs, in one folder per published report.
    /// </summary>
    [WebServiceBinding(Name = "BirtFileServerSoap", Namespace = BirtFileServer.ServiceNamespace)]
    public class BirtFileServer : SoapHttpClientProtocol
    {
        /// <summary>
        /// This value is used both in the binding and in every operation's SOAP action
        /// ("namespace/Operation"), so it must match the service.
        /// </summary>
        public const string ServiceNamespace = "http://www.vendor.example/Agora.Birt.WS/BirtFileServer";

        public BirtFileServer()
        {
            Url = "http://report-host.example/Agora.Birt.WS/BirtFileServer.asmx";
        }

        [SoapDocumentMethod(ServiceNamespace + "/IsEnabled", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        public bool IsEnabled()
        {
            // The cast throws if the response carries no bool.
            return (bool)Invoke("IsEnabled", new object[0])[0];
        }

        [SoapDocumentMethod(ServiceNamespace + "/HasAccess", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        public bool HasAccess()
        {
            return (bool)Invoke("HasAccess", new object[0])[0];
        }

        [SoapDocumentMethod(ServiceNamespace + "/AccessErrorMessage", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        public string AccessErrorMessage()
        {
            return (string)Invoke("AccessErrorMessage", new object[0])[0];
        }

        [SoapDocumentMethod(ServiceNamespace + "/AddFolder", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        public bool AddFolder(string folder)
        {
            return (bool)Invoke("AddFolder", new object[] { folder })[0];
        }

        [SoapDocumentMethod(ServiceNamespace + "/RemoveFolder", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        public bool RemoveFolder(string folder)
        {
            return (bool)Invoke("RemoveFolder", new object[] { folder })[0];
        }

        /// <summary>
        /// Invoke maps the array onto this method's parameters by position, so the order key, data,
        /// path must match the signature.
        /// </summary>
        [SoapDocumentMethod(ServiceNamespace + "/AddFile", RequestNamespace = ServiceNamespace, ResponseNamespace = ServiceNamespace)]
        public bool AddFile(byte[] key, byte[] data, string path)
        {
            return (bool)Invoke("AddFile", new object[] { key, data, path })[0];
        }
    }
}
