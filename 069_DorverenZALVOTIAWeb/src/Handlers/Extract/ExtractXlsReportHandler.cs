/*
 * Extracts data from the session's report file through ExcelMacroExecutor. It uses an
 * ExcelExecuteOption read from the URL-decoded optionXml parameter. Any failure, including
 * malformed XML, propagates to ActionHandler.
 */
using System.Web;
using System.Web.SessionState;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.ExcelPlugin;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.Web.Utils;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.Web.Handlers.Extract {

	public class ExtractXlsReportHandler : HandlerBase {
		
		private static ISSLog s_log = new SSLog(typeof(ExtractXlsReportHandler));

		public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
			string visionUser = (string) session[USERNAME_SESSION_KEY];
			string visionPasswd = (string) session[PASSWORD_SESSION_KEY];
			string srcFile = (string) session[FILE_SESSION_KEY];

			string optionXml = HttpUtility.UrlDecode(request["optionXml"]);
			ExcelExecuteOption exec = (ExcelExecuteOption) XmlUtils.ToObject(optionXml, typeof(ExcelExecuteOption));
			// The credentials come from the session and replace whatever the posted XML set.
			exec.VisionUser = visionUser;
			exec.VisionPassword = visionPasswd;
			s_log.Debug("Restore XML to Object successfully!");

			ExcelMacroExecutor executor = new ExcelMacroExecutor();
			executor.ExtractExcel(srcFile, exec);
		}
	}
}
