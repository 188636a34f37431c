/*
 * This is the Excel counterpart of ValidateIceUserHandler. It resolves the XL report file for the
 * guid and lets ExcelFileParser.LoadExcelFileInfo read its ExcelExecuteOption with the supplied
 * credentials. It then writes that option back as XML and stores the credentials, guid and path in
 * session for RecalculateXlsReportHandler.
 */
using System;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;

using LansaRio.Common.Util.Logging;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.ExcelPlugin;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using Dorveren.ZALVOTIA.Web.Utils;

namespace Dorveren.ZALVOTIA.Web.Handlers.Validate {
    public class ValidateXlsUserHandler : HandlerBase {

        #region Constants

        private static ISSLog s_log = new SSLog(typeof(ValidateXlsUserHandler));

        #endregion

        #region Methods

        public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
            String username = request.Form["username"];
            String password = request.Form["password"];
            String guid = request["guid"];

            String fullPath = new ReportFileManager().GetFullReportFileName(guid, ReportFileManager.ReportFileType.XL);
            s_log.Debug("Local MS Office Excel file path: " + fullPath);
            // There is no explicit failure branch here. If LoadExcelFileInfo throws, the request
            // ends before anything is written to session.
            ExcelExecuteOption option = ExcelFileParser.LoadExcelFileInfo(fullPath, username, password);

            String optionXml = XmlUtils.ToXml(option);
            s_log.Debug("Convert Object to XML successfully!");

            // Put report info into session
            session[USERNAME_SESSION_KEY] = username;
            // The password stays in session because RecalculateXlsReportHandler copies it onto the
            // option as VisionPassword.
            session[PASSWORD_SESSION_KEY] = password;
            session[GUID_SESSION_KEY] = guid;
            session[FILE_SESSION_KEY] = fullPath;

            // Output response
            response.ContentType = "text/xml";
            response.Write(optionXml);
        }

        #endregion
    }

}
