/*
 * Handles the MetaDataRequest.ReportNode request for logged-on users: the JSON request is
 * deserialized into a report node definition, Execute loads the report with that id from the
 * session's report tree, and the response writer wraps it as a one-item report tree.
 */
using System.Collections.Generic;
using System.Web.Script.Serialization;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.CosObjectModel;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.ReportNode;
using Torvodex.onVision.WebServices.Handlers.ReportTree;
using Torvodex.onVision.WebServices.Services;

namespace Torvodex.onVision.WebServices.Handlers.ReportNode
{
    internal class RequestHandler : RequestHandlerBase
    {
        public const string METADATAREQUEST_PARAM_NAME = "MetaDataRequest.ReportNode";

        private IMetaDataResponseWriter _responseWriter;

        public override string RequestParameterName 
        {
            get { return METADATAREQUEST_PARAM_NAME; }
        }

        protected override RequestDefinitionBase Deserialize()
        {
            var serializer = new JavaScriptSerializer();
            var reuquestJson = GetMetaDataRequest();
            return serializer.Deserialize<ReportNodeRequestDefinition>(reuquestJson);
        }

        public override void Execute()
        {
            var typedRequest = RequestDefinition as ReportNodeRequestDefinition;
            // Null or invalid requests skip loading, so _responseWriter stays null and
            // GetResponseCreator returns null.
            if(typedRequest != null && typedRequest.IsValid)
            {
                var handler = new ReportTreeHandler(TORVODEXSessionVariables.Instance.LodReportTree);
                var report = handler.Load(typedRequest.ReportId);
                // The single report is put in a one-element list, the form the tree writer takes.
                _responseWriter = new ReportTree.ReportTreeResponseWriter(new List<SimpleReport>(){report});
            }
        }

        public override IMetaDataResponseWriter GetResponseCreator()
        {
            return _responseWriter;
        }

        public override bool RequiresLogon
        {
            get { return true; }
        }
    }
}
