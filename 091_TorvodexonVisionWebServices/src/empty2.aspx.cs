/*
 * Sets the page's loading label to the localized DL_LoadingText resource on every load, postback
 * or not.
 */
using System;

namespace Torvodex.onVision.WebServices
{
	public class empty2 : System.Web.UI.Page
	{
		protected System.Web.UI.HtmlControls.HtmlHead Head1;
		protected System.Web.UI.HtmlControls.HtmlForm form1;
		protected System.Web.UI.WebControls.Label lbl_Loading;

		protected void Page_Load( object sender, System.EventArgs e )
		{
			lbl_Loading.Text		= Resources.Strings.DL_LoadingText;
		}
	}
}
