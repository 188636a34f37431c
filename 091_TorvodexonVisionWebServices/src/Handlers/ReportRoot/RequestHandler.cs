/*
 * Answers a report-root request with a one-element list. Execute wraps the session's LodReportTree
 * in a ReportTreeHandler, and its LoadRootNode loads the tree's root on first use. The root comes
 * back as a SimpleReport with id, name and type, with no children added, and a
 * ReportTreeResponseWriter writes it under MetaDataResponse.ReportTree.
 */
using System.Collections.Generic;
using System.Web.Script.Serialization;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.CosObjectModel;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;
using Torvodex.onVision.WebServices.Handlers.ReportTree;

namespace Torvodex.onVision.WebServices.Handlers.ReportRoot
{
	/// <summary>
	/// Handles requests for the root of the report tree (the repository node, without children).
	/// </summary>
	internal class RequestHandler : RequestHandlerBase
	{
		public const string METADATAREQUEST_PARAM_NAME = "MetaDataRequest.ReportRoot";
		private IMetaDataResponseWriter _responseWriter;

		public override string RequestParameterName
		{
			get { return METADATAREQUEST_PARAM_NAME; }
		}

		protected override RequestDefinitionBase Deserialize()
		{
			var serializer = new JavaScriptSerializer();
			return serializer.Deserialize<RequestDefinitionBase>(GetMetaDataRequest());
		}

		public override void Execute()
		{
			var handler = new ReportTreeHandler(TORVODEXSessionVariables.Instance.LodReportTree);
			// ReportTreeResponseWriter takes a list, so the single root is wrapped in one. If the
			// engine fails to load the root, the TORVODEXException propagates out of Execute.
			_responseWriter = new ReportTreeResponseWriter(new List<SimpleReport>() { handler.LoadRootNode() });
		}

		public override IMetaDataResponseWriter GetResponseCreator()
		{
			// Only Execute assigns this writer.
			return _responseWriter;
		}

		public override bool RequiresLogon
		{
			get { return true; }
		}
	}
}
