using Torvodex.onVision.WebServices;
using System;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.WebControls.WebParts;
using System.Web.UI.HtmlControls;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	///   Represents default.aspx page in TorvodexOw.
	/// </summary>
	public partial class Default : System.Web.UI.Page
	{
		/// <summary>
		///   Invoked when Default.aspx loaded.
		/// </summary>
		/// <param name = "sender">Sender object.</param>
		/// <param name = "e">Event argument containing all the user Input.</param>
		protected void Page_Load(object sender, EventArgs e)
		{
			try
			{


				Log.WriteDebug("Entering default.aspx Page_Load()");

				//if Sso integration is enabled check for CAS user session
				if (Cas.Singleton.IsDorverenSsoEnabled())
				{
					Cas.Singleton.LoginToCas();
				}

                // Login is shown when ShowLogin is absent or is exactly "1". Any other value hides
                // it.
                if (Request.QueryString.Get("ShowLogin") == null || (Request.QueryString.Get("ShowLogin") == "1"))
				{
					TORVODEXSessionVariables.Instance.ShowLogin = true;
				}
				else
				{
					TORVODEXSessionVariables.Instance.ShowLogin = false;
				}

				Log.WriteDebug("Leaving default.aspx Page_Load()");

				// In case of external web.config based Direct reports hook
				if (Request.QueryString.Get("Directlink") == "1" || Request.QueryString.Get("Directlink") == "true")
				{
					if (Request.QueryString.Get("ShowLogin") == "1")
					{
						TORVODEXSessionVariables.Instance.ShowLogin = true;
					}
					else
					{
						TORVODEXSessionVariables.Instance.ShowLogin = false;
					}

					string id = (Request.QueryString.Get("InstanceId")).ToString();
					// The comparison ignores case, so "NEW" and "New" also request a new instance.
					if (string.Compare(Request.QueryString.Get("InstanceId"),"new",true) == 0)
					{
						TORVODEXSessionVariables mySessionVariables = (TORVODEXSessionVariables)Session["mySessionVariables"];
						System.Collections.ArrayList validInstances = mySessionVariables.validInstances;

						// The search starts one past the number of known instances and skips
						// numbers in use. Example: if the valid instances are "1" and "3", it
						// starts at 3, which is taken, and settles on 4.
						int x = validInstances.Count + 1;
						while (validInstances.Contains(x.ToString()))
							x++;
						//if the id is new check for already connected isntances "new"

						id = x.ToString();
						// The chosen number is passed to the page script as the global
						// g_InstanceId.
						Response.Write("<script type=\"text/javascript\">g_InstanceId=" + id + ";</script>\n");
					}


				}
				else if (TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.isMISOVWEBAlive() == false && TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.isUserLogedIn == true)
				{
					// Execute the logout if the CurrentTorvodexConnector exe is not alive and userlogged in
					TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.LogOut(null);
				}
			}
			catch (System.Exception ex)
			{
				// Exceptions are only logged, so the page still renders when a query parameter or
				// the session state is missing.
				Log.WriteDebug(ex);
			}
		}

		/// <summary>
		///   Initializes the page.
		/// </summary>
		/// <param name = "e">Event argument.</param>
		protected override void OnInit(EventArgs e)
		{
			// Components are set up before base initialization raises the Init event.
			InitializeComponent();
			base.OnInit(e);
		}

		private void InitializeComponent()
		{
		}
	}
}
