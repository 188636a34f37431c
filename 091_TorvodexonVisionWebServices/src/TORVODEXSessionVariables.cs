/*
 * Keeps everything the web client remembers between requests of one ASP.NET session in a single
 * object, stored in the session under a fixed key. Instance fetches that object from the current
 * HTTP context and creates and stores it on first access. It returns null outside a request or
 * where no session state is available. The engine connector and the report tree are built lazily
 * on first read. The connector gets the session ID, the request's server variables and the
 * thread's UI culture name, so the request that first reads it fixes those values until the setter
 * replaces it. The remaining properties are plain slots that pages set and read.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Web;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services.Credentials;
using Torvodex.onVision.WebServices.Application.Classes;
using Torvodex.onVision.WSDataProvider.Books;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// The web client's per-session state, kept in the ASP.NET session under "mySessionVariables".
	/// </summary>
	public class TORVODEXSessionVariables
	{
		private const string SESSION_KEY = "mySessionVariables";

		private TORVODEXConnector m_Connector;
		private LodReportTree m_LodReportTree;

		/// <summary>
		/// A new session starts with the login shown, marked as the first login, and with an empty
		/// instance list; every other flag starts false and every string null.
		/// </summary>
		public TORVODEXSessionVariables()
		{
			validInstances = new ArrayList();
			ShowLogin = true;
			IsFirstLogin = true;
		}

		/// <summary>
		/// The current session's variables; created on first use.
		/// </summary>
		public static TORVODEXSessionVariables Instance
		{
			get
			{
				HttpContext context = HttpContext.Current;
				// Null instead of an exception, so callers must check the result when they may run
				// outside a request or without session state.
				if (context == null || context.Session == null)
					return null;
				var variables = context.Session[SESSION_KEY] as TORVODEXSessionVariables;
				// The object is created once per session and stored at once, so later requests of
				// the same session get the same object back.
				if (variables == null)
				{
					variables = new TORVODEXSessionVariables();
					context.Session[SESSION_KEY] = variables;
				}
				return variables;
			}
		}

		/// <summary>
		/// The session's engine connector; created on first use for this session.
		/// </summary>
		public TORVODEXConnector CurrentTorvodexConnector
		{
			get
			{
				// Built once per session object, and later reads from any request return the same
				// connector. While the connector is still null, reading it needs
				// HttpContext.Current and its session, so it throws outside a request.
				if (m_Connector == null)
				{
					HttpContext context = HttpContext.Current;
					m_Connector = new TORVODEXConnector(context.Session.SessionID, GetServerVariables(context),
						System.Threading.Thread.CurrentThread.CurrentUICulture.Name);
				}
				return m_Connector;
			}
			set { m_Connector = value; }
		}

		/// <summary>
		/// The request's server variables; the application's paths (APPL_MD_PATH, APPL_PHYSICAL_PATH) from the
		/// ASP.NET runtime where the web server sets none (IIS sets them, Mono's hosts don't).
		/// </summary>
		private static NameValueCollection GetServerVariables(HttpContext context)
		{
			// Works on a copy, so adding the defaults below leaves the request's own collection
			// unchanged.
			var serverVariables = new NameValueCollection(context.Request.ServerVariables);
			// Values the server already sends are kept. Example: with the application at virtual
			// path /onvision, the path becomes /LM/W3SVC/1/ROOT/onvision. At the site root the
			// virtual path is /, TrimEnd leaves an empty string, and the result is
			// /LM/W3SVC/1/ROOT.
			if (string.IsNullOrEmpty(serverVariables["APPL_MD_PATH"]))
				serverVariables["APPL_MD_PATH"] = "/LM/W3SVC/1/ROOT" + HttpRuntime.AppDomainAppVirtualPath.TrimEnd('/');
			if (string.IsNullOrEmpty(serverVariables["APPL_PHYSICAL_PATH"]))
				serverVariables["APPL_PHYSICAL_PATH"] = HttpRuntime.AppDomainAppPath;
			return serverVariables;
		}

		/// <summary>
		/// The report tree loaded on demand from the engine.
		/// </summary>
		public LodReportTree LodReportTree
		{
			get
			{
				// Created empty on first read and kept for the session; there is no setter, so it
				// is never replaced.
				if (m_LodReportTree == null)
					m_LodReportTree = new LodReportTree();
				return m_LodReportTree;
			}
		}

		/// <summary>
		/// The constructor makes this list non-null, but the public setter can still replace it
		/// with null or another list.
		/// </summary>
		public ArrayList validInstances { get; set; }
		public COSWrapper CurrentCOSWrapper { get; set; }
		public ICredentials Credentials { get; set; }
		public Dorveren.BI.Repository.Sso.ISsoProviderInformations CurrentProviders { get; set; }
		public ReportBook ReportBookForScheduler { get; set; }

		public bool ShowLogin { get; set; }
		public bool IsFirstLogin { get; set; }
		public bool LoginControlIsVisible { get; set; }
		public bool SecondLoginAvoided { get; set; }
		public bool DirectLinkFailed { get; set; }
		public bool UseCosWrapperAccount { get; set; }
		public bool UseStoredPassword { get; set; }
		public string StoredPassword { get; set; }
		public string GeneralErrorMessage { get; set; }

		public string LoginRepository { get; set; }
		public string LoginProjectName { get; set; }
		public string LoginProjectGUID { get; set; }
		public string LoginReportCatalogName { get; set; }
		public string LoginReportCatalogGUID { get; set; }
		public string LoginProviderGUID { get; set; }
		public bool LoginReportCatalogCanAdministerScheduledTasks { get; set; }

		public bool ShowFailedConnections { get; set; }
		public bool SkipAfterConnectionFailed { get; set; }
		public bool CancelAfterConnectionFailed { get; set; }
		public bool SetNewPasswordExecuted { get; set; }
		public bool SetNewPasswordCanceled { get; set; }

		public bool ImmediateWriteBackExecuted { get; set; }
		public string ImmediateWriteBackCell { get; set; }
		public string ImmediateWriteBackDirection { get; set; }
		public bool WriteBackBySaveDialogExecuted { get; set; }
		public bool CellRefreshExecuted { get; set; }

		public string PickListButtonName { get; set; }
		public string PickListIsNetscape { get; set; }
		public string PickListReturnValue { get; set; }

		public bool SelectMemberDialogClosedWithOK { get; set; }
		public string SelectMemberDialogSelectedMember { get; set; }
		public object SelectMemberDialogList { get; set; }

		public string SelectedReportTreeReportID { get; set; }
		public string ExtendedActionRenderInfo { get; set; }
		public string ExtendedActionExportReportInfo { get; set; }

		public bool BookPrintWizardUseCurrentReport { get; set; }
		public string BookPrintWizardSelectedReportBookGuid { get; set; }
		public string BookPrintOutputFileName { get; set; }
		public string BookPrintOutputFileExtension { get; set; }
		public string CurrentInstanceIdWhileBookPrintWizard { get; set; }
		public bool GetReportBookSettingsError { get; set; }
	}
}
