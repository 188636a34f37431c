using System;
using System.IO;
using System.Runtime.Serialization.Json;
using System.Text;
using System.Web;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers;
using Torvodex.onVision.WebServices.Services;
using Torvodex.onVision.WebServices.Services.Credentials;

namespace Torvodex.onVision.WebServices.Handlers
{
	/// <summary>
	/// A metadata request of the QueryMetadataHandler: read from its request parameter, validated, executed.
	/// </summary>
	public interface IMetaDataRequest
	{
		UrlParameters Parameters { get; }
		bool RequiresLogon { get; }
		void Initialize();
		bool Validate();
		void Execute();
		IMetaDataResponseWriter GetResponseCreator();
	}

	/// <summary>Writes the answer of a metadata request.</summary>
	public interface IMetaDataResponseWriter
	{
		string ResponseParameterName { get; }
		void Write();
	}

	/// <summary>
	/// Base of the metadata request handlers: the request definition is the JSON value of the request
	/// parameter named RequestParameterName.
	/// </summary>
	public abstract class RequestHandlerBase : IMetaDataRequest
	{
		public abstract string RequestParameterName { get; }
		public abstract bool RequiresLogon { get; }

		public RequestDefinitionBase RequestDefinition { get; private set; }
		public UrlParameters Parameters { get; private set; }

		protected abstract RequestDefinitionBase Deserialize();
		public abstract void Execute();
		public abstract IMetaDataResponseWriter GetResponseCreator();

		/// <summary>Reads the request definition and the target and sign-on it names.</summary>
		public virtual void Initialize()
		{
			RequestDefinition = Deserialize();
			var credentialsFactory = ServiceLocator.Instance.GetService<ICredentialsFactory>();
			Parameters = new UrlParameters
			{
				RepositoryName = RequestDefinition.Repository,
				ProjectName = RequestDefinition.Project,
				ReportCatalogName = RequestDefinition.ReportCatalog,
				Credentials = credentialsFactory.CreateCredentials(RequestDefinition),
				CurrentLanguage = RequestDefinition.Language
			};
		}

		public virtual bool Validate()
		{
			return RequestDefinition != null;
		}

		/// <summary>The JSON request definition.</summary>
		protected string GetMetaDataRequest()
		{
			var requestHelper = ServiceLocator.Instance.GetService<IRequestHelper>();
			HttpRequest request = ServiceLocator.Instance.GetService<IHttpContextHelper>().GetRequest();
			return requestHelper.ContainsParam(request, RequestParameterName) ? request.Params[RequestParameterName] : "{}";
		}
	}

	/// <summary>
	/// Base of the metadata response writers: the result goes out as JSON, {"ResponseParameterName": result},
	/// wrapped in the JSONP callback when the request names one.
	/// </summary>
	public abstract class ResponseWriterBase : IMetaDataResponseWriter
	{
		public abstract string ResponseParameterName { get; }
		public abstract void Write();

		protected void WriteResultsToResponse(object results)
		{
			var requestHelper = ServiceLocator.Instance.GetService<IRequestHelper>();
			HttpResponse response = ServiceLocator.Instance.GetService<IHttpContextHelper>().GetResponse();

			string json;
			if (results == null || results.GetType() == typeof(object))
			{
				json = "{}";
			}
			else
			{
				var serializer = new DataContractJsonSerializer(results.GetType());
				using (var stream = new MemoryStream())
				{
					serializer.WriteObject(stream, results);
					json = Encoding.UTF8.GetString(stream.ToArray());
				}
			}
			string body = "{\"" + ResponseParameterName + "\":" + json + "}";

			response.Clear();
			response.ContentEncoding = Encoding.UTF8;
			if (requestHelper.ContainsJSONPCallbackParam())
			{
				response.ContentType = "application/javascript";
				response.Write(requestHelper.GetJSONPCallbackParam() + "(" + body + ");");
			}
			else
			{
				response.ContentType = "application/json";
				response.Write(body);
			}
		}
	}
}
