/*
 * Deserializes a RecalculationOption from the URL-decoded optionXml request value and stores it in
 * session under OPTION_SESSION_KEY, replacing any option already there. This is the XML shape that
 * ValidateIceUserHandler writes out.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;

using LansaRio.Common.Util.Logging;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.Web.Utils;

namespace Dorveren.ZALVOTIA.Web.Handlers.Recalculate {
    public class StoreIceDataHandler : HandlerBase {

        #region Constants

        private static ISSLog s_log = new SSLog(typeof(StoreIceDataHandler));

        #endregion

        #region Methods

        public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
            String optionXml = HttpUtility.UrlDecode(request["optionXml"]);
            // The result must be a RecalculationOption, or the cast throws and the session is left
            // unchanged.
            RecalculationOption option = (RecalculationOption)XmlUtils.ToObject(optionXml, typeof(RecalculationOption));
            s_log.Debug("Restore XML to Object successfully!");

            session[OPTION_SESSION_KEY] = option;
        }

        #endregion

    }

}
