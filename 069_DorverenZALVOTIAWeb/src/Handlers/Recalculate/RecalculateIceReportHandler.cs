/*
 * Recalculates an uploaded report and publishes the results to SharePoint. Request flags and the
 * session's credentials, file path and GUID feed an ICEFileExecutor run. Each output format set in
 * the options then has its files sent through PublishToSharePoint, which impersonates the request
 * user. A failed run throws before anything is published, while a failed publish is only logged.
 */
using System;
using System.Web;
using System.Web.SessionState;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.SharePoint.Publish;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using Dorveren.ZALVOTIA.Web.Utils;
using LansaRio.Common.Util.Logging;
using System.Collections.Generic;
using Dorveren.ZALVOTIA.Web.Controls;
using Dorveren.ZALVOTIA.Web.Models;

namespace Dorveren.ZALVOTIA.Web.Handlers.Recalculate {

	public class RecalculateIceReportHandler : HandlerBase {
		
		private static ISSLog s_log = new SSLog(typeof(RecalculateIceReportHandler));

		public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
			bool isVersionEnabled = WebUtils.ConvertToBoolean(request["isVersionEnabled"]);
			bool isVBClientOperated = WebUtils.ConvertToBoolean(request["isVBClientOperated"]);
			string versionType = request["versionType"];
			string fileLocation = request["fileLocation"];
			string fileName = request["fileName"];

			string visionUser = (string) session[USERNAME_SESSION_KEY];
			string visionPasswd = (string) session[PASSWORD_SESSION_KEY];
			string fileSite = (string) session[FILE_SESSION_KEY];
			string guid = (string) session[GUID_SESSION_KEY];
			SharePointListItem item = (SharePointListItem) session[ITEM_SESSION_KEY];

			RecalculationOption recalcOption = null;

			// Calls from the VB client always post the options as XML. Web calls reuse the option
			// object in the session and fall back to the XML only when none is stored.
			if (isVBClientOperated) {
				s_log.Debug("Recalculate from VB application, ready to restore XML...");
				string optionXml = HttpUtility.UrlDecode(request["optionXml"]);
				recalcOption = (RecalculationOption) XmlUtils.ToObject(optionXml, typeof(RecalculationOption));
				s_log.Debug("Restore XML to Object successfully!");
			} else {
				s_log.Debug("Recalculate from Web application, ready to get from session...");
				recalcOption = (RecalculationOption) session[OPTION_SESSION_KEY];
				if (recalcOption == null) {
					s_log.Debug("No option in session, ready to restore XML...");
					string optionXml = HttpUtility.UrlDecode(request["optionXml"]);
					recalcOption = (RecalculationOption) XmlUtils.ToObject(optionXml, typeof(RecalculationOption));
					s_log.Debug("Restore XML to Object successfully!");
				} else {
					s_log.Debug("Get Object from session successfully!");
				}
			}

			recalcOption.VisionUser = visionUser;
			recalcOption.VisionPassword = visionPasswd;

			// The local base name drops the extension, and the remote name is plain concatenation,
			// so fileLocation must end with its separator. For example, D:\w\g1\sales.rpt with
			// fileLocation Reports/ and fileName sales publishes D:\w\g1\sales.pdf to
			// Reports/sales.pdf.
			int suffixSlash = fileSite.LastIndexOf(".");
			string localFile = fileSite.Substring(0, suffixSlash);
			string remoteUrl = fileLocation + fileName;

			// Recalculate the report and generate the ICE file with all other artifacts
			bool executed = ICEFileExecutor.TryExecute(fileSite, recalcOption);
			if (!executed) {
				string msg = WebUtils.GetLocalisedValue(typeof(ValidationPopUp), "Message.IdleTestFailed").Replace("{0}", visionUser);
				s_log.Debug(msg);
				throw new Exception(msg);
			}
			
			PublishOption option = PublishOption.MINOR_VERSION;
			
			// Without versioning the remote file is overwritten. With versioning, versionType
			// chooses the publish option.
			if (isVersionEnabled) {
				option = WebUtils.GetPublishOption(versionType);
			} else {
				option = PublishOption.OVERWRITE;
			}
			
			// Publish the generated ICE file into specified remote site
			if ((recalcOption.OutputFormats & OutputFormat.ICE) == OutputFormat.ICE) {
				List<string> suffixes = new List<string>() {"ice", "xls", "xlsx", "doc", "docx", "pdf"};
				ReportFileManager fileMgr = new ReportFileManager();
				fileMgr.ZipICEFileExecutionArtifacts(guid, suffixes);
				PublishToSharePoint(localFile, remoteUrl, "zip", option);
			}

			if ((recalcOption.OutputFormats & OutputFormat.PDF) == OutputFormat.PDF) {
				PublishToSharePoint(localFile, remoteUrl, "pdf", option);
			}

			// All four office extensions are attempted, and each one that fails to publish is
			// logged while the rest still go.
			if ((recalcOption.OutputFormats & OutputFormat.MS_Office) == OutputFormat.MS_Office) {
				PublishToSharePoint(localFile, remoteUrl, "doc", option);
				PublishToSharePoint(localFile, remoteUrl, "xls", option);
				PublishToSharePoint(localFile, remoteUrl, "docx", option);
				PublishToSharePoint(localFile, remoteUrl, "xlsx", option);
			}
		}

		private void PublishToSharePoint(String local, String remote, String suffix, PublishOption option) {
			String localUrl = local + "." + suffix;
			String remoteUrl = remote + "." + suffix;
			try {
				// Publishing runs as the request's Windows identity, and Undo in finally restores
				// the worker identity even if Publish throws. A User without a WindowsIdentity
				// makes the cast throw, which is logged like a failed publish.
				System.Security.Principal.WindowsImpersonationContext context = ((System.Security.Principal.WindowsIdentity) User.Identity).Impersonate();
				try {
					PublishHelper publisher = new PublishHelper();
					publisher.Publish(remoteUrl, localUrl, option);
				} finally {
					context.Undo();
				}
			} catch (Exception ex) {
				s_log.Error("Failed to publish file: [localFile=" + localUrl + ",remoteUrl=" + remoteUrl + ",publishOption=" + option.ToString() + "]", ex);
			}
		}
	}
}
