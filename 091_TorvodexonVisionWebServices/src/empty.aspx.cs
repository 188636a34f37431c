/*
 * Handles one request to a frame-based report viewer. Page_Load reads the query string, the report
 * GUID and the instance ID, hides every control, stores the portal token and fail URL in session,
 * and then does one of three things: redirects, shows the login control, or passes control to
 * HandleCommands. HandleCommands picks one handler, either by testing query-string keys in a fixed
 * order where the first match wins or, for posted forms, by testing the Cmd value and the second
 * posted key. Most handlers call the session's connector and answer with a redirect, a script that
 * replaces the report frame's location, a raw response body, or a visible user control. Connector
 * calls that yield an action result go first through HandleExtendedAction, which writes the
 * factory-built response and ends the request when that response has text. Session values such as
 * the write-back cell, render info and select-member dialog state are read here and reset after
 * use.
 */
using System;
using System.Collections;
using System.Text;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Web;
using System.Web.Security;
using System.Web.UI;
using System.Web.UI.HtmlControls;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Xml;
using Torvodex.onVision.WebServices.Application.Classes;
using Torvodex.onVision.WebServices.Application.Classes.ActionResult;
using System.Web.Services.Protocols;
using System.Security.Principal;
using Syncfusion.Web.UI.WebControls;
using System.IO;
using System.Xml.Xsl;
using System.Security.Cryptography;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WSDataProvider.ServiceProviders;
using Torvodex.onVision.WSDataProvider.PropertyBags;
using Torvodex.onVision.WSDataProvider.PropertyBags.Actions;
using Torvodex.onVision.WSDataProvider.TcpClient;

namespace Torvodex.onVision.WebServices
{
    /// <summary>
    /// Summary description for empty.
    /// </summary>
    public class empty : System.Web.UI.Page
    {
		#region local variables

		/// <summary>
		/// Returned by GetInstanceID when the InstanceId query value is missing, empty or the text
		/// "undefined", so connector calls always receive some instance id.
		/// </summary>
		private static readonly string DEFAULT_INSTANCE_ID = "1";
		/// <summary>
		/// Registered by Restart, SetNewPassword and ChangeDbAliasPasswords; it calls the
		/// client-side doRestart function when the page loads in the browser.
		/// </summary>
		private static readonly string RESTART_SCRIPT = "<script language=\"javascript\">doRestart();</script>";
        /// <summary>
        /// Read from the session at the start of every Page_Load and shared by all handlers; it
        /// holds the per-session report state (current report file name and GUID, tree flag, last
        /// error text) that the handlers read and change.
        /// </summary>
        private TORVODEXConnector m_Connector;
		
		protected System.Web.UI.HtmlControls.HtmlForm L2;
		protected System.Web.UI.WebControls.Label lbl_Loading;

		protected Torvodex.onVision.WebServices.Controls.LoginControl LoginControl1;
		protected Torvodex.onVision.WebServices.Controls.ChangePasswordControl ChangePasswordControl1;
		protected Torvodex.onVision.WebServices.Controls.ChangeAliasPasswordsControl ChangeAliasPasswordsControl1;
		protected Torvodex.onVision.WebServices.Controls.SetPasswordControl SetPasswordControl1;
		protected System.Web.UI.HtmlControls.HtmlGenericControl errorContainer;
		protected System.Web.UI.WebControls.Panel pnlErrorMessage;
		protected System.Web.UI.WebControls.Panel pnlErrorMessageContent;
		protected System.Web.UI.WebControls.Label LabelCaption;
		protected System.Web.UI.HtmlControls.HtmlGenericControl messageDIV;
		protected System.Web.UI.WebControls.Label LabelErrorMessage;
		/// <summary>
		/// Whole query string; many commands are matched with IndexOf on this text, so a command
		/// name matches wherever it appears, even inside another parameter's value, which makes the
		/// order of tests in HandleCommands significant.
		/// </summary>
		private string m_QueryString = string.Empty;
		/// <summary>
		/// Value of the LoadReport parameter; HandleCommands hands it to the connector's
		/// loadReport.
		/// </summary>
		private string m_ReportGuid = string.Empty;
        private string m_TempFolder = string.Empty;
        private string m_InstanceId = string.Empty;

		#endregion

		#region PageLoad

		/// <summary>
		/// The order of steps matters: the connector must be read before ShowLoginControl and
		/// HandleCommands, which both use it. Controls are hidden before any branch so that only
		/// what the chosen branch switches on is shown. Portal values are stored first so that
		/// SavePortalintegrationValues can find them in this same request.
		/// </summary>
		protected void Page_Load(object sender, EventArgs e)
		{
            Log.WriteInfo(LogIDs.EnteringEmptyPageLoad);
            Log.WriteInfo(LogIDs.EmptyPageQueryString, 
				new string[]{ Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryString(Request) });
			
			lbl_Loading.Text = Resources.Strings.DL_LoadingText;

			this.m_QueryString = Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryString( Request );
			this.m_TempFolder = "temp";
				
			this.m_ReportGuid = Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryStringValue(Server, Request, "LoadReport");
			
			this.m_InstanceId = GetInstanceID();

            m_Connector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;

			// Clears visibility and labels, and also resets the LoginControlIsVisible session
			// flag, so a login control shown on an earlier request does not persist.
			SetControlInvisible();

			PreparePortalIntegration();
			
			// Query-string keys are matched case-insensitively, so this key is the same one
			// HandleCommands later tests as backFromPickList; only here, with no running backend
			// process and no logged-in user, is the value required to be exactly "1".
			if(!m_Connector.isExeStarted && !m_Connector.isUserLogedIn &&
				Request.QueryString.Get("backFromPicklist") == "1")
			{
				// Response.Redirect ends the response, so none of the branches below run.
				Response.Redirect("./default.aspx");				
			}
			else if (ShowLoginControl() )
			{
                // When manual logon is switched off, the login control stays hidden and an
                // information message is shown in the error panel instead.
                if (WebServicesEnvironment.Singleton.WSSettings.AllowManualLogon)
                {
                    Log.WriteInfo(LogIDs.EmptyShowLoginControl);
                    TORVODEXSessionVariables.Instance.LoginControlIsVisible = true;
                    LoginControl1.Visible = true;
                }
                else
                {
                    ShowErrorMessage(Resources.Strings.LABEL_INFO_MESSAGE_NO_MANUAL_LOGON, false);
                }
			}
			else
			{
				HandleCommands();
			}
			Log.WriteInfo(LogIDs.LeavingEmptyPageLoad);
		}

		/// <summary>
		/// There are two modes. The first, used when directLinkEx is present or nothing was posted,
		/// tests query-string commands in order and returns after the first match. The second, used
		/// for posted forms, tests the Cmd field and then the second posted key. Because many tests
		/// use IndexOf on the raw query string, moving a test can change which handler a request
		/// reaches.
		/// </summary>
		private void HandleCommands()
		{
			// The directLinkEx key forces command mode even when form fields were posted, so the
			// second leg of a direct link is never handled as a form post.
			if( Request.QueryString.Get("directLinkEx") != null || Request.Form.Count == 0 )
			{
				//Load PortalIntegration Message
				if( m_QueryString.IndexOf("showPortalErrorMessage") > -1 )
				{
                    // The boolean result is ignored; when the token or the fail URL is missing
                    // from the session, nothing is redirected and the page renders with all
                    // controls hidden.
                    SavePortalintegrationValues();
					return;
				}

				if (Request.QueryString.Get("showFailedConnections")!=null)
				{
					ShowFailedConnections();
					return;
				}
				
				if (Request.QueryString.Get("showGeneralError")!=null)
				{
					ShowGeneralError();
					return;
				}
				
				if (Request.QueryString.Get("showErrorMessage")!=null)
				{
					// The value is HTML-encoded because the Label writes its Text into the page as
					// it stands.
					ShowErrorMessage(HttpUtility.HtmlEncode(Request.QueryString.Get("showErrorMessage")), true);
					return;
				}

                if (Request.QueryString.Get("AjaxRequestError") != null)
                {
                    //Request.QueryString.Get("Msg") is already encoded by IE 9+ Browsers.
                    //Do not call Request.QueryString.Get("Msg") again because it automatically decodes encoded args.
                    string err_msg = Request.QueryString.Get("Msg");
                    ShowErrorMessage(HttpUtility.HtmlEncode(err_msg), true);
                    return;
                }

				// The report is rendered into a file by the connector, and the browser is sent to
				// that file. For example, a returned name r1.htm gives
				// ./temp/r1.htm?sessionId=<id>&POVWidth=<minimum POV width>.
				if(m_ReportGuid != null)
				{
                    Log.WriteInfo(LogIDs.EmptyLoadReport);
					Response.Redirect( "./" + this.m_TempFolder +
						"/" + m_Connector.loadReport( m_ReportGuid, string.Empty, m_InstanceId ) + 
						"?sessionId=" + Session.SessionID + 
						"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth);

					return;
				}

				//Handle picklist manager commands...
                if (m_QueryString.IndexOf("PickListMemberChange") > -1)
                {
					// GetCell drops the first three characters of ControlName, so the connector
					// receives the bare cell name.
					string controlName = GetCell();
					string ChangedValue = Request.QueryString.Get( "Value" );

					Response.Redirect( "./" + this.m_TempFolder +
						"/" + m_Connector.PickListMemberChange( controlName, ChangedValue, m_InstanceId) +
						"?sessionId=" + Session.SessionID +
						"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth);
					
					return;
				}
                if (m_QueryString.IndexOf("PickListMemberCollapse") > -1)
                {
					string cellName = GetCell();
					string PickListMemberMDName = Request.QueryString.Get("Value");

					// Collapse only updates the connector's state; no redirect is issued, so the
					// page itself renders as the response.
					m_Connector.PickListMemberCollapse(cellName, PickListMemberMDName, m_InstanceId);
					return;
				}
                if (m_QueryString.IndexOf("PickListMemberExpand") > -1)
                {
					string cellName = GetCell();
					string PickListMemberMDName = Request.QueryString.Get("Value");
					
					// Unlike the change branch, this redirect carries no sessionId or POVWidth
					// parameters.
					Response.Redirect( "./" + this.m_TempFolder +
						"/" + m_Connector.PickListMemberExpand(cellName, PickListMemberMDName, m_InstanceId) );
					return;
				}

				//Handle regular command...
				if(Request.QueryString.Get("directLink") != null)
                {
					// The first leg of a direct link. Renaming the key to directLinkEx makes the
					// next request take the ExecuteDirectLink branch, and the single quotes are
					// escaped because the parameters are placed inside a single-quoted JavaScript
					// string.
					string parameters = m_QueryString;
					parameters = System.Text.RegularExpressions.Regex.Replace(parameters, "directLink=", "directLinkEx=",
						System.Text.RegularExpressions.RegexOptions.IgnoreCase);

					parameters = Torvodex.onVision.WebServices.Application.Classes.Util.EscapeStringParameter('\'', parameters);

					// The browser reloads this page after appending locale data from the parent
					// frame's functions. For example, directLink=1&R=x becomes
					// ./empty.aspx?directLinkEx=1&R=x&HN=..&HL=..&CL=..&HT=.., where CL is only
					// added when clientInformation exists.
					string script = "<script>\n";
					script = script +
						"var hn='&HN=' + encodeURI(parent.toLocaleNumDemo()); \n" +
						"var hl='&HL=' + encodeURI(parent.toLocaleStringArray()); \n" +
						"var ht='&HT=' + encodeURI(parent.calculateTimeZone()); \n" +
						"var cl=''; \n" +
						"if ( this.clientInformation ) cl='&CL=' + encodeURI(this.clientInformation.userLanguage); \n" +
						"this.location.href = './empty.aspx?" + parameters + "'+hn+hl+cl+ht; \n" +
						"</script>";

					this.ClientScript.RegisterStartupScript(this.GetType(),
						"dl",
						script + "");
					return;
				}

				if( Request.QueryString.Get("directLinkEx") != null )
				{
                    ExecuteDirectLink();
					return;
				}
				if (Request.QueryString.Get("goBack") != null)
				{
					GoBack();
					return;
				}
				if (Request.QueryString.Get("RenderReport") != null )
				{
					RenderReport();					
					return;
				}
				if (Request.QueryString.Get("exportToExcel") != null )
				{
					// Both export commands need a logged-in user; otherwise only the restart
					// script is registered and nothing is exported.
					if (!m_Connector.isUserLogedIn)
					{
						Restart();
						return;
					}
					ExportToExcel();
					return;
				}
				if (Request.QueryString.Get("ExportReport")!=null)
				{
					if (!m_Connector.isUserLogedIn)
					{
						Restart();
						return;
					}
					ExportReport();
					return;
				}
				// The key is matched case-insensitively, so this also catches the backFromPicklist
				// key tested in Page_Load when that early redirect did not apply.
				if (Request.QueryString.Get("backFromPickList")!=null)
				{
					ShowPickListManagerResult();
					return;
				}
				if (Request.QueryString.Get("loadPDF")!=null)
				{
                    Log.WriteInfo(LogIDs.EmptyLoadPdf);
                            //Note:	this call generates a exception in the asp.net error log if no print  has been created prior to 
                            //		this request Source, but is really hard to manage all variations otherwise.. 
                            //		(In case of standby views the one onVision.WebServices.exe did not create a print the server.)
                    Response.Redirect("./" + this.m_TempFolder + "/" +
                                m_Connector.loadPDF(m_InstanceId, ""));
					return;
				}
				if (Request.QueryString.Get("ListViewName") != null)
				{
					HandleDynamicListView();
					return;
				}
                if (Request.QueryString.Get("doLogout") != null)
                {
					Logout();
					return;
				}
				if (Request.QueryString.Get("doShutdown") != null)
				{
					// Closes the instance named by CloseInstanceId rather than the parsed
					// m_InstanceId; LogoutHelper is called with showLoginControl false.
					Shutdown(Request.QueryString.Get("CloseInstanceId"));
					return;
				}
				if (Request.QueryString.Get("doRestart") != null)
				{
					Restart();
					return;
				}
				// The RM tests run in this fixed order: POV change, control change, DoAction,
				// button click, FinishJump, FinishAction. A query string containing more than one
				// of these names reaches only the first handler in the list.
				if (m_QueryString.IndexOf("RMPOVSelChange") > -1)
				{
					ChangePOVSelection();
					return;
				}
				if (m_QueryString.IndexOf("RMControlSelChange") > -1)
				{
					ChangeControlSelection();
					return;
				}
				if (m_QueryString.IndexOf("DoAction") > -1 )
				{
					ExecuteDoAction();
					return;
				}
				if (m_QueryString.IndexOf("RMButtonClick") > -1)
				{
					ExecuteButtonClick();
					return;
				}
				
				if (m_QueryString.IndexOf("FinishJump") > -1)
				{
					ExecuteFinishJump();
					return;
				}

				if (m_QueryString.IndexOf("FinishAction") > -1)
				{
					ExecuteFinishAction();
					return;
				}
				if (m_QueryString.IndexOf("changePassword") > -1)
				{
                    ChangeCOSPassword();
					return;				
				}
				if (m_QueryString.IndexOf("changeAliasPasswords") > -1)
				{
					ChangeDbAliasPasswords();
					return;				
				}
				// An exact comparison: this branch runs only when the entire query string is
				// showEmpty, with no other parameters.
				if (m_QueryString == "showEmpty")
				{
					LoginControl1.Visible = false;
					// Both script blocks are wrapped in try/catch so that a missing top frame or
					// report frame does not raise a browser error.
					string script = "<script>try {" + 
						"   this.parent.topFrame.disableButton(\"BACK\");" +
						"} catch(ex) {}";
					//hide scollbar from report frame and ...
					script = script + "try {" +
						"   if( typeof( window.innerWidth ) == 'number' ) {" +
						"   } else" +
						"    this.parent.reportFrame.document.body.style.height = \"2000px\";" +
                        "} catch(ex) {}</script>";
								
					this.ClientScript.RegisterStartupScript(this.GetType(),
						"disableBackButton",
						script);
					return;								
				}
				if (m_QueryString.IndexOf("setNewPassword") > -1)
				{
					SetNewPassword();
					return;
				}
				if (m_QueryString.IndexOf("selectPickListManagerElement") > -1)
				{
					SelectPickListManagerElement();
					return;	
				}
				if (m_QueryString.IndexOf("throwError") > -1)
				{
					string errorMsg = Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryStringValue(Server, Request, "throwError");
                    
					ShowErrorMessage(HttpUtility.HtmlEncode(errorMsg),true);
					// ShowErrorMessage has already registered a script under the same type and
					// key, so ASP.NET ignores this second registration.
					this.Page.ClientScript.RegisterStartupScript(this.GetType(),
						"enableBackButton",
						"<script>try {this.parent.topFrame.enableButton(\"BACK\");}catch(ex){}</script>");
					return;
				}
				// An unmatched command throws only on postback; an unmatched GET falls through and
				// the page renders with its controls hidden.
				if (IsPostBack)
				{
                    Log.WriteInfo(LogIDs.EmptyReceiveUnknownCommand, new string[] { m_QueryString });
					throw new UnkownCommandException( );
				}
            }
            else
            {
                // A posted Cmd containing rwc in any letter case is treated as a write-back.
                if (Request.Form.Get("Cmd") != null && Request.Form.Get("Cmd").ToLower().IndexOf("rwc") > -1)
                {
                    ExecuteWriteBack();
                    return;
                }
                // These three tests read the second posted key, so they expect the form to post at
                // least two fields. They share the password test and are separated only by the
                // query-string condition.
                if (Request.Form.AllKeys[1].ToLower().IndexOf("password") > -1 &&
                    m_QueryString.IndexOf("setNewPassword=") > -1)
                {
                    SetNewPassword();
                    return;
                }
                if (Request.Form.AllKeys[1].ToLower().IndexOf("password") > -1 &&
                    m_QueryString.IndexOf("changeAliasPasswords=") < 0)
                {
                    ShowChangePasswordControl();
                    return;
                }
                if (Request.Form.AllKeys[1].ToLower().IndexOf("password") > -1 &&
                    m_QueryString.IndexOf("changeAliasPasswords=") >= 0)
                {
                    ChangeDbAliasPasswords();
                    return;
                }

                // Any post that matches nothing above logs out with an empty instance id.
                Shutdown(string.Empty);
            }
		}
        /// <summary>
        /// Strips a fixed three-character prefix from ControlName; for example, xyzA1_B2 yields
        /// A1_B2. ControlName must therefore be present and have at least three characters.
        /// </summary>
        private string GetCell()
        {
            string cellName = Request.QueryString.Get("ControlName");
				
            cellName = cellName.Remove(0,3);
            return cellName;
        }
		/// <summary>
		/// Normalises the InstanceId parameter: missing or empty returns "1", surrounding spaces
		/// are trimmed (" 3 " gives "3"), and "undefined" in any letter case returns "1".
		/// </summary>
		private string GetInstanceID()
		{
			string id = Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryStringValue(Server, Request, "InstanceId");
			
            //Using the DEFAULT_INSTANCE_ID instead of TORVODEXConnector.DEFAULT_INSTANCE_ID
            //for C# code analysis tool security reasons.
			if (string.IsNullOrEmpty(id))
				return DEFAULT_INSTANCE_ID;
			else
				id = id.Trim();

			if (string.Compare(id, "undefined", true) == 0)
				return DEFAULT_INSTANCE_ID;

			return id;
		}
		#endregion

		#region Web Form Designer generated code
		override protected void OnInit(EventArgs e)
		{
			//
			// CODEGEN: This call is required by the ASP.NET Web Form Designer.
			//
			InitializeComponent();
			// The designer hook runs before the base OnInit, so any wiring it adds is in place
			// before the page's Init handlers fire.
			base.OnInit(e);
		}
		
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{    

		}
		#endregion

		#region comands

		/// <summary>
		/// Shows the message panel with a caption and colour chosen by bIsError: red under the
		/// error caption, or black under the information caption. It also re-enables the top
		/// frame's BACK button, inside a try/catch so pages without that frame do not fail.
		/// </summary>
		private void ShowErrorMessage(string errorMessage, bool bIsError )
		{
			/* Use panel to display messages */
			pnlErrorMessage.Visible = true;
			LabelErrorMessage.Text = errorMessage;
			if (bIsError )
			{
				LabelCaption.Text = Resources.Strings.LABEL_ERROR;
				LabelErrorMessage.ForeColor = System.Drawing.Color.Red;
			}
			else
			{
				LabelCaption.Text = Resources.Strings.LABEL_INFORMATION;
				LabelErrorMessage.ForeColor = System.Drawing.Color.Black;
			}
			
			// The script key is fixed, so calling this more than once per request registers the
			// script only once.
			this.Page.ClientScript.RegisterStartupScript(this.GetType(),
				"enableBackButton",
				"<script>try {this.parent.topFrame.enableButton(\"BACK\");}catch(ex){}</script>");
		}
		
		/// <summary>
		/// Shows the message in the same red error style, and also collapses the top frame by
		/// setting topFrameHeight to 0 and the frameset rows to 0,*,0. Unlike ShowErrorMessage, it
		/// does not register the BACK button script.
		/// </summary>
		private void ShowDirectLinkErrorMessageForSingleReportCatalogException(string message)
		{
			pnlErrorMessage.Visible = true;
			LabelErrorMessage.Text = message;
			LabelCaption.Text = Resources.Strings.LABEL_ERROR;
			LabelErrorMessage.ForeColor = System.Drawing.Color.Red;

			this.Page.ClientScript.RegisterStartupScript(this.GetType(),
				"HideTopFrameScript",
				"<script type=\"text/javascript\" language=\"javascript\">this.parent.topFrameHeight = 0; this.parent.document.getElementById('topFrameset').rows = '0,*,0';</script>");
		}

		/// <summary>
		/// Called at the start of every request, so every branch starts with no user control and no
		/// message panel visible.
		/// </summary>
		private void SetControlInvisible()
		{
			LoginControl1.Visible = false;
			ChangePasswordControl1.Visible = false;
			ChangeAliasPasswordsControl1.Visible = false;
			SetPasswordControl1.Visible = false;
			pnlErrorMessage.Visible = false;
			LabelCaption.Text = string.Empty;
			LabelErrorMessage.Text = string.Empty;
			TORVODEXSessionVariables.Instance.LoginControlIsVisible = false;
		}

		/// <summary>
		/// A shutdown or logout request (value exactly "true") never shows the login control. A
		/// direct link shows it only when the connector's showLogin key is "1". All other requests
		/// follow the ShowLogin session flag.
		/// </summary>
		private bool ShowLoginControl()
		{
			if (Request.QueryString.Get("doshutdown") == "true" || Request.QueryString.Get("dologout") == "true")
				return false;
			if (Request.QueryString.Get("dodirectlink") == "1" || Request.QueryString.Get("dodirectlink") == "true")
			{
				if (m_Connector.GetKeys(Request, "showLogin") != "1")
					return false;
			}
			return TORVODEXSessionVariables.Instance.ShowLogin;
		}

		/// <summary>
		/// Copies the portal token into session whenever it is present. The fail URL is resolved
		/// against the current request URL, so a relative value such as /portal/fail.aspx becomes
		/// an absolute URL on this host.
		/// </summary>
		private void PreparePortalIntegration()
		{
            Log.WriteInfo(LogIDs.EmptyPreparePortalIntegration);
			if (Request.QueryString.Get("token") != null)
			{
				if (this.Session["SUtoken"] != null) 
					this.Session["SUtoken"] = Request.QueryString.Get("token");
				else
					this.Session.Add("SUtoken", Request.QueryString.Get("token"));
			}

			// the fail URL is taken only on this site, as a whole URL, so that the token goes back to no other host
			Uri failURL;
			// The two URLs are compared on scheme, host and port only, ignoring case. A fail URL
			// pointing to another server is not stored, and any earlier session value is left
			// unchanged.
			if (Uri.TryCreate(Request.Url, Request.QueryString.Get("failURL"), out failURL)
				&& Uri.Compare(failURL, Request.Url, UriComponents.SchemeAndServer, UriFormat.SafeUnescaped, StringComparison.OrdinalIgnoreCase) == 0)
			{
				if (this.Session["SUfailURL"] != null)
					this.Session["SUfailURL"] = failURL.AbsoluteUri;
				else
					this.Session.Add("SUfailURL", failURL.AbsoluteUri);                
			}			
		}

		/// <summary>
		/// Returns true after redirecting to the stored fail URL with a fixed error message and the
		/// stored token appended; returns false when either session value is missing.
		/// </summary>
		private bool SavePortalintegrationValues()
		{
            Log.WriteInfo(LogIDs.EmptySaveValuePortalIntegration);

            if ( this.Session["SUtoken"] != null && this.Session["SUfailURL"] != null )
            {
                string failURL = this.Session["SUfailURL"].ToString();
                string token = this.Session["SUtoken"].ToString();

                Response.Redirect(failURL + "?msg=Error Incorrect Username or Password&token=" + token);
                return true;
            }

            return false;
		}

		/// <summary>
		/// Makes the alias-password control visible and has it load its list of failed connections.
		/// </summary>
		private void ShowFailedConnections()
		{
            Log.WriteInfo(LogIDs.EmptyHandleError);
			ChangeAliasPasswordsControl1.Visible = true;
			ChangeAliasPasswordsControl1.LoadFailedConnections();
		}

		private void ShowGeneralError()
		{
            Log.WriteInfo(LogIDs.EmptyHandleError);
			ShowErrorMessage(TORVODEXSessionVariables.Instance.GeneralErrorMessage, true);
		}
               
		/// <summary>
		/// The password control reports its outcome through two session flags. Each flag is cleared
		/// as soon as it is handled, so a later setNewPassword request shows the control again.
		/// Both outcomes log out the default instance and register the restart script; only the
		/// completed case also sets UseCosWrapperAccount.
		/// </summary>
		private void SetNewPassword()
		{
			//check if SetNewPassword exec'd from SetPasswordControl
			if (TORVODEXSessionVariables.Instance.SetNewPasswordExecuted)
			{				
				TORVODEXSessionVariables.Instance.SetNewPasswordExecuted = false;

				TORVODEXSessionVariables.Instance.ShowLogin = true;
				TORVODEXSessionVariables.Instance.UseCosWrapperAccount = true;
				m_Connector.LogOut("");   //tell Webservice.exe to LogOut				
				this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "callLogout", RESTART_SCRIPT);
			}
			else if (TORVODEXSessionVariables.Instance.SetNewPasswordCanceled)
			{
				TORVODEXSessionVariables.Instance.SetNewPasswordCanceled = false;

				TORVODEXSessionVariables.Instance.ShowLogin = true;
				m_Connector.LogOut("");
				this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "callLogout", RESTART_SCRIPT);
			}
			else
			{
				SetPasswordControl1.Visible = true;
			}
		}
        		
		/// <summary>
		/// The connector result is a report file name in the normal case. For the ReportTree and
		/// getReportTreeAsXml requests it is treated as XML text, and for the Nunit request it is a
		/// file under the temp folder. Control reaches LoadDirectLinkedReport only when no
		/// sub-request matched and no exception was caught.
		/// </summary>
		private void ExecuteDirectLink()
		{
            Log.WriteInfo(LogIDs.EmptyExecuteDirectLink);
            string reportName = string.Empty;
			try
			{
                COSWrapper cosWrapper = GetOrCreateCOSWrapper();
				// The session's COS wrapper is reused across requests, and one is created on first
				// use.
				reportName = m_Connector.doDirectLink(Request, cosWrapper, this.Session.LCID);
				
				//Read parameters
				if (Request.QueryString.Get("Nunit") == "true")
				{
					ExecuteNUnitRequest(reportName);
					return;
				}
				if (Request.QueryString.Get("ReportTree") == "true" && reportName.Length > 0)
				{
					ExecuteReportTreeRequest(reportName);
					return;
				}
				if (Request.QueryString.Get("getReportTreeAsXml") == "1" && reportName.Length > 0)
				{
					ExecuteReportTreeAsXmlRequest(reportName);
					return;
				}            
			}
			catch(LoginCannotConnectToDBException ec)
			{
				// A failed database connection is not treated as a direct-link failure: login
				// stays hidden and the failed-connections control is shown instead.
				Log.WriteDebug(ec);
				//Connect to Database Failed show "disable database error throw" database selection window and go on
                TORVODEXSessionVariables.Instance.ShowFailedConnections = true;
				TORVODEXSessionVariables.Instance.ShowLogin = false;                
                TORVODEXSessionVariables.Instance.DirectLinkFailed = false;
				ShowFailedConnections();
				return;
			}
			catch (DirectLinkSingleReportCatalogException drlex)
			{
				Log.WriteDebug(drlex);
				ShowDirectLinkErrorMessageForSingleReportCatalogException(drlex.Message);
                return;
			}
			catch(Exception ex)
			{
				Log.WriteDebug(ex);
				Log.WriteInfo(LogIDs.EmptyShowLoginControl);
				Log.WriteError(LogIDs.EmptyDirectLinkFailure);
				
				HandleDirectLinkException( ex.Message );
				return;

			}			                        

			// Do everything normal
			LoadDirectLinkedReport(reportName);
		}

        /// <summary>
        /// Returns the current Session-related COSWrapper instance. If the current COSWrapper
        /// is null, then a new preconfigured COSWrapper instance will be generated and returned.
        /// </summary>
        /// <returns></returns>
        private static COSWrapper GetOrCreateCOSWrapper()
        {
            COSWrapper cosWrapper = TORVODEXSessionVariables.Instance.CurrentCOSWrapper;
            
            // On first use the new wrapper is stored in session, so later direct links in the same
            // session receive this same instance.
            if (null == cosWrapper)
            {
                cosWrapper = new COSWrapper();
                TORVODEXSessionVariables.Instance.CurrentCOSWrapper = cosWrapper;
            }

            return cosWrapper;
        }

        /// <summary>
        /// Records the failure in session first, so ShowGeneralError can show the message later. A
        /// configured error page takes precedence. Otherwise the login control is shown when
        /// ShowLogin is 1 or 2 and manual logon is allowed, and the standard error panel is shown
        /// in all other cases.
        /// </summary>
        private void HandleDirectLinkException( string ErrorMessage)
        {
            TORVODEXSessionVariables.Instance.DirectLinkFailed = true;
			TORVODEXSessionVariables.Instance.GeneralErrorMessage = ErrorMessage;
			
            // ShowLogin and also RedirectErrorPage can be used simultanously.
			if (GetDirectLinkRedirectErrorParameter(Request.QueryString))
			{
				string redirectErrorPage = GetDirectLinkRedirectErrorPageParameter(Request.QueryString);
				if (!string.IsNullOrEmpty(redirectErrorPage))
				{
					// RedirectErrorPage is mapped relative to this page, and only an existing file
					// is used; if the file is missing or cannot be read, control falls through to
					// the standard error handling.
					string redirectErrorPagePath = Server.MapPath(redirectErrorPage);
					if (System.IO.File.Exists(redirectErrorPagePath))
					{
						string errorPageContents = string.Empty;
						try
						{
							errorPageContents = System.IO.File.ReadAllText(redirectErrorPagePath);
							TORVODEXSessionVariables.Instance.LoginControlIsVisible = false;
							LoginControl1.Visible = false;

							// Each occurrence of the fixed marker text in the file is replaced
							// with the error message. The response is not ended, so the page's own
							// markup still renders after this text.
							Response.Write(errorPageContents.Replace("F1F11ED4-81A0-4c88-A580-C6B49AD4284D", ErrorMessage));
							return;
						}
						catch (Exception e)
						{
							Log.WriteDebug("DirectLink redirection to error page failed! Exception:" + e.ToString());
						}
					}
				}
			}

            // if no special error page has been configured, we show the standard error page
            // and the login-control if required.

			bool isShowLoginSet = ((string.Compare(Request.QueryString.Get("ShowLogin"), "1") == 0) || (string.Compare(Request.QueryString.Get("ShowLogin"), "2") == 0));

			// Use login control only if manual logon is allowed
            if (WebServicesEnvironment.Singleton.WSSettings.AllowManualLogon)
			{                
				// Showing the login control clears the failure flag and the general error message,
				// so the error is not shown again after the user logs in.
				if (isShowLoginSet)
				{
					TORVODEXSessionVariables.Instance.LoginControlIsVisible = true;
					TORVODEXSessionVariables.Instance.DirectLinkFailed = false;
					TORVODEXSessionVariables.Instance.GeneralErrorMessage = string.Empty;
					LoginControl1.Visible = true;
                    return;
				}
			}            
            
            ShowErrorMessage(ErrorMessage, true);
		}

		/// <summary>
		/// Only the exact value "1" returns true; a missing parameter or any other value returns
		/// false.
		/// </summary>
		public bool GetDirectLinkRedirectErrorParameter(NameValueCollection queryString)
		{
			if (queryString["RedirectError"] == null)
			{
				return false;
			}

			if (queryString["RedirectError"] == "1")
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Returns an empty string rather than null when the parameter is missing, so the caller
		/// needs only the IsNullOrEmpty check.
		/// </summary>
		public string GetDirectLinkRedirectErrorPageParameter(NameValueCollection queryString)
		{
			if (queryString["RedirectErrorPage"] == null)
			{
				return string.Empty;
			}

			return queryString["RedirectErrorPage"];
		}

		/// <summary>
		/// Streams RealPath/temp/ReportName as the raw response and ends the request, bypassing the
		/// page's markup.
		/// </summary>
		private void ExecuteNUnitRequest(string ReportName)
		{
			string fullFilename = m_Connector.RealPath + Path.DirectorySeparatorChar + m_TempFolder 
									+ Path.DirectorySeparatorChar + ReportName;
			Response.Clear();
			Response.WriteFile(fullFilename);
			Response.End();
		}

		private void ExecuteReportTreeRequest(string ReportName)
		{
			XmlDocument xmlDocument = new XmlDocument();
			// With XmlResolver set to null, the document resolves no external DTDs or entities
			// while parsing the connector's XML.
			xmlDocument.XmlResolver = null;
			xmlDocument.LoadXml(ReportName);
			XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
			xmlWriterSettings.Indent = true;
			xmlWriterSettings.IndentChars = "\t";
			StringBuilder stringBuilder = new StringBuilder();
			XmlWriter xmlTextWriter = XmlWriter.Create(stringBuilder);
			XslCompiledTransform xslCompiledTransform = new XslCompiledTransform();
			// The stylesheet tree1.xsl is loaded from this page's folder on each request, and the
			// transformed HTML is returned as the whole response.
			xslCompiledTransform.Load(Server.MapPath("tree1.xsl"));

			StringBuilder stringBuilderOut = new StringBuilder();
			StringWriter stringWriter = new StringWriter(stringBuilderOut);
			xslCompiledTransform.Transform(xmlDocument, null, stringWriter);
			ExecuteRequestHelper(stringBuilderOut.ToString());
		}

		private void ExecuteReportTreeAsXmlRequest(string ReportName)
		{
			ExecuteRequestHelper(ReportName);            
		}

		/// <summary>
		/// Clears any buffered output, writes only the given content, and ends the request.
		/// </summary>
		private void ExecuteRequestHelper(string content)
		{
			Response.Clear();
			Response.Write(content);
			Response.End();
		}
		
		/// <summary>
		/// Registers three client script blocks, which run in the order they are registered: show
		/// or hide the report tree, load the title bar with its buttons enabled, and then replace
		/// this page with the report file when a name is given.
		/// </summary>
		private void LoadDirectLinkedReport(string ReportName)
		{
			TORVODEXSessionVariables.Instance.DirectLinkFailed = true;

			if( ShowReportTree() )
			{
				Log.WriteInfo(LogIDs.ShowTree);
				// The repository tree is loaded only while its root is empty, so repeated direct
				// links in one session reuse the loaded tree.
				if(TORVODEXSessionVariables.Instance.LodReportTree.Root==null)
					m_Connector.loadRepositoryTree(m_InstanceId);

				string script = "<script language=\"javascript\">" +
					"if (this.parent.leftFrame != null){" +
					"	if (this.parent.document.getElementById(\"bottomFrameset\") != null)" +
					"       this.parent.document.getElementById(\"bottomFrameset\").cols = " +
					"this.parent.reportTreeFrameWidth + ',*'; \n" +
					"	this.parent.leftFrame.location.replace(\"./Forms/ReportPane.aspx?load\");}</script>";
				this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), 
					"activateTree", 
					script);
			}
			else //don't show report tree, hide it... ( Frameset back to standard size... )
			{
				Log.WriteInfo(LogIDs.DontShowTree);
				//hide the tree by changing the width of frame (dubious but working)
				string script = "<script language=\"javascript\">" +
					"if (this.parent.leftFrame != null){" +
					"	if (this.parent.document.getElementById(\"bottomFrameset\") != null)" +
					"		this.parent.document.getElementById(\"bottomFrameset\").cols = \"0,*\"; }</script>";
				this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), 
					"hideTree", 
					script);
			}

			// activate TitleBar
			string parameters = string.Empty;
			string parametersTmp = RequestHelper.GetToolBarButtonControlParametersOnly(Request.QueryString);
            // Toolbar parameters are passed on to the title bar. For example, InstanceId=new with
            // toolbar text a=1 gives ./titlebar.aspx?enableButtons=true&InstanceId=new&a=1, and
            // without InstanceId=new it gives ...enableButtons=true&a=1.
            if (string.Compare(Request.QueryString.Get("InstanceId"), "new", true) == 0)
            {
                parameters = "&InstanceId=new";
                if (parametersTmp.Length > 0)
                {
                    parameters += "&" + parametersTmp;
                }
            }
            else
            {
                if (parametersTmp.Length > 0)
                {
                    parameters = "&" + parametersTmp;
                }
            }

			string scriptTitle = "<script language=\"javascript\">" +
				"if (this.parent.topFrame != null)\tthis.parent.topFrame.location.replace('./titlebar.aspx?enableButtons=true" + 
				parameters + "');</script>";
			
			this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), 
				"enableTitleBar", 
				scriptTitle);

			//change the repositorybuttons visibility and the titlebar to go back
			//from the error screen...

			Log.WriteInfo(LogIDs.EmptyShowReport, new string[]{ReportName});
			
			//show the expected report
			if( !string.IsNullOrEmpty(ReportName) )
			{
				string keepSession = string.Empty;
				// When keepSession is 1, the parent frame's isKeepSession flag is set before the
				// report page replaces this one.
				if(m_Connector.GetKeys(Request, "keepSession") == "1")
				{
					keepSession = "this.parent.isKeepSession = true;";
				}

				string script = "<script language=\"javascript\">" +
					keepSession +
					"document.location.replace('./" +
					m_TempFolder + "/" + ReportName + "?sessionID=" + Session.SessionID + 
					"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth + "');</script>";
			
				this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), 
					"showReport", 
					script);
			}
		}

		/// <summary>
		/// The result is stored on the connector, so it lasts between requests. showTree=1 in any
		/// letter case turns the tree on and any other value turns it off. With no showTree
		/// parameter, the tree is turned off unless bufferSelChange is present, in which case the
		/// previous setting is kept.
		/// </summary>
		private bool ShowReportTree()
		{
			if (Request.QueryString.Get("showTree") != null)
			{
				if (string.Compare(Request.QueryString.Get("showTree"), "1", true) == 0)
					m_Connector.showTree = true;
				else
					m_Connector.showTree = false;
			}
			else
			{
				if (Request.QueryString.Get("bufferSelChange") == null)
					m_Connector.showTree = false;
			}
			return m_Connector.showTree;
		}

		/// <summary>
		/// PLMSelected carries the element's current state, and the call toggles it: any value
		/// other than "0", including a missing one, unselects the element, while "0" selects it.
		/// The session copy is changed only when the connector reports success. InstanceId is read
		/// directly from the query, without GetInstanceID's default.
		/// </summary>
		private void SelectPickListManagerElement()
		{
			string buttonName = Request.QueryString.Get("PLMButtonName");
			string uniqueName = Request.QueryString.Get("PLMUniqueName");
			string selected = Request.QueryString.Get("PLMSelected");
			bool isSelected = true;
			if (string.Compare(selected, "0", true) == 0)
				isSelected = false;
			string instanceId = Request.QueryString.Get("InstanceId");
            Log.WriteInfo(LogIDs.EmptySelectPickListManagerElement, new string[]{uniqueName});
			if (isSelected)
			{
				if (m_Connector.UnselectPickListElementByName(buttonName, uniqueName, instanceId))
				{
					ChangeSelectedProperty(buttonName, uniqueName, false);
				}
			}
			else
			{
				if (m_Connector.SelectPickListElementByName(buttonName, uniqueName, instanceId))
				{
					ChangeSelectedProperty(buttonName, uniqueName, true);
				}
			}
		}

		/// <summary>
		/// Only the first element whose unique name matches, ignoring case, is changed. The list is
		/// then written back under both session keys, whether or not a match was found.
		/// </summary>
		private void ChangeSelectedProperty(string key, string uniqueName, bool selected)
		{
			ArrayList pickListArray = GetPickListArray(key);
			for (int i = 0; i < pickListArray.Count; i++)
			{
				PickListItem plItem = (PickListItem) pickListArray[i];
				if (string.Compare(plItem.UniqueName, uniqueName, true) == 0)
				{
					plItem.Selected = selected;
					break;
				}
			}
			SetPickListArray(pickListArray,key);
		}

		/// <summary>
		/// For key B1, reads B1PickListArray; when that entry is empty, it takes
		/// B1PickListArraySave and restores it into B1PickListArray.
		/// </summary>
		private ArrayList GetPickListArray(string key)
		{
			ArrayList list = (ArrayList) Session[key + "PickListArray"];
			if (list == null)
			{
				list = (ArrayList)Session[key + "PickListArraySave"];
				Session[key + "PickListArray"] = list;
			}
			return list;
		}

		private void SetPickListArray(ArrayList array, string key)
		{
			// Both session keys end up referring to the same ArrayList instance, so a later change
			// through either key is seen through the other.
			Session[key + "PickListArray"] = array;
			Session[key + "PickListArraySave"] = array;
		}

		/// <summary>
		/// A return value of "1" means the picklist manager was confirmed, and any other value
		/// means it was cancelled. A failed confirm throws with the connector's last error text. A
		/// cancel the connector rejects renders nothing further.
		/// </summary>
		private void ShowPickListManagerResult()
		{
            Log.WriteInfo(LogIDs.EmptyShowPickListManagerResult);
			string pickListResult = TORVODEXSessionVariables.Instance.PickListReturnValue;
			if (string.Compare(pickListResult, "1", true) == 0)
			{
				if (m_Connector.SetPickedElementsIntoList(TORVODEXSessionVariables.Instance.PickListButtonName, m_InstanceId))
				{
					ReloadCurrentReportFile();
				}
				else
				{
					Log.WriteError(LogIDs.EmptyThrowError, new string[]{m_Connector.LastErrorText});
					throw new SetPickedElementsIntoListFailedException(m_Connector.LastErrorText);
				}
			}
			else //Picklist cancel
			{
				if (m_Connector.CancelPickListManager(TORVODEXSessionVariables.Instance.PickListButtonName, m_InstanceId))
				{
					ReloadCurrentReportFile();
				}
			}
		}

		/// <summary>
		/// Does nothing when the connector has no current report file. The redirect carries only
		/// the session id, without POVWidth.
		/// </summary>
		private void ReloadCurrentReportFile()
		{
			string currentReport = m_Connector.CurrentReportFileName;
			if (currentReport != null)
			{
				Response.Redirect( "./" + this.m_TempFolder + 
					"/" + currentReport + 
					"?sessionId=" + Session.SessionID);
			}
		}

		/// <summary>
		/// Handles dynamic listquery views...
		///	params: "ListViewName","countResult","positionElements","CellName":
		/// </summary>
		private void HandleDynamicListView()
		{
            Log.WriteInfo(LogIDs.EmptyHandleDynamicListView);
			// The entire query string is forwarded to expandNode.aspx, and Server.Transfer ends
			// this page's processing.
			Server.Transfer("expandNode.aspx?" + m_QueryString);
		}

		/// <summary>
		/// The logout always happens first. When manual logon is disallowed, the information
		/// message is shown even for a shutdown, where showLoginControl is false.
		/// </summary>
		private void LogoutHelper(string instanceId, bool showLoginControl)
		{
            Log.WriteDebug("[EMPTY.ASPX][LogoutHelper] started");
			m_Connector.LogOut(instanceId);
            if (WebServicesEnvironment.Singleton.WSSettings.AllowManualLogon)
			{
                if (showLoginControl)
                {
                    TORVODEXSessionVariables.Instance.LoginControlIsVisible = true;
                    TORVODEXSessionVariables.Instance.ShowLogin = true;
                    LoginControl1.Visible = true;
                }
			}
			else
			{
				ShowErrorMessage(Resources.Strings.LABEL_INFO_MESSAGE_NO_MANUAL_LOGON, false);
			}
		}

		private void Logout()
		{
			Log.WriteInfo(LogIDs.EmptyLogout);
            LogoutHelper(m_InstanceId, true);
			// IsFirstLogin is cleared only when every one of these holds: NT authentication is
			// used, details are hidden, and exactly one COS, project and report catalog are shown.
			if (m_Connector.useNTAuthentication && !WebServicesEnvironment.Singleton.WSSettings.ShowDetails &&
				WebServicesEnvironment.Singleton.WSSettings.ShowOnlyOneCOS && WebServicesEnvironment.Singleton.WSSettings.ShowOnlyOneProject && 
				WebServicesEnvironment.Singleton.WSSettings.ShowOnlyOneReportCatalog)                 
			{
				TORVODEXSessionVariables.Instance.IsFirstLogin = false;
			}
		}

		private void Shutdown(string instanceId)
		{
			Log.WriteInfo(LogIDs.EmptyShutdown);
            LogoutHelper(instanceId, false);
        }
        		
		private void Restart()
		{
			Log.WriteInfo(LogIDs.EmptyRestart);
			// Registered as a client script block, so doRestart runs when the browser parses this
			// page.
			this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), 
				"callRestart", 
				RESTART_SCRIPT);
		}

		private void ChangePOVSelection()
		{
			Log.WriteInfo(LogIDs.EmptyChangePOVSelection);
			// The POV id is unescaped here, while ControlName in ChangeControlSelection is passed
			// as received.
			string pov = System.Uri.UnescapeDataString(Request.QueryString.Get("POVID"));
			string indexValue = Request.QueryString.Get("Value");
			ChangeSelection(true, pov, indexValue);
		}

		private void ChangeControlSelection()
		{
			Log.WriteInfo(LogIDs.EmptyChangeControlSelection);
			string controlName = Request.QueryString.Get("ControlName");
			string indexValue = Request.QueryString.Get("Value");
			ChangeSelection(false, controlName, indexValue);
		}

		/// <summary>
		/// A new report name gets the session and POV-width parameters; otherwise the current file
		/// name is used bare. For example, r2.htm becomes
		/// ./temp/r2.htm?sessionId=&lt;id&gt;&amp;POVWidth=&lt;w&gt;. The mouse button value is
		/// passed to HandleExtendedAction in its ButtonName argument.
		/// </summary>
		private void ChangeSelection(bool isPov, string controlName, string indexValue)
		{
			string range = Request.QueryString.Get("Range");
			string mousebutton = Request.QueryString.Get("mousebutton");
			string ActionResults = string.Empty;

			string newReport = m_Connector.changeSelection(isPov, controlName, indexValue, m_InstanceId, ref ActionResults);

			if ( !string.IsNullOrEmpty(newReport) )
			{
				newReport = newReport + "?sessionId=" + Session.SessionID + 
					"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth;
			}
			else
			{
				//Do not load CurrentReportGUID in case of POV changes
				newReport = m_Connector.CurrentReportFileName;
			}

			// A script replaces the report frame only when the extended action produced no
			// response of its own.
			if ( !HandleExtendedAction( ActionResults, mousebutton, range ) )
			{
				Response.Write("<script>\n");
				Response.Write("parent.frames['reportFrame'].document.location.replace ('./" + m_TempFolder +
					"/" + newReport + "');\n");
				Response.Write("</script>");
				Response.End();	
			}			
		}

		private void RenderReport()
		{
			// The render info is cleared as soon as it is read, so a repeated RenderReport request
			// renders the full report instead of refreshing the same cells again.
			string ActionResponse = TORVODEXSessionVariables.Instance.ExtendedActionRenderInfo;

			//Delete ExtendedActionResponse after handling ActionResult
			TORVODEXSessionVariables.Instance.ExtendedActionRenderInfo = string.Empty;

            bool isRenderRegionTypeCellOrCellRange = IsRenderRegionTypeCellOrCellRange(ActionResponse);

            //after wb via save dialog, always complete report shall be rendered
            if (isRenderRegionTypeCellOrCellRange && TORVODEXSessionVariables.Instance.WriteBackBySaveDialogExecuted)
			{
                TORVODEXSessionVariables.Instance.WriteBackBySaveDialogExecuted = false;
                    
                RenderInfo renderInfo = new RenderInfo();
                renderInfo.RenderRegion = RenderRegion.Report;
                string temp = Torvodex.onVision.WebServices.Application.Classes.Util.GetXmlTagString(renderInfo.SerializeToXML(), "RenderInfo");
                ActionResponse = temp;
                isRenderRegionTypeCellOrCellRange = false;
			}
            //Check if Actionresult "<RenderInfo>" requires partial reporting
            if (isRenderRegionTypeCellOrCellRange)
			{
				// The partial refresh answers with plain text of the form RefreshCells?<cells>
				// instead of a script. CellRefreshExecuted tells GoBack to reload the report by
				// its GUID.
				string str = m_Connector.RenderRefreshedCells(ActionResponse, m_InstanceId);
				TORVODEXSessionVariables.Instance.CellRefreshExecuted = true;
				Response.Clear();
				Response.Write("RefreshCells?");
				Response.Write(str);
				Response.End();	
			}
			else
			{
				//Read the "write-back-ActionResult-Data"
				bool ims = TORVODEXSessionVariables.Instance.ImmediateWriteBackExecuted;
                string imd = TORVODEXSessionVariables.Instance.ImmediateWriteBackDirection;
				string imc = TORVODEXSessionVariables.Instance.ImmediateWriteBackCell;

				//Delete Result for next update
                TORVODEXSessionVariables.Instance.ImmediateWriteBackExecuted = false;
				TORVODEXSessionVariables.Instance.ImmediateWriteBackDirection = string.Empty;
				TORVODEXSessionVariables.Instance.ImmediateWriteBackCell = string.Empty;

				string newReport = m_Connector.RenderReport(ActionResponse, ims, imc, imd, m_InstanceId);
				Response.Clear();
				Response.Write("<script>\n");
				Response.Write("parent.frames['reportFrame'].document.location.replace('./" +
					m_TempFolder + "/" + newReport + "');\n");
				Response.Write("</script>");
				Response.End();
			}
		}

		/// <summary>
		/// Chooses how to return to the report. After a cell refresh the report is reloaded by
		/// GUID. Otherwise an existing current file is reused, and with no file a known GUID is
		/// reloaded. When both are null, the redirect points to ./temp/?sessionId=... with no file
		/// name. CellRefreshExecuted is not reset here.
		/// </summary>
		private void GoBack()
		{
            Log.WriteInfo(LogIDs.EmptyExecuteGoBack);
			bool reloadReportGUID = false;

			if (TORVODEXSessionVariables.Instance.CellRefreshExecuted)
			{
				reloadReportGUID = true;
			}
			else if (m_Connector.CurrentReportFileName != null)
			{
				reloadReportGUID = false;
			}
			else if (m_Connector.CurrentReportGUID != null)
			{
				reloadReportGUID = true;
			}

			string reportName = string.Empty;
			if (reloadReportGUID)
			{
				reportName = "./" + m_TempFolder +
					"/" + m_Connector.loadReport(m_Connector.CurrentReportGUID, string.Empty, m_InstanceId) +
					"?sessionId=" + Session.SessionID +
					"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth;
			}
			else
			{
				reportName = "./" + m_TempFolder +
					"/" + m_Connector.CurrentReportFileName +
					"?sessionId=" + Session.SessionID +
					"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth;
			}

			Response.Redirect(reportName);
		}
        
        private bool IsRenderRegionTypeCellOrCellRange(string RenderInfo)
        {
            //If there is no „RenderInfo“, result is false
            //If there is a „RenderInfo“, that has the type „Cell“ an true is returned
            //If there is a „RenderInfo“, that has the type“CellRange“, true is returned
            //If there is a „RenderInfo“ with every other Region false is returned.

            if (string.IsNullOrEmpty(RenderInfo))
            {
                return false;
            }

            // Only the first type element anywhere in the document is read; for example,
            // <RenderInfo><type>2</type></RenderInfo> returns true.
            XmlDocument dom = new XmlDocument();
            dom.XmlResolver = null;
			XmlNode typeNode = null;

            dom.LoadXml(RenderInfo);
            typeNode = dom.SelectSingleNode("//type");

            string renderRegion = typeNode.InnerText;
			if (string.Compare(renderRegion, "1", true) == 0) //CELL
				return true;
			if (string.Compare(renderRegion, "2", true) == 0) //CELL-RANGE
				return true;
		
            return false;
        }

		private bool IsRenderRegionNone(string RenderInfo)
		{
			XmlDocument dom = new XmlDocument();
			dom.XmlResolver = null;
			XmlNode typeNode = null;

			dom.LoadXml(RenderInfo);
			typeNode = dom.SelectSingleNode("//type");
			string renderRegion = typeNode.InnerText;
			if (string.Compare(renderRegion, "0", true) == 0) //NONE
				return true;			
			return false;
		}

		/// <summary>
		/// The range's colons become underscores and an A is prefixed, so range 1:3 gives cell
		/// A1_3. This is passed as ButtonName to HandleExtendedAction. ActionType is parsed as a
		/// base-10 16-bit number.
		/// </summary>
		private void ExecuteDoAction()
		{
            Log.WriteInfo(LogIDs.EmptyExecuteDoAction);
			int actionType = System.Convert.ToInt16(Request.QueryString.Get("ActionType"), 10);
			string range = Request.QueryString.Get("Range");
			string mousebutton = Request.QueryString.Get("mousebutton");

			StringBuilder temp = new StringBuilder(range);	
			temp.Replace(":", "_");
			string cell = "A" + temp.ToString();

			string ActionResults = string.Empty;
			string NewReportName = string.Empty;
			string report = m_Connector.doAction(actionType, range, mousebutton, m_InstanceId, ref ActionResults);
			if (!string.IsNullOrEmpty(report))
			{
				NewReportName = report + "?sessionId=" + Session.SessionID +
						"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth;
			}
			else
			{
				NewReportName = m_Connector.CurrentReportFileName;
			}

			if ( !HandleExtendedAction( ActionResults, cell, range ) )
			{
				// When the connector returned a report, the report frame is reloaded by the
				// current GUID rather than by the returned name. When it returned none, the client
				// receives the plain text DoNothing?.
				if (!string.IsNullOrEmpty(report))
				{
					NewReportName = m_Connector.loadReport(m_Connector.CurrentReportGUID, string.Empty, m_InstanceId) +
						"?sessionId=" + Session.SessionID +
						"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth;
					Response.Write("<script>\n");
					Response.Write("parent.frames['reportFrame'].document.location.replace ('./" + m_TempFolder +
						"/" + NewReportName + "');\n");
					Response.Write("</script>");
					Response.End();	
				}
				else
				{
					Response.Clear();
					Response.Write("DoNothing?");
					Response.End();	
				}
			}
		}

		private void ExecuteButtonClick()
		{
            Log.WriteInfo(LogIDs.EmptyExecuteButtonClick);
			string buttonName = Request.QueryString.Get("ButtonName");
			int buttonMode = int.Parse(Request.QueryString.Get("ButtonMode"));
			string mousebutton = Request.QueryString.Get("mousebutton");
			//for firefox rename mousebutton into 1-left, 2-right (not 0-left,2-right like in IE)
			if (mousebutton != "2")
				mousebutton = "1";
			
			/* In case of a leading button a currently active "WriteBack-Cell" has to be handed over. */
			string immWBCell = string.Empty;
            // A pending immediate write-back cell is handed to the button click and then cleared
            // from session, so RenderReport does not apply it a second time.
            if (!string.IsNullOrEmpty(TORVODEXSessionVariables.Instance.ImmediateWriteBackCell))
			{
				immWBCell = TORVODEXSessionVariables.Instance.ImmediateWriteBackCell;
				 //Reset the variables for "WriteBack"
                 TORVODEXSessionVariables.Instance.ImmediateWriteBackExecuted = false;
				TORVODEXSessionVariables.Instance.ImmediateWriteBackDirection = string.Empty;
				TORVODEXSessionVariables.Instance.ImmediateWriteBackCell = string.Empty;
			}

			string ActionResults = string.Empty;
			string report = m_Connector.doButtonClick(buttonName, mousebutton, buttonMode, immWBCell, m_InstanceId, ref ActionResults);
						
			if ( !HandleExtendedAction( ActionResults, buttonName, null ) )
			{
				Response.Write("<script>\n");
				Response.Write("parent.frames['reportFrame'].document.location.replace ('./" + m_TempFolder +
					"/" + report + "?sessionId=" + Session.SessionID + 
					"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth + "');\n");
				Response.Write("</script>");
				Response.End();	
			}
			Response.End();	
		}

		// _finish can be called to obtain the result of a possibly performed extended action after a job has been executed.
		private void ExecuteFinishJump()
		{
			string buttonName = Request.QueryString.Get("ButtonName");		
			
			// A missing or empty Index becomes -1; any other value must parse as an Int32.
			int index = string.IsNullOrEmpty(Request.QueryString.Get("Index")) ? -1 : 
				System.Convert.ToInt32(Request.QueryString.Get("Index"));

			string ActionResults = string.Empty;
			string report = m_Connector.doFinishJump(buttonName, index, m_InstanceId, ref ActionResults);

			if ( !HandleExtendedAction( ActionResults, buttonName, null ) )
			{
				//ActionExecutionResult (AER) may be empty (e.g. popups or links do not deliver one).
				//          In this case, do nothing (leave current report displayed).
				//--> Otherwise, an unknown command error will be thrown, because an empty Request.QueryString can not be interpreted.
				if (!string.IsNullOrEmpty(report))
				{
					string script = "<script>\n";
					script = script +
						"parent.frames['reportFrame'].location.replace('./" + m_TempFolder + "/" + report +
						"?sessionId=" + Session.SessionID + 
						"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth + "');\n";
					script = script + "</script>";

					Response.Write(script);
					Response.End();	
				}
				else
				{
					Response.Clear();
					Response.Write("DoNothing?");
					Response.End();	
				}
			}

			Response.End();		
		}

		// _finishAction needs to be called as final step when a job has been executed and no more processing is intended
		// and also to obtain the result of an extended action
		private void ExecuteFinishAction()
		{
            Log.WriteInfo(LogIDs.EmptyExecuteFinishAction);
			
			string extendedActionCallerToken = Request.QueryString.Get("Token");
			string action = Request.QueryString.Get("Action");
			
			string actionResults = string.Empty;
			string reportEngineProcessID = null;

			// Stays true unless SelectMember decides otherwise; other actions always reload.
			bool reloadReport=true;

			if(string.Compare(action,"SelectMember")==0)
			{
                // Convert.ToBoolean returns false for a missing value and accepts true or false in
                // any letter case. The report is reloaded after the dialog when this is true or
                // when the dialog closed with OK.
                bool reload = System.Convert.ToBoolean(Request.QueryString.Get("ReloadReportWhenCanceled"));
				actionResults = GetSelectElementResultParameter(reload);
				reloadReport = GetSelectElementReloadParameter(reload);

				//reset 
                ResetSelectElementSessionVariables();
			}
			else if (string.Compare(action, "OpenDialog") == 0)
			{
				reportEngineProcessID = Request.QueryString.Get("EngineId");
				actionResults = GetOpenDialogResultParameter();
			}                 

			string range = Request.QueryString.Get("Range");
			string mousebutton = Request.QueryString.Get("mousebutton");

			// Note: For SelectMemberDialog, doFinishAction will return a string with the form "command|parameter"
			//       command describes e.g. what to do with the report window. The parameter is to tell the
			//       report window what to do (to redirect to that parameter string, to do nothing)

			string ActionResults = string.Empty;
			string NewReportName = m_Connector.doFinishAction(extendedActionCallerToken,actionResults, m_InstanceId, reloadReport, ref ActionResults);

			//get the CellDocumentProcessID used in "CanExecuteCellDocumentExtendedAction"
			if (reportEngineProcessID != null)
			{
                // ArrayList.Remove removes the first matching engine id and does nothing when the
                // id is absent.
                ArrayList validInstances = TORVODEXSessionVariables.Instance.validInstances;
                validInstances.Remove(reportEngineProcessID);	
			}


			//ExecuteFinishAction can result in NewReportName, ActionResults or both containing values indicating what to do
			if ( !HandleExtendedAction( ActionResults, mousebutton, range ) )
			{
				//ActionExecutionResult (AER) may be empty (e.g. popups or links do not deliver one).												
				//          In this case, do nothing (leave current report displayed).
				//--> Otherwise, an unknown command error will be thrown, because an empty Request.QueryString can not be interpreted.
				if (!string.IsNullOrEmpty(NewReportName))
				{
					string NewReport = NewReportName + 
						"?sessionId=" + Session.SessionID +
						"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth;
					// With reload on, the frame loads the returned name without extra parameters.
					// With reload off, it reloads the connector's current file from ./temp/ with
					// the session id only.
					if (reloadReport)
					{
						Response.Write("<script>\n");
						Response.Write("parent.frames['reportFrame'].document.location.replace ('./" + m_TempFolder +
						"/" + NewReportName + "');\n");
						Response.Write("</script>");
						Response.End();	
					}
					else
					{						
						Response.Write("<script>\n");
						Response.Write("parent.frames['reportFrame'].document.location.replace ('./temp/" +
						m_Connector.CurrentReportFileName + "?sessionId=" + Session.SessionID + "');\n");
						Response.Write("</script>");
						Response.End();	
					}
				}
				else
				{
					Response.Clear();
					Response.Write("DoNothing?");
					Response.End();	
				}
			}
		}
		
        /// <summary>
        /// The posted form is handed to the connector. A returned report name gets the session,
        /// POV-width and optional ContinueWB parameters; for example, r3.htm with _querystring a=1
        /// gives r3.htm?sessionId=&lt;id&gt;&amp;POVWidth=&lt;w&gt;&amp;ContinueWB=a=1.
        /// </summary>
        private void ExecuteWriteBack()
        {
            Log.WriteInfo(LogIDs.EmptyExecuteWriteBack);
            String ActionResults = string.Empty;

            string newReport = m_Connector.doWriteBack(Request.Form, m_InstanceId, ref ActionResults);

            if (!string.IsNullOrEmpty(newReport))
            {
                string continueParameter = string.Empty;

                // Request's indexer searches the query string, form fields, cookies and server
                // variables, so _querystring may come from any of these.
                string queryStringValue = Request["_querystring"];

                if (!string.IsNullOrEmpty(queryStringValue))
                {
                    // The value is placed inside a single-quoted JavaScript string in
                    // location.replace, so it is escaped for JavaScript.
                    continueParameter = "&ContinueWB=" + HttpUtility.JavaScriptStringEncode(queryStringValue);
                }

                newReport = newReport + "?sessionId=" + Session.SessionID +
                    "&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth + continueParameter; 
            }
            else
            {
                //Do not load CurrentReportGUID in case of POV changes
                newReport = m_Connector.CurrentReportFileName;
            }

            if (!HandleExtendedAction(ActionResults, null, null))
            {
                Response.Write("<script>\n");
                Response.Write("parent.frames['reportFrame'].document.location.replace ('./" +
                    m_TempFolder + "/" + newReport + "');\n");
                Response.Write("</script>");
                Response.End();
            }            
        }

		/// <summary>
		/// Returns true only after it has written the action's response and ended the request.
		/// Empty action results, or an action that yields no response text, return false so the
		/// caller writes its own response.
		/// </summary>
		private bool HandleExtendedAction(string ActionExecutionResult, string ButtonName, string Range)
		{
			if (string.IsNullOrEmpty(ActionExecutionResult))
			{
				return false;
			}
			string response = GetActionResponse(ActionExecutionResult, ButtonName, Range);
            if (string.IsNullOrEmpty(response))
			{
				return false;
			}
			Response.Clear();
			Response.Write(response);
			Response.End();
			return true;			
		}

		private string GetActionResponse(string ActionExecutionResult, string ButtonName, string Range)
		{
			// The factory picks the ActionResult type from the result text; that object builds the
			// response using the connector, this page, the button name and the range.
			ActionResultFactory actionResultFactory = new ActionResultFactory();
			ActionResult actionResult = actionResultFactory.createActionResult(ActionExecutionResult);
			return actionResult.GetResponse(m_Connector, this, ButtonName, Range);
		}
		
		/// <summary>
		/// Serialises the select-member dialog's outcome, as stored in session, together with the
		/// reload-after-cancel choice.
		/// </summary>
		private string GetSelectElementResultParameter(bool reload)
		{
            SelectMemberResult smr = new SelectMemberResult();
            smr.ClosedWithOk = TORVODEXSessionVariables.Instance.SelectMemberDialogClosedWithOK;
            smr.SelectedMember = TORVODEXSessionVariables.Instance.SelectMemberDialogSelectedMember;
            smr.ReloadReportAfterCancel = reload;

            return smr.Save();                        
		}

		/// <summary>
		/// Returns reload OR ClosedWithOK; for example, reload false with the dialog cancelled
		/// returns false, so the report is not reloaded.
		/// </summary>
		private bool GetSelectElementReloadParameter(bool reload)
		{
			if (!reload)
			{
				if (!TORVODEXSessionVariables.Instance.SelectMemberDialogClosedWithOK)
					return false;
			}
			return true;
		}

		/// <summary>
		/// Clears the dialog's list, OK flag and selected member so that the next FinishAction does
		/// not see this dialog's result.
		/// </summary>
		private void ResetSelectElementSessionVariables()
		{
			//Only reset variables of selectMemberDialog to prevent reloading the report
            TORVODEXSessionVariables.Instance.SelectMemberDialogList = null;
            TORVODEXSessionVariables.Instance.SelectMemberDialogClosedWithOK = false;
            TORVODEXSessionVariables.Instance.SelectMemberDialogSelectedMember = "";
		}

		private string GetOpenDialogResultParameter()
		{
			// The value must parse as a boolean in any letter case. An unparseable value such as
			// yes becomes False. A missing value does not throw, since Convert.ToBoolean returns
			// false for null, and it leaves an empty ActionResult element.
			string actionResult = Request.QueryString.Get("ActionResult");
			// ME-620 The ActionResult is only optional. ArpOlapConnection sends ActionResult to the method Commit.
			// Com Connection uses the given ActionResult
			// and the Query is only updated if the ActionResult is true
			// might be unset if presently there is no active scenario doing WB
			// e.g. in BPS, an unhandled exception was wrongfully thrown...
			try 
			{
				System.Convert.ToBoolean(actionResult);
			} 
			catch (Exception) 
			{
				bool x = false;
				actionResult = x.ToString();
			}
			// this is a fix for the possible reloading of a report that had no chance to
			// be analysed to check for TypeManager-extended-actions and/or metadata anomalies.
			string CellDocEngineId = Request.QueryString.Get("EngineId");
			if (string.IsNullOrEmpty(CellDocEngineId))
			{
				CellDocEngineId = "-1";
			}
			// For example, ActionResult=true with no EngineId gives
			// <OpenDialogResult><ActionResult>true</ActionResult><EngineId>-1</EngineId></OpenDialogResult>;
			// values are inserted as received.
			return "<OpenDialogResult><ActionResult>" + actionResult + "</ActionResult><EngineId>" +
				CellDocEngineId + "</EngineId></OpenDialogResult>";
		}

		/// <summary>
		/// Only logged-in users see the COS password control; otherwise the restart script is
		/// registered.
		/// </summary>
		private void ChangeCOSPassword()
		{
            if (!m_Connector.isUserLogedIn)
            {
                Restart();
                return;
            }
			Log.WriteInfo(LogIDs.EmptyChangeCOSPassword);
			ChangePasswordControl1.Visible = true;			
		}

		/// <summary>
		/// A logged-in user gets the alias-password control with its database list. Otherwise, when
		/// the user cancelled after a failed connection, the CancelNotSkipClicked session entry is
		/// removed, ShowLogin is set, the default instance is logged out and the restart script is
		/// registered; without that cancel, only the restart script is registered.
		/// </summary>
		private void ChangeDbAliasPasswords()
		{
			//Authentication failure in alias-DB
			if (m_Connector.isUserLogedIn)
			{
				Log.WriteInfo(LogIDs.EmptyChangeDbAliasPasswords);
				ChangeAliasPasswordsControl1.Visible = true;
				ChangeAliasPasswordsControl1.loadDatabases();
			}
			else
			{
				// Manage failed alias db authentification when user has logged in $ cancelWasPressed
				bool cancelAfterConnectionFailed = TORVODEXSessionVariables.Instance.CancelAfterConnectionFailed;
                if (cancelAfterConnectionFailed)
                {
                    Log.WriteInfo(LogIDs.EmptyRestart);
                    Session.Remove("CancelNotSkipClicked");

                    TORVODEXSessionVariables.Instance.ShowLogin = true;
                    m_Connector.LogOut("");   //tell Webservice.exe to LogOut				
                    this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "callLogout", RESTART_SCRIPT);
                }
                else
                {
                    Restart();
                }
			}
		}

        /// <summary>
        /// The password control is suppressed when the user skipped after a failed connection. The
        /// skip flag is reset after being read, so only this one request is affected, and an error
        /// while reading it counts as no skip.
        /// </summary>
        private void ShowChangePasswordControl()
        {
            bool isSkipActionAllowed = true;
            try
            {
                if (TORVODEXSessionVariables.Instance.SkipAfterConnectionFailed)
                {
                    isSkipActionAllowed = false;
                }
            }
            catch (Exception e)
            {
                Log.WriteDebug(e);
                isSkipActionAllowed = true;
            }

            TORVODEXSessionVariables.Instance.SkipAfterConnectionFailed = false;
            
            if (isSkipActionAllowed)
            {
                ChangePasswordControl1.Visible = true;	
            }
        }

		/// <summary>
		/// The connector builds the export file, and the download name is cleaned and encoded per
		/// browser type. For example, Sales: Q1/2 becomes Sales Q12, and URL-encoding turns that
		/// into Sales+Q12. TransmitFile sends the file from disk and the request then ends.
		/// </summary>
		private void ExportToExcel()
		{
            Log.WriteInfo(LogIDs.EmptyExportToExcel);
			string reportName = Request.QueryString.Get("ReportName");
			string scriptfile = m_Connector.GetExportToExcelContent(reportName, m_InstanceId);
			reportName = EliminateSomeChars(reportName);
			if (m_Connector.BrowserType(Request.ServerVariables).StartsWith("MSIE"))
			{
				//Encode UTF-8 in the URL format (FF uses charset="utf-8" at client-side to support correct display of Umlaut chars)
				reportName = System.Web.HttpUtility.UrlEncode(reportName);
			}
			if (m_Connector.BrowserType(Request.ServerVariables).IndexOf("NS;") > -1)
			{
				reportName = reportName.Replace(" ", "+");
			}
			Response.Clear();
			Response.Buffer = true;

			Response.Charset = "utf-8";//Set utf-8 character set to support Umlaut and other special chars
			
			Response.AddHeader("Content-Disposition", "attachment; filename=" + reportName + ".xls");
			Response.ContentType = "application/download";
			Response.TransmitFile(scriptfile);
			Response.End();
			
		}

		/// <summary>
		/// Reads DocumentName, FileExtension, Data and ExportType from the export info saved in
		/// session. An empty cleaned name becomes _. Type 4 sends Data as a PDF file path, type 0
		/// opens the HTML/MHT export window, and every other value is sent as a download.
		/// </summary>
		private void ExportReport()
		{
            Log.WriteInfo(LogIDs.EmptyExportToExcel);
            XmlDocument dom = new XmlDocument();
            dom.XmlResolver = null;
			XmlNode providedInfo = null;
			//get the DocumentName and modify it
			string documentName = string.Empty;
			string fileExtension = string.Empty;
			string data = string.Empty;
			string exportType = string.Empty; //HTML/MHT, XML

			dom.LoadXml(TORVODEXSessionVariables.Instance.ExtendedActionExportReportInfo);
			providedInfo = dom.SelectSingleNode("//DocumentName");
			documentName = this.ModifyDocumentName(m_Connector, providedInfo.InnerText);
			if (string.IsNullOrEmpty(documentName))
				documentName = "_";
			providedInfo = dom.SelectSingleNode("//FileExtension");
			fileExtension = providedInfo.InnerText;
			providedInfo = dom.SelectSingleNode("//Data");
			data = providedInfo.InnerText;
			providedInfo = dom.SelectSingleNode("//ExportType");
			exportType = providedInfo.InnerText;
			if (string.Compare(exportType, "4" /*'PDF'*/, true) == 0)
			{
				ExportPdfExportType(documentName, fileExtension, data);
			}
			else if (string.Compare(exportType, "0"/*'HTML, MHT'*/, true) == 0)
			{
				ExportHtmlExportType(documentName, fileExtension, data, exportType);
			}
			else //"1"/*XML*/ & "2"/*CSV*/ & "3"/*PDF*/
			{
				ExportXmlExportType(documentName, fileExtension, data, exportType);
			}
			
		}

		/// <summary>
		/// Applies the same cleaning and per-browser encoding as ExportToExcel, so both exports
		/// produce download names the same way.
		/// </summary>
		private string ModifyDocumentName(TORVODEXConnector connector, string inputString)
		{
			string documentName = inputString;//ActionResultData
			//Remove special characters like <>/:\"? which cause the throw of Win32.exceptions
			documentName = this.EliminateSomeChars(documentName);
			if (connector.BrowserType(Request.ServerVariables).StartsWith("MSIE"))
			{
				//Encode UTF-8 in the URL format (FF uses charset="utf-8" at client-side to support correct display of Umlaut chars)
				documentName = System.Web.HttpUtility.UrlEncode(documentName);
			}
			if (connector.BrowserType(Request.ServerVariables).IndexOf("NS;") > -1)
			{
				documentName = documentName.Replace(" ", "+");
			}
			return documentName;
		}

		/// <summary>
		/// Removes the characters &lt; &gt; / : \ " ? from the name; for example, a&lt;b&gt;?c
		/// gives abc.
		/// </summary>
		private string EliminateSomeChars(string s)
		{
			return s.Replace("<", "").Replace(">", "").Replace("/", "").Replace(":", "").Replace("\\", "").Replace("\"", "").Replace("?", "");
		}

		/// <summary>
		/// The third argument is the Data value from the export info, used as the path of the file
		/// written to the response; the download name is documentName.fileExtension.
		/// </summary>
		private void ExportPdfExportType(string documentName, string fileExtension, string fileName)
		{
			Response.Clear();
			Response.Buffer = true;
			Response.Charset = "utf-16";
			Response.AddHeader("Content-Disposition", "attachment; filename=" + documentName + "." + fileExtension);
			Response.ContentType = "application/pdf";
			Response.WriteFile(fileName);
			Response.End();
		}

		/// <summary>
		/// The connector writes the export content, and its returned file name is passed to
		/// ExportReport.aspx with a leading dot. The registered script opens that page in a window
		/// named ExportReport, sets hasToRenderReport to false, and reloads the report frame.
		/// </summary>
		private void ExportHtmlExportType(string documentName, string fileExtension, string data, string exportType)
		{
			//this method is only called when the transmission type is "HTML & MHT"
			string newFileName = m_Connector.GetExportReportContent(documentName, fileExtension, data, m_InstanceId);
			string queryString = "fileName=." + 
											newFileName + 
											"&documentName=" + documentName +
											"&fileExtension=" + fileExtension;
			string ExportReportAspx = m_Connector.WebPath + "Forms/" + "ExportReport.aspx?" + queryString;
			string webpageLocation = "./temp/";
			string script;
			// An existing current report file is reused with the session id only; otherwise the
			// report is reloaded by GUID with the session and POV-width parameters.
			if(File.Exists("./temp/" + m_Connector.CurrentReportFileName))
				webpageLocation = webpageLocation + m_Connector.CurrentReportFileName +
					"?sessionId=" + Session.SessionID;
			else
			{
				webpageLocation = webpageLocation +
					m_Connector.loadReport(
											m_Connector.CurrentReportGUID, 						
											string.Empty, m_InstanceId) +
							"?sessionId=" + Session.SessionID + 
							"&POVWidth=" + m_Connector.RepositorySettings.MinimumPOVWidth;
			}
			script = "<script language=\"javascript\">\n" +
				"var QueryString = encodeURI(\"" +
				ExportReportAspx +
				"\") ;\n" +
				"window.open( QueryString, 'ExportReport');\n" +
				"hasToRenderReport = false;\n" +
				"parent.frames['reportFrame'].document.location.replace ('" +
				webpageLocation + "');\n" +
				"</script>\n";
			this.Page.ClientScript.RegisterClientScriptBlock(this.GetType(), "load_mht", script);
		}

		private void ExportXmlExportType(string documentName, string fileExtension, string data, string exportType)
		{
            // The file produced by the connector is sent as an attachment named
            // documentName.fileExtension, and the request then ends.
            string newFileName = m_Connector.GetExportReportContent(documentName, fileExtension, data, m_InstanceId);
            
            Response.Clear();
			Response.Buffer = true;
			Response.Charset = "utf-16";
			Response.AddHeader("Content-Disposition", "attachment; filename=" + documentName + "." + fileExtension);
			Response.ContentType = "application/download";
			Response.TransmitFile(newFileName);
			Response.End();
		}

		#endregion
	}
}
