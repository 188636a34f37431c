/*
 * Deletes the temporary report files for the upload GUID stored in the session. With no GUID it
 * only logs and returns, so the request still ends without an error.
 */
using System.Web;
using System.Web.SessionState;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.Web.Handlers.Extract {

	public class CleanTempFilesHandler : HandlerBase {

		private static ISSLog s_log = new SSLog(typeof(CleanTempFilesHandler));

		public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
			string guid = (string) session[GUID_SESSION_KEY];
			
			if (!string.IsNullOrEmpty(guid)) {
				ReportFileCleaner.DeleteTempFiles(guid);
			} else {
				s_log.Debug("The guid is null or empty");
			}
		}
	}
}
