/*
 * Looks up, through PublishHelper and under the caller's Windows identity, which VersionType
 * applies to the URL in the path request parameter, and writes the type's name back as plain text.
 * Failures are logged with the path and then rethrown to the caller.
 */
using System;
using System.Security.Principal;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;

using LansaRio.Common.Util.Logging;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.SharePoint.Publish;
using Dorveren.ZALVOTIA.Web.Utils;

namespace Dorveren.ZALVOTIA.Web.Handlers.SharePoint {
    public class CheckVersionHandler : HandlerBase {

        #region Constants

        private static ISSLog s_log = new SSLog(typeof(CheckVersionHandler));

        #endregion

        #region Methods

        public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
            String path = request["path"];
            try {
                // Impersonation covers only the lookup. Undo in finally restores the previous
                // identity even if the lookup throws, and the response is written after that.
                WindowsImpersonationContext context = ((System.Security.Principal.WindowsIdentity)User.Identity).Impersonate();
                VersionType type;
                try {
                    type = new PublishHelper().RetrieveVersionType(path);
                } finally {
                    context.Undo();
                }

                response.ContentType = "text/plain";
                response.Write(type.ToString());
            } catch (Exception ex) {
                // The exception goes back to the caller rather than into this log entry.
                s_log.Error("Failed to check version for url: " + path);
                throw ex;
            }
        }

        #endregion

    }

}
