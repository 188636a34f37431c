/*
 * Handles a logout request. Execute fetches ILogoutFromService from the ServiceLocator and calls
 * Logout, and GetResponseCreator builds a new ResponseWriter of this namespace on each call,
 * whatever Execute did.
 */
using System.Web.Script.Serialization;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;
using Torvodex.onVision.WebServices.Services;

namespace Torvodex.onVision.WebServices.Handlers.Logout
{
	/// <summary>
	/// Handles logout requests: logs the session off when it is logged on.
	/// </summary>
	internal class RequestHandler : RequestHandlerBase
	{
		public const string METADATAREQUEST_PARAM_NAME = "MetaDataRequest.Logout";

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
			ServiceLocator.Instance.GetService<ILogoutFromService>().Logout();
		}

		public override IMetaDataResponseWriter GetResponseCreator()
		{
			return new ResponseWriter();
		}

		/// <summary>
		/// False, so no logon runs before Execute; a logout needs no target or credentials.
		/// </summary>
		public override bool RequiresLogon
		{
			get { return false; }
		}
	}
}
