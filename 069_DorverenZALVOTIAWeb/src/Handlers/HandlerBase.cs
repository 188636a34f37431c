/*
 * Base for the handlers that ActionHandler creates by reflection. It fixes the session keys that
 * the upload page and the handlers share, and holds the User that ActionHandler sets before
 * calling AcceptControl.
 */
using System.Security.Principal;
using System.Web;
using System.Web.SessionState;

namespace Dorveren.ZALVOTIA.Web.Handlers {

	public abstract class HandlerBase {

		public static readonly string USERNAME_SESSION_KEY = "ZALVOTIAWeb.Username.Session.Key";
		public static readonly string PASSWORD_SESSION_KEY = "ZALVOTIAWeb.Password.Session.Key";
		public static readonly string OPTION_SESSION_KEY = "ZALVOTIAWeb.Option.Session.Key";
		public static readonly string GUID_SESSION_KEY = "ZALVOTIAWeb.Guid.Session.Key";
		public static readonly string FILE_SESSION_KEY = "ZALVOTIAWeb.File.Session.Key";
		public static readonly string ITEM_SESSION_KEY = "ZALVOTIAWeb.Item.Session.Key";

		public IPrincipal User { get; set; }

		public abstract void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response);
	}
}
