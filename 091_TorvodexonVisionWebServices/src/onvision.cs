/*
 * Sets the loading label on every load. When the query string has keys, it registers a startup
 * script that redirects to default.aspx if there are no repository settings. Otherwise, depending
 * on history and framing, the script goes to a direct report link, an error page, or empty.aspx
 * carrying the original query string.
 */
using System;

namespace Torvodex.onVision.WebServices
{
	public class onvision : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlForm form1;

		protected System.Web.UI.WebControls.Label lbl_Loading;

		protected void		Page_Load			(	object		sender,		System.EventArgs		e	)
		{
			TORVODEXConnector torvodexConnector = TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
			if ( Request.QueryString.HasKeys() )
			{
				string str2Display = "<script>\n";

				if ( torvodexConnector.RepositorySettings == null )
				{
					// No user logged in...
					str2Display += "parent.location.replace (\"default.aspx\");\n";
				}
				else
				{
					// The onvision.aspx was called with GET-Parameters
					str2Display += "if ( history.length <= 1 && self==top)";
					// With the line before, the emitted script enters this block when the window
					// has at most one history entry and is not framed; otherwise the else branch
					// forwards to empty.aspx.
					str2Display += "{";
					if ( torvodexConnector.RepositorySettings.EnableMultiTabbedBrowsing == true )
					{ // TabbedBrowsing is enabled...
						// JavaScriptStringEncode keeps the LoadReport value from breaking out of
						// the quoted JavaScript string.
						str2Display += "this.location.replace (\"default.aspx?Directlink=true&InstanceId=new&ReportGUID=" + System.Web.HttpUtility.JavaScriptStringEncode(Request.QueryString.Get("LoadReport")) + "\");\n";
					}
					else
					{ // TabbedBrowsing is disabled... --> show the related error message!
						string errorMessage = Server.UrlEncode(Resources.Strings.ERROR_ENABLEMULTITABBEDBROWSSING);
						string errorMessagePage = "empty.aspx?showErrorMessage=" + errorMessage;
						str2Display += "this.location.replace (\"" + errorMessagePage + "\");";
					}
					str2Display += "} else {";
					str2Display += "this.location.replace (\"empty.aspx?" + Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryString(Request)+ "\");";
					str2Display += "}\n";
				}

				str2Display += "</script>\n";

				this.Page.ClientScript.RegisterStartupScript(this.GetType(), "startup", str2Display);
			}
            
            lbl_Loading.Text	= Resources.Strings.DL_LoadingText;
		}
	}
}
