using System.IO;
using System.Runtime.Serialization.Json;
using System.Text;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.ReportNode;
using Torvodex.onVision.WebServices.Handlers.ReportNode;

namespace Torvodex.onVision.WebServices.Handlers.ReportTree
{
    /// <summary>
    /// Handles requests for the report tree, loading the root.
    /// </summary>
    internal class RequestHandler : RequestHandlerBase
    {
        public const string METADATAREQUEST_PARAM_NAME = "MetaDataRequest.ReportTree";
        private IMetaDataResponseWriter _responseWriter;

        /// <summary>
        /// Gets the name of the HTTP request parameter that contains the meta data request. 
        /// </summary>
        public override string RequestParameterName
        {
            get { return METADATAREQUEST_PARAM_NAME; }
        }

        /// <summary>
        /// Executes the request handler after deserialization and assignment.
        /// </summary>
        public override void Execute()
        {
            ReportNodeRequestDefinition reportNodeRequest = RequestDefinition as ReportNodeRequestDefinition;
            bool recursive = (reportNodeRequest != null) ? reportNodeRequest.Recursive : false;

            ReportTreeHandler rootHandler = new ReportTreeHandler(TORVODEXSessionVariables.Instance.LodReportTree);
            var reports = rootHandler.LoadRoot(recursive);

            _responseWriter = new ReportTreeResponseWriter(reports);
        }

        /// <summary>
        /// Deserializes the request.
        /// </summary>
        protected override RequestDefinitionBase Deserialize()
        {
            string serializedRequest = GetMetaDataRequest();
            using (MemoryStream mem = new MemoryStream(Encoding.Unicode.GetBytes(serializedRequest)))
            {
                DataContractJsonSerializer jsonSerializer = new DataContractJsonSerializer(typeof(ReportNodeRequestDefinition));
                var requestDefinition = jsonSerializer.ReadObject(mem) as ReportNodeRequestDefinition;

                return requestDefinition;
            }
        }

        public override IMetaDataResponseWriter GetResponseCreator()
        {
            return _responseWriter;
        }

        /// <summary>
        /// Gets a value indicating whether the handled request requires a connected session.
        /// </summary>
        public override bool RequiresLogon
        {
            get { return true; }
        }
    }
}
