/*
 * Builds the location of a localized help file and returns it as plain text. The location joins
 * three parts: the configured help directory, a language folder that GetCurrentLanguage picks from
 * the thread culture, and the file name configured for the requested help code. The list of
 * supported languages is read from configuration once and kept in a static field for all later
 * requests.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Web;
using System.Web.Security;
using System.Web.SessionState;

using LansaRio.Common.Util.Logging;
using Dorveren.ZALVOTIA.Web.Utils;

namespace Dorveren.ZALVOTIA.Web.Handlers.Tool {

    public class ShowHelpHandler : HandlerBase {

        #region Constants

        private static ISSLog s_log = new SSLog(typeof(ShowHelpHandler));
        /// <summary>
        /// Null until the first GetCurrentLanguage call fills it. It holds lower-case codes in
        /// their configured order, and its first entry is the fallback language.
        /// </summary>
        private static List<String> languages = null;
        #endregion

        #region Methods

        public override void AcceptControl(HttpSessionState session, HttpRequest request, HttpResponse response) {
            String code = request["code"];
            try {
                // Calculate current language
                String baseUrl = ConfigurationManager.AppSettings["help.file.directory"];
                // a help code names one of the settings keys "help.<page>" (web.config)
                String file = code != null && code.StartsWith("help.", StringComparison.Ordinal) ? ConfigurationManager.AppSettings[code] : null;
                String lang = GetCurrentLanguage();
                // With directory /help, language en_us and a code that maps to intro.htm, the path
                // is /help/en_us/intro.htm. A code without the help. prefix leaves file null,
                // which concatenates as empty, so the path ends in a slash.
                String path = baseUrl + "/" + lang + "/" + file;

                // Write it back
                response.ContentType = "text/plain";
                response.Write(path);
            } catch (Exception ex) {
                s_log.Error("Failed to show help: " + code);
                throw ex;
            }
        }

        /// <summary>
        /// The culture name is lower-cased and its hyphens become underscores before matching, so
        /// de-DE becomes de_de. If de_de is not configured, the part before the first underscore
        /// (de) is tried, and after that the first configured language. An empty list makes
        /// languages[0] throw, and a missing help.support.languages setting fails at Split.
        /// </summary>
        private String GetCurrentLanguage() {
            if (languages == null) {
                languages = new List<String>();
                // Empty entries from stray separators are skipped, so "en;DE_de;" yields en and
                // de_de.
                String[] langs = ConfigurationManager.AppSettings["help.support.languages"].Split(new char[]{';'});
                foreach (String lang in langs) {
                    if (!String.IsNullOrEmpty(lang)) {
                        languages.Add(lang.ToLower());
                    }
                }
            }

            String currentLang = System.Threading.Thread.CurrentThread.CurrentCulture.Name.ToLower().Replace("-", "_");
            if (languages.Contains(currentLang)) {
                return currentLang;
            } else {
                String oneLangCode = currentLang.Split(new Char[] { '_' })[0];
                if (languages.Contains(oneLangCode)) {
                    return oneLangCode;
                } else {
                    return languages[0]; // Use default language
                }
            }
        }

        #endregion
    }

}
