/*
 * Sends the report file at the session's path itself as an attachment, with its length, binary
 * transfer encoding and a generic octet-stream content type.
 */
using System.IO;
using System.Web;
using System.Web.SessionState;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.Web.Handlers.Extract {

	public class DownloadXlsResultHandler : HandlerBase {

		private static ISSLog s_log = new SSLog(typeof(DownloadXlsResultHandler));

		public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
			string fileName = (string) session[FILE_SESSION_KEY];

			// A missing file makes file.Length throw FileNotFoundException in the log line, before
			// any header is written, so ActionHandler reports it as a 500.
			FileInfo file = new FileInfo(fileName);

			s_log.Debug("Ready to download file: [name=" + file.Name + ",length=" + file.Length + ",url=" + file.FullName + "]");
			response.AddHeader("Content-Disposition", "attachment;filename=" + file.Name);
			response.AddHeader("Content-Length", file.Length.ToString());
			response.AddHeader("Content-Transfer-Encoding", "binary");
			response.ContentType = "application/octet-stream";
			response.WriteFile(file.FullName);
			response.Flush();
			response.End();
		}
	}
}
