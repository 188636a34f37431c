/*
 * Runs the handler class that configuration names for this request. The execCode parameter is
 * looked up in appSettings to get a type name, and that type is created from this assembly. The
 * new object gets the page user and then its AcceptControl is called with the session, request and
 * response. Any failure other than an ended response is logged and returned as a 500 plain-text
 * message.
 */
using System;
using System.Configuration;
using System.Reflection;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.Web {

	public class ActionHandler : PageBase {

		private static ISSLog s_log = new SSLog(typeof(ActionHandler));

		protected void Page_Load(object sender, EventArgs e) {
			string execCode = Request["execCode"];
			try {
				// Get handler class name
				string className = ConfigurationManager.AppSettings[execCode];

				// Get handler type and method
				Assembly assembly = Assembly.GetExecutingAssembly();
				// The setting must hold the full, namespace-qualified type name. An unknown name
				// yields null here, and the next line then fails into the 500 path.
				Type type = assembly.GetType(className);
				MethodInfo method = type.GetMethod("AcceptControl");

				// Invoke handler method
				object handler = Activator.CreateInstance(type);
				type.GetProperty("User").SetValue(handler, Page.User, null);
				object[] parameters = new object[] { Session, Request, Response };
				method.Invoke(handler, parameters);
			} catch (System.Threading.ThreadAbortException) {
				// A handler that ends the response (Response.End) has finished the request.
				throw;
			} catch (Exception ex) {
				s_log.Error("Failed to handle execCode: " + execCode, ex);
				Response.StatusCode = 500;
				Response.ContentType = "text/plain";
				if (ex is SSException) {
					SSException ssx = (SSException) ex;
					Response.Write(ssx.UserMessage);
				} else {
					// MethodInfo.Invoke wraps a handler's exception in TargetInvocationException,
					// so the inner message is the handler's own text.
					Exception innerException = ex.InnerException;
					if (innerException != null && !string.IsNullOrEmpty(innerException.Message)) {
						Response.Write(innerException.Message);
					} else {
						Response.Write(ex.Message);
					}
				}
			}
		}
	}
}
