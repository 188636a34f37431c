/*
 * Checks a user's credentials against the ICE report file chosen by guid. On success it returns
 * the workbook's RecalculationOption as XML and stores the credentials, guid and local path in
 * session for the later handlers. A failed check ends the request with an exception carrying a
 * localized message.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;

using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using Dorveren.ZALVOTIA.Web.Controls;
using Dorveren.ZALVOTIA.Web.Utils;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.Web.Handlers.Validate
{
    public class ValidateIceUserHandler : HandlerBase
    {
        private static ISSLog s_log = new SSLog(typeof(ValidateIceUserHandler));

        public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response)
        {
            String username = request.Form["username"];
            String password = request.Form["password"];
            String guid = request["guid"];

            String fullPath = new ReportFileManager().GetFullReportFileName(guid, ReportFileManager.ReportFileType.ICE);
            s_log.Debug("Local Executive Report file path: " + fullPath);

            RecalculationOption option = null;
            // TryLoadWorkBook reports success through its return value and fills option through
            // ref, and option is used only after a true result.
            bool isValidateSuccess = ICEFileParser.TryLoadWorkBook(fullPath, username, password, ref option);

            if (!isValidateSuccess)
            {
                // {0} in the localized text is replaced by the user name. The session is not
                // written on this path, so values from an earlier validation remain.
                String message = WebUtils.GetLocalisedValue(typeof(ValidationPopUp), "Message.IdleTestFailed").Replace("{0}", username);
                s_log.Debug(message);
                throw new Exception(message);
            }

            String optionXml = XmlUtils.ToXml(option);
            s_log.Debug("Convert Object to XML successfully!");

            // Put report info into session
            session[USERNAME_SESSION_KEY] = username;
            session[PASSWORD_SESSION_KEY] = password;
            session[GUID_SESSION_KEY] = guid;
            session[FILE_SESSION_KEY] = fullPath;

            // Output response
            response.ContentType = "text/xml";
            response.Write(optionXml);
        }
    }
}
