using System;
using System.IO;
using System.Security.Principal;
using System.Text;
using System.Web;
using Dorveren.ZALVOTIA.SharePoint.Publish;
using Dorveren.ZALVOTIA.Web.Handlers;
using Dorveren.ZALVOTIA.Web.Models;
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
				string reportFileName = Request["ReportFileName"];
				string fileName = Path.GetFileName(reportFileName);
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
				Session[HandlerBase.ITEM_SESSION_KEY] = GetSourceItem(reportFileName, fileName);
			} catch (Exception ex) {
				s_log.Error("Failed to upload file", ex);
			}
		}

		/// <summary>
		/// The report's item: its name and the address it is sent under, with the versioning of its library
		/// when that address is in SharePoint (else None). It is the source that a live report is published
		/// over, whose extension its data copies take and whose versioning CheckSourceVersion answers.
		/// </summary>
		private SharePointListItem GetSourceItem(string url, string fileName) {
			SharePointListItem item = new SharePointListItem { FileName = fileName, Url = url };
			try {
				WindowsImpersonationContext context = ((WindowsIdentity) User.Identity).Impersonate();
				try {
					item.VersionType = new PublishHelper().RetrieveVersionType(url.Substring(0, url.LastIndexOf('/') + 1));
				} finally {
					context.Undo();
				}
			} catch (Exception ex) {
				s_log.Debug("The report file is not in SharePoint: " + url + " (" + ex.Message + ")");
			}
			return item;
		}
	}
}
