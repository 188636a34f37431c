using System;
using System.IO;
using System.Text;
using System.Web;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.Web {

	public class FileUploadDispatcher : System.Web.UI.Page {

		private static ISSLog s_log = new SSLog(typeof(FileUploadDispatcher));

		protected string _success = "false";
		protected string _guid;

		protected void Page_Load(object sender, EventArgs e) {
			try {
				HttpFileCollection files = Request.Files;
				string fileName = Path.GetFileName(Request["ReportFileName"]);
				s_log.Debug("Received report file name to store: " + fileName);
				HttpPostedFile content = Request.Files[0];
				Stream stream = content.InputStream;
				byte[] encodedContent = new byte[stream.Length];
				stream.Read(encodedContent, 0, encodedContent.Length);
				s_log.Debug("Read file data successfully!");
				byte[] contentBytes = Convert.FromBase64String(Encoding.UTF8.GetString(encodedContent));
				s_log.Debug("Decode file data successfully!");

				ReportFileManager mgr = new ReportFileManager();
				_guid = mgr.StoreReportFileIntoLocal(contentBytes, fileName);
				s_log.Debug("Store file on local disk successfully, guid: " + _guid);
				_success = "true";
			} catch (Exception ex) {
				s_log.Error("Failed to upload file", ex);
			}
		}
	}
}
