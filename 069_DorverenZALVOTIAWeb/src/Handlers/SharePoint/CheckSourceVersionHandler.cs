/*
 * Writes, as plain text, the VersionType name carried by the SharePoint item held in session, or
 * VersionType.None when no item is stored.
 */
using System.Web;
using System.Web.Security;
using System.Web.SessionState;

using LansaRio.Common.Util.Logging;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.SharePoint.Publish;
using Dorveren.ZALVOTIA.Web.Utils;
using Dorveren.ZALVOTIA.Web.Models;

namespace Dorveren.ZALVOTIA.Web.Handlers.SharePoint {
    public class CheckSourceVersionHandler : HandlerBase {

        #region Methods

        public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
            SharePointListItem item = (SharePointListItem)session[ITEM_SESSION_KEY];
            response.ContentType = "text/plain";
            // No lookup is made against SharePoint here. The answer is whatever the session item
            // held when it was stored.
            if (item == null) {
                response.Write(VersionType.None.ToString());
            } else {
                response.Write(item.VersionType.ToString());
            }
        }

        #endregion

    }

}
