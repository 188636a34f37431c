/*
 * Answers a logon request with whether the session's connector is logged on. Deserialize reads the
 * JSON request parameter, Validate requires a definition that is valid and names a project and a
 * report catalog, and Execute reads ILoginFromService.IsLoggedIn into a ResponseWriter, giving
 * {"MetaDataResponse.Logon":true} or false.
 */
using System.Web.Script.Serialization;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;

namespace Torvodex.onVision.WebServices.Handlers.Logon
{
	/// <summary>
	/// Handles logon requests: the QueryMetadataHandler logs the session on before Execute
	/// (RequiresLogon); the answer tells whether the session is logged on.
	/// </summary>
	internal class RequestHandler : RequestHandlerBase
	{
		public const string METADATAREQUEST_PARAM_NAME = "MetaDataRequest.Logon";
		/// <summary>
		/// Holds the login state as it was when Execute ran; later changes to the session do not
		/// reach this writer.
		/// </summary>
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

		public override bool Validate()
		{
			// The checks short-circuit from left to right, so the definition's flags are read only
			// after the base has confirmed RequestDefinition is non-null.
			return base.Validate() && RequestDefinition.IsValid && RequestDefinition.HasProject && RequestDefinition.HasReportCatalog;
		}

		public override void Execute()
		{
			var loginService = Services.ServiceLocator.Instance.GetService<Services.ILoginFromService>();
			_responseWriter = new ResponseWriter(loginService.IsLoggedIn);
		}

		public override IMetaDataResponseWriter GetResponseCreator()
		{
			// If Execute has not run, a writer answering false is returned instead of nothing.
			return _responseWriter ?? new ResponseWriter(false);
		}

		public override bool RequiresLogon
		{
			get { return true; }
		}
	}

	/// <summary>Writes whether the session is logged on.</summary>
	internal class ResponseWriter : ResponseWriterBase
	{
		public const string METADATARESPONSE_PARAM_NAME = "MetaDataResponse.Logon";
		private readonly bool _loggedOn;

		public ResponseWriter(bool loggedOn)
		{
			_loggedOn = loggedOn;
		}

		public override string ResponseParameterName
		{
			get { return METADATARESPONSE_PARAM_NAME; }
		}

		public override void Write()
		{
			WriteResultsToResponse(_loggedOn);
		}
	}
}
