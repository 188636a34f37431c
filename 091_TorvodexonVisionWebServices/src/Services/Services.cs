/*
 * Service contracts that the metadata handlers fetch through ServiceLocator, with their default
 * implementations and UrlParameters, the target a request names. The implementations hold no
 * request or session state themselves. Request, response and session come from
 * HttpContext.Current, and the connector, COS wrapper and login names live in
 * TORVODEXSessionVariables.Instance. LoginFromService needs a fixed order: first the COS data,
 * then project and catalog resolved by name, then the context URL, session variables and engine
 * login.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Web;
using System.Web.SessionState;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.CosObjectModel;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Handlers.FilterReports;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services.Credentials;
using Torvodex.onVision.WSDataProvider.Reports;
using FilterReport = Torvodex.onVision.WebServices.Handlers.FilterReports.Report;

namespace Torvodex.onVision.WebServices.Services
{
	#region Interfaces

	/// <summary>Reads the parameters of a web request.</summary>
	public interface IRequestHelper
	{
		string GetHostName(HttpRequest request);
		int GetPort(HttpRequest request);
		string GetVirtualDirectory(HttpRequest request);
		bool GetBool(HttpRequest request, string key);
		int GetInt(HttpRequest request, string key);
		string GetString(HttpRequest request, string key);
		string GetHNumber(HttpRequest request);
		string GetHCulture(HttpRequest request);
		string GetHDate(HttpRequest request);
		string GetHCurrency(HttpRequest request);
		string GetHArray(HttpRequest request);
		string GetHTimeshift(HttpRequest request);
		/// <summary>
		/// GetMetaDataRequest checks this before reading request.Params, and falls back to the JSON
		/// text {} when the parameter is absent.
		/// </summary>
		bool ContainsParam(HttpRequest request, string key);
		/// <summary>
		/// WriteResultsToResponse uses this pair to choose between plain JSON and a JSONP call
		/// wrapping the body.
		/// </summary>
		bool ContainsJSONPCallbackParam();
		string GetJSONPCallbackParam();
	}

	/// <summary>The current request and response.</summary>
	public interface IHttpContextHelper
	{
		HttpRequest GetRequest();
		HttpResponse GetResponse();
	}

	/// <summary>The current session.</summary>
	public interface IHttpSession
	{
		HttpSessionState GetSession();
	}

	/// <summary>Builds the direct links of the web client.</summary>
	public interface IUrlBuilder
	{
		string GetUrlWithOutInstanceId(UrlParameters parameters);
	}

	/// <summary>The session's repository context (the COS wrapper).</summary>
	public interface ICosContextHandler
	{
		COSWrapper GetCosWrapper();
	}

	/// <summary>Logs the session on at a repository / project / report catalog (metadata API).</summary>
	public interface ILoginFromService
	{
		/// <summary>
		/// The Logon handler answers with this value.
		/// </summary>
		bool IsLoggedIn { get; }
		bool HasIdenticalInformation(string repositoryName, string projectName, string reportCatalogName);
		void Login(string repositoryName, string projectName, string reportCatalogName, ICredentials credentials);
	}

	/// <summary>Logs the session off (metadata API).</summary>
	public interface ILogoutFromService
	{
		void Logout();
	}

	/// <summary>Lists repositories, projects and report catalogs for the metadata API.</summary>
	public interface ISimpleCosObjectBuilder
	{
		List<SimpleRepository> GetRepositories();
		List<SimpleProject> GetProjects(ICredentials credentials, string repository);
		List<SimpleReportCatalog> GetReportCatalogs(ICredentials credentials, string repository, string project);
	}

	/// <summary>The language the answers are given in.</summary>
	public interface ILanguageHandler
	{
		string GetLanguage(UrlParameters parameters);
	}

	/// <summary>Turns the engine's report metadata into the reports of a filter answer.</summary>
	internal interface IReportMetaDataConverter
	{
		List<FilterReport> ToFilterReports(FilterReportsRequestDefinition definition, ReportMetadatas metadatas);
	}

	/// <summary>The web server's environment.</summary>
	public interface IEnvironment
	{
		string ApplicationPath { get; }
	}

	#endregion

	/// <summary>
	/// What a direct link to a report names: the target, the sign-on, the report and its variables, the language.
	/// </summary>
	public class UrlParameters : ICloneable
	{
		public UrlParameters()
		{
			// The list starts empty and never null, because UrlBuilder enumerates it without a
			// null check.
			ReportVariables = new List<Variable>();
		}

		public string RepositoryName { get; set; }
		public string ProjectName { get; set; }
		public string ReportCatalogName { get; set; }
		public ICredentials Credentials { get; set; }
		public string CurrentLanguage { get; set; }
		public string ReportGuid { get; set; }
		public List<Variable> ReportVariables { get; set; }

		public object Clone()
		{
			// MemberwiseClone copies the strings and the Credentials reference, so both objects
			// share one credentials object. The variable list is replaced by a new list with the
			// same entries, so adding or removing variables on the clone leaves the original's
			// list as it was.
			var clone = (UrlParameters)MemberwiseClone();
			clone.ReportVariables = new List<Variable>(ReportVariables);
			return clone;
		}
	}

	#region Implementations

	public class HttpContextHelper : IHttpContextHelper
	{
		/// <summary>
		/// HttpContext.Current is null outside a request, so these calls must run on a request's
		/// thread.
		/// </summary>
		public HttpRequest GetRequest() { return HttpContext.Current.Request; }
		public HttpResponse GetResponse() { return HttpContext.Current.Response; }
	}

	public class HttpSession : IHttpSession
	{
		/// <summary>
		/// Returns null when the current handler has no session state.
		/// </summary>
		public HttpSessionState GetSession() { return HttpContext.Current.Session; }
	}

	/// <summary>
	/// Direct links onto the start page default.aspx of this web application, with the parameters the
	/// connector's direct link reads (loginRepository, loginProject, loginReportCatalog, reportGUID, DL_ variables).
	/// </summary>
	public class UrlBuilder : IUrlBuilder
	{
		private readonly IHttpContextHelper m_ContextHelper;

		public UrlBuilder(IHttpContextHelper contextHelper)
		{
			m_ContextHelper = contextHelper;
		}

		public string GetUrlWithOutInstanceId(UrlParameters parameters)
		{
			HttpRequest request = m_ContextHelper.GetRequest();
			var url = new StringBuilder();
			url.Append(request.Url.GetLeftPart(UriPartial.Authority));
			url.Append(VirtualPathUtility.ToAbsolute("~/default.aspx"));
			url.Append("?directlink=true");
			Append(url, "loginRepository", parameters.RepositoryName);
			Append(url, "loginProject", parameters.ProjectName);
			Append(url, "loginReportCatalog", parameters.ReportCatalogName);
			Append(url, "reportGUID", parameters.ReportGuid);
			Append(url, "CL", parameters.CurrentLanguage);
			foreach (Variable variable in parameters.ReportVariables)
				Append(url, "DL_" + variable.VariableName, variable.VariableValue);
			return url.ToString();
		}

		private static void Append(StringBuilder url, string key, string value)
		{
			// A null or empty value leaves its key out entirely rather than writing key=.
			if (string.IsNullOrEmpty(value))
				return;
			// Key and value are both URL-encoded, so a space becomes + and an & inside a value
			// becomes %26.
			url.Append('&').Append(HttpUtility.UrlEncode(key)).Append('=').Append(HttpUtility.UrlEncode(value));
		}
	}

	public class CosContextHandler : ICosContextHandler
	{
		public COSWrapper GetCosWrapper()
		{
			var variables = TORVODEXSessionVariables.Instance;
			// The wrapper is created on first use and kept in the session, so later calls,
			// including those from LoginFromService, get the same one.
			if (variables.CurrentCOSWrapper == null)
				variables.CurrentCOSWrapper = new COSWrapper();
			return variables.CurrentCOSWrapper;
		}
	}

	/// <summary>
	/// Logs the session's connector on as the connector's direct link does: COS sign-on, project and report
	/// catalog by name, engine context and login.
	/// </summary>
	public class LoginFromService : ILoginFromService
	{
		public bool IsLoggedIn
		{
			get
			{
				var connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
				// Both connector flags must be set; a started engine without a logged-in user
				// counts as logged off.
				return connector.isExeStarted && connector.isUserLogedIn;
			}
		}

		public bool HasIdenticalInformation(string repositoryName, string projectName, string reportCatalogName)
		{
			var variables = TORVODEXSessionVariables.Instance;
			// Names compare case-insensitively, and two nulls count as equal. A session without
			// login values therefore matches a call that passes nulls.
			return string.Equals(variables.LoginRepository, repositoryName, StringComparison.OrdinalIgnoreCase)
				&& string.Equals(variables.LoginProjectName, projectName, StringComparison.OrdinalIgnoreCase)
				&& string.Equals(variables.LoginReportCatalogName, reportCatalogName, StringComparison.OrdinalIgnoreCase);
		}

		public void Login(string repositoryName, string projectName, string reportCatalogName, ICredentials credentials)
		{
			var connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
			COSWrapper cosWrapper = ServiceLocator.Instance.GetService<ICosContextHandler>().GetCosWrapper();
			HttpRequest request = ServiceLocator.Instance.GetService<IHttpContextHelper>().GetRequest();

			// Runs before the lookups below, which read projects and catalogs from the same
			// cosWrapper.
			connector.SetCosData(request, cosWrapper, repositoryName, credentials);

			// Takes the first project whose name matches case-insensitively. If none matches,
			// TORVODEXException with the wrong-project message is thrown before the context and
			// login steps run.
			CosProject project = cosWrapper.getCosProjects().CosProjects
				.FirstOrDefault(p => string.Equals(p.Name, projectName, StringComparison.OrdinalIgnoreCase));
			if (project == null)
				throw new TORVODEXException(Resources.Strings.Ex_DirectlinkWrongProject);
			// Catalogs are read for the found project by its name and GUID string. If no name
			// matches, the wrong-catalog message is thrown.
			CosReportCatalog catalog = cosWrapper.getCosReportCatalogsByProjectGuid(project.Name, project.Guid.ToString())
				.FirstOrDefault(c => string.Equals(c.Name, reportCatalogName, StringComparison.OrdinalIgnoreCase));
			if (catalog == null)
				throw new TORVODEXException(Resources.Strings.Ex_DirectlinkWrongCatalog);

			connector.makeContextUrl(credentials.UserName, "-1", TORVODEXConnector.DEFAULT_INSTANCE_ID);
			// The repository's spelling is stored, not the caller's: passing "sales" for a project
			// named "Sales" stores "Sales".
			connector.SetLoginSessionVariables(credentials.UserName, credentials.Password, repositoryName, credentials.ProviderGuid,
				project.Name, project.Guid.ToString(), catalog.Name, catalog.ID.ToString());
			// doLogin gets the same DEFAULT_INSTANCE_ID as makeContextUrl, together with the
			// session's cosWrapper.
			connector.doLogin(repositoryName, project.Name, project.Guid.ToString(), catalog.Name, catalog.ID.ToString(),
				TORVODEXConnector.DEFAULT_INSTANCE_ID, cosWrapper);
		}
	}

	/// <summary>Repositories of the machine configuration; projects and report catalogs as the user sees them.</summary>
	public class SimpleCosObjectBuilder : ISimpleCosObjectBuilder
	{
		public List<SimpleRepository> GetRepositories()
		{
			var result = new List<SimpleRepository>();
			var configuration = WebServicesEnvironment.Singleton.CosMachineConfiguration;
			// Without a machine configuration the list is empty. Otherwise there is one entry per
			// registration, carrying only its name.
			if (configuration != null)
				foreach (var registration in configuration.Registrations)
					result.Add(new SimpleRepository { Name = registration.Name });
			return result;
		}

		public List<SimpleProject> GetProjects(ICredentials credentials, string repository)
		{
			// Projects come from a new COSWrapper opened with the given credentials, not from the
			// session's wrapper in CosContextHandler. Ids are the project GUIDs as strings.
			return Open(credentials, repository).CosProjects
				.Select(p => new SimpleProject { Id = p.Guid.ToString(), Name = p.Name }).ToList();
		}

		public List<SimpleReportCatalog> GetReportCatalogs(ICredentials credentials, string repository, string project)
		{
			CosProject cosProject = Open(credentials, repository).CosProjects
				.FirstOrDefault(p => string.Equals(p.Name, project, StringComparison.OrdinalIgnoreCase));
			// An unknown project gives an empty list rather than an exception, unlike
			// LoginFromService.Login.
			if (cosProject == null)
				return new List<SimpleReportCatalog>();
			return cosProject.CosReportCatalogs
				.Select(c => new SimpleReportCatalog { Id = c.ID.ToString(), Name = c.Name }).ToList();
		}

		private static CosRoot Open(ICredentials credentials, string repository)
		{
			var cosWrapper = new COSWrapper
			{
				COSName = repository,
				UserName = credentials.UserName,
				Password = credentials.Password,
				ProviderGuid = credentials.ProviderGuid.ToString()
			};
			// Each call opens the repository anew; nothing is cached between GetProjects and
			// GetReportCatalogs.
			return cosWrapper.getCosProjects();
		}
	}

	public class LanguageHandler : ILanguageHandler
	{
		public string GetLanguage(UrlParameters parameters)
		{
			// Without a language, the thread's UI culture name is used in lower case, e.g. de-DE
			// becomes de-de. A given language is returned exactly as passed, with its case
			// unchanged.
			return string.IsNullOrEmpty(parameters.CurrentLanguage)
				? System.Threading.Thread.CurrentThread.CurrentUICulture.Name.ToLower()
				: parameters.CurrentLanguage;
		}
	}

	/// <summary>The engine's reports as filter answers: id, names, description and variables.</summary>
	internal class ReportMetaDataConverter : IReportMetaDataConverter
	{
		public List<FilterReport> ToFilterReports(FilterReportsRequestDefinition definition, ReportMetadatas metadatas)
		{
			var result = new List<FilterReport>();
			// A null input gives an empty list. Otherwise there is one report per metadata entry,
			// in the engine's order, with its variables copied as name and value.
			if (metadatas == null)
				return result;
			foreach (ReportMetadata metadata in metadatas.Reports)
			{
				var report = new FilterReport
				{
					Id = metadata.Id,
					Name = metadata.Name,
					Description = metadata.Description,
					UniqueName = metadata.UniqueName,
					Type = metadata.Type
				};
				foreach (ReportVariable variable in metadata.Variables)
					report.Variables.Add(new Variable { VariableName = variable.Name, VariableValue = variable.Value });
				result.Add(report);
			}
			return result;
		}
	}

	/// <summary>
	/// Federated (identity federation) sign-on. The web.config switch "IFSAuthentication" turns it on;
	/// the federated user name then comes from the authenticated request.
	/// </summary>
	public class IFSProvider
	{
		public static bool IsFederationAuthentication
		{
			get
			{
				bool enabled;
				// A missing or unparsable setting counts as off; bool.TryParse accepts True or
				// true, also with surrounding spaces. The setting is read again on each access.
				return bool.TryParse(System.Configuration.ConfigurationManager.AppSettings["IFSAuthentication"], out enabled) && enabled;
			}
		}

		public string GetUserName(string repository)
		{
			HttpContext context = HttpContext.Current;
			// Null when there is no current context or no user; otherwise the name of the
			// request's identity.
			return context != null && context.User != null ? context.User.Identity.Name : null;
		}
	}

	public class Environment : IEnvironment
	{
		public string ApplicationPath
		{
			// The application's physical root directory on disk, not a virtual path.
			get { return HttpRuntime.AppDomainAppPath; }
		}
	}

	#endregion
}
