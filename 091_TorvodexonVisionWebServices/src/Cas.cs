using System.Configuration;
using System.Web;

namespace Torvodex.onVision.WebServices
{
	/// <summary>
	/// Sign-on through the central authentication service (CAS) of the Dorveren single sign-on, switched on by
	/// the web.config setting "DorverenSsoEnabled". The CAS server is a sign-in service that is not rebuilt
	/// here: with the setting off (the default) the web client logs on with its own credentials.
	/// </summary>
	public sealed class Cas
	{
		private static readonly Cas s_Singleton = new Cas();

		private Cas()
		{
		}

		public static Cas Singleton
		{
			get { return s_Singleton; }
		}

		public bool IsDorverenSsoEnabled()
		{
			bool enabled;
			return bool.TryParse(ConfigurationManager.AppSettings["DorverenSsoEnabled"], out enabled) && enabled;
		}

		/// <summary>Sends the browser to the CAS login (setting "CasLoginUrl") unless the session has a CAS user.</summary>
		public void LoginToCas()
		{
			HttpContext context = HttpContext.Current;
			if (context.Session["CasUser"] != null)
				return;
			string loginUrl = ConfigurationManager.AppSettings["CasLoginUrl"];
			context.Response.Redirect(loginUrl + "?service=" + HttpUtility.UrlEncode(context.Request.Url.AbsoluteUri));
		}

		/// <summary>The user CAS signed on (session "CasUser").</summary>
		public string GetDorverenUserName()
		{
			return HttpContext.Current.Session["CasUser"] as string;
		}

		/// <summary>The proxy ticket CAS issued for the repository logon (session "CasProxyTicket").</summary>
		public string GetProxyTicket()
		{
			return HttpContext.Current.Session["CasProxyTicket"] as string;
		}
	}
}
