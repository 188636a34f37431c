/*
 * Runs an ICE recalculation on the session's report file. The options are read from the
 * URL-decoded optionXml parameter and given the session's username and password.
 * ICEFileExecutor.TryExecute then runs them, after which the execution artifacts stored under the
 * session GUID are zipped with no suffix list.
 */
using System;
using System.Web;
using System.Web.SessionState;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using Dorveren.ZALVOTIA.Web.Utils;
using LansaRio.Common.Util.Logging;
using Dorveren.ZALVOTIA.Web.Controls;

namespace Dorveren.ZALVOTIA.Web.Handlers.Extract {

	public class ExtractIceReportHandler : HandlerBase {
		
		private static ISSLog s_log = new SSLog(typeof(ExtractIceReportHandler));

		public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
			string visionUser = (string) session[USERNAME_SESSION_KEY];
			string visionPasswd = (string) session[PASSWORD_SESSION_KEY];
			string fileName = (string) session[FILE_SESSION_KEY];
			string guid = (string) session[GUID_SESSION_KEY];

			string optionXml = HttpUtility.UrlDecode(request["optionXml"]);
			RecalculationOption recalcOption = (RecalculationOption) XmlUtils.ToObject(optionXml, typeof(RecalculationOption));
			recalcOption.VisionUser = visionUser;
			recalcOption.VisionPassword = visionPasswd;
			s_log.Debug("Restore XML to Object successfully!");

			bool executed = ICEFileExecutor.TryExecute(fileName, recalcOption);
			// A false result becomes an exception whose localised message has {0} replaced by the
			// username. ActionHandler sends that message back, and nothing is zipped.
			if (!executed) {
				string msg = WebUtils.GetLocalisedValue(typeof(ValidationPopUp), "Message.IdleTestFailed").Replace("{0}", visionUser);
				s_log.Debug(msg);
				throw new Exception(msg);
			}

			ReportFileManager reportFileManager = new ReportFileManager();
			reportFileManager.ZipICEFileExecutionArtifacts(guid, null);
		}
	}
}
