/*
 * Recalculates a workbook already held on the server, then optionally publishes the result to
 * SharePoint. AcceptControl takes the publishing flags and the target location from the request.
 * Everything else comes from session: the credentials, guid and local path written by the validate
 * handlers, the ExcelExecuteOption stored by StoreXlsDataHandler, and the SharePointListItem
 * stored under ITEM_SESSION_KEY. After ExcelMacroExecutor.RecalculteExcel runs on the local file,
 * each publish goes through PublishToSharePoint, which impersonates the caller's Windows identity
 * and logs any failure instead of rethrowing it.
 */
using System;
using System.Security.Principal;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;

using LansaRio.Common.Util.Logging;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.ExcelPlugin;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using Dorveren.ZALVOTIA.Web.Models;
using Dorveren.ZALVOTIA.Web.Utils;
using Dorveren.ZALVOTIA.SharePoint.Publish;

namespace Dorveren.ZALVOTIA.Web.Handlers.Recalculate {
    public class RecalculateXlsReportHandler : HandlerBase {

        #region Constants

        private static ISSLog s_log = new SSLog(typeof(RecalculateXlsReportHandler));

        #endregion

        #region Methods

        /// <summary>
        /// The session must already hold every key read below. A missing entry becomes a null that
        /// fails at its first dereference: fullPath and option always, and item only when a publish
        /// uses it.
        /// </summary>
        public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
            // Request parameters
            Boolean isLiveReport = WebUtils.ConvertToBoolean(request["isLiveReport"]);
            Boolean isLiveReportVersionEnabled = WebUtils.ConvertToBoolean(request["isLiveReportVersionEnabled"]);
            String liveReportVersionType = request["liveReportVersionType"];
            Boolean isStaticDataCopy = WebUtils.ConvertToBoolean(request["isStaticDataCopy"]);
            Boolean isStaticDataCopyVersionEnabled = WebUtils.ConvertToBoolean(request["isStaticDataCopyVersionEnabled"]);
            String staticDataCopyVersionType = request["staticDataCopyVersionType"];
            Boolean isXlsFormat = WebUtils.ConvertToBoolean(request["isXlsFormat"]);
            Boolean isPdfFormat = WebUtils.ConvertToBoolean(request["isPdfFormat"]);
            String fileLocation = request["fileLocation"];
            String fileName = request["fileName"];

            // Session attributes
            String userName = (String)session[USERNAME_SESSION_KEY];
            String password = (String)session[PASSWORD_SESSION_KEY];
            String fullPath = (String)session[FILE_SESSION_KEY];
            String guid = (String)session[GUID_SESSION_KEY];
            SharePointListItem item = (SharePointListItem)session[ITEM_SESSION_KEY];

            // The cast needs the object stored by StoreXlsDataHandler. StoreIceDataHandler writes
            // a RecalculationOption under the same key, so the Excel store must be the last write
            // before this call. The session credentials replace any on the option before it runs.
            ExcelExecuteOption option = (ExcelExecuteOption)session[OPTION_SESSION_KEY];
            option.VisionUser = userName;
            option.VisionPassword = password;

            // Strips the last extension to get a base path, so C:\data\a1.xls gives C:\data\a1,
            // and PublishToSharePoint re-adds a suffix. A path with no dot makes LastIndexOf
            // return -1, and Substring then throws.
            int startIndex = fullPath.LastIndexOf(".");
            String local = fullPath.Substring(0, startIndex);

            // Recalculate report
            String remote = fileLocation + fileName;
            // Recalculation runs on the file at fullPath, which has the same base path the
            // publishes below read from. remote is fileLocation and fileName joined with no
            // separator added.
            new ExcelMacroExecutor().RecalculteExcel(fullPath, option);

            // Publish to SharePoint if required
            if (isLiveReport) {
                // The live report defaults to OVERWRITE, and only an enabled version flag lets the
                // requested version type choose another option.
                PublishOption publishOption = PublishOption.OVERWRITE;
                if (isLiveReportVersionEnabled) {
                    publishOption = WebUtils.GetPublishOption(liveReportVersionType);
                }
                        
                // The live copy goes back to the item's own URL with its extension removed and
                // item.Extension re-added, so lib/report.xlsx becomes lib/report, then "." plus
                // Extension.
                int secondCut = item.Url.LastIndexOf(".");
                String liveRemote = item.Url.Substring(0, secondCut);
                PublishToSharePoint(local, liveRemote, item.Extension, publishOption);
            }

            if (isStaticDataCopy) {
                PublishOption dataCopyPublishOption = PublishOption.OVERWRITE;
                if (isStaticDataCopyVersionEnabled) {
                    dataCopyPublishOption = WebUtils.GetPublishOption(staticDataCopyVersionType);
                } else {
                    // Unlike the live report, a data copy without versioning publishes as
                    // NEW_VERSION, so the OVERWRITE set above is replaced on both branches.
                    dataCopyPublishOption = PublishOption.NEW_VERSION;
                }

                // The two formats are independent: both, either or neither may be published, each
                // to the same remote base name.
                if (isXlsFormat) {
                    PublishToSharePoint(local, remote, item.Extension, dataCopyPublishOption);
                }

                if (isPdfFormat) {
                    // Publishes the file found at the local base path with a .pdf suffix, under
                    // the remote base name with the same suffix.
                    PublishToSharePoint(local, remote, "pdf", dataCopyPublishOption);
                }

            }

        }

        /// <summary>
        /// Both locations are built as base + "." + suffix, so callers pass the suffix without a
        /// leading dot.
        /// </summary>
        private void PublishToSharePoint(String local, String remote, String suffix, PublishOption option) {
            String localLocation = local + "." + suffix;
            String remoteLocation = remote + "." + suffix;
            try {
                // Publishing runs as the caller's Windows identity. If the identity is not a
                // WindowsIdentity, the cast throws and lands in the catch below like any publish
                // error.
                WindowsImpersonationContext context = ((WindowsIdentity)User.Identity).Impersonate();
                try {
                    new PublishHelper().Publish(remoteLocation, localLocation, option);
                } finally {
                    // Undo in finally puts the thread back on its previous identity even when
                    // Publish throws.
                    context.Undo();
                }
            } catch (Exception e) {
                // Errors are logged and swallowed, so the remaining publishes still run and the
                // client gets no error response.
                s_log.Error("Failed to publish file: [localFile=" + localLocation + ",remoteUrl=" + remoteLocation + ",publishOption=" + option.ToString() + "]", e);
            }
        }

        #endregion

    }

}
