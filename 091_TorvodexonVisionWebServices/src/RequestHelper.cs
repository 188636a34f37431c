/*
 * Static helpers over HTTP query strings: one reports whether any parameter is present, and the
 * other rebuilds a query string from only the toolbar button parameters. The static constructor
 * fills the list of button names once, in upper case. Lookups upper-case each key before
 * comparing, so tfpdf and TFPDF both match.
 */
using System;
using System.Collections.Generic;
using System.Text;

namespace Torvodex.onVision.WebServices
{
    internal static class RequestHelper
    {
        #region Constructors

        static RequestHelper()
        {
            buttonParameters = new List<string>();
            buttonParameters.Add("tfBack".ToUpper());
            buttonParameters.Add("tfChangePW".ToUpper());
            buttonParameters.Add("tfEditAlias".ToUpper());
            buttonParameters.Add("tfExcel".ToUpper());
            buttonParameters.Add("tfLogoff".ToUpper());
            buttonParameters.Add("tfPDF".ToUpper());
            buttonParameters.Add("tfPrintFolder".ToUpper());
            buttonParameters.Add("tfHelp".ToUpper());
            buttonParameters.Add("tfWriteback".ToUpper());
            buttonParameters.Add("tfScheduleTasks".ToUpper());
            buttonParameters.Add("DisableButtons".ToUpper());

        }

        #endregion

        #region static members
        private static List<string> buttonParameters;
        #endregion


        /// <summary>
        /// Indicates, if the url contains any query string parameters.
        /// </summary>
        public static bool UrlParameterAvailable(System.Web.HttpRequest request)
        {
            return (request.QueryString.Count > 0);
        }


        /// <summary>
        /// Method to extract only the toolbar button controls out of the url string (httprequest). 
        /// </summary>
        public static string GetToolBarButtonControlParametersOnly(System.Collections.Specialized.NameValueCollection nameValueCollection)
        {
            if (nameValueCollection == null) { return string.Empty; }

            var sb = new StringBuilder(string.Empty);

            //copy the nameValueCollection into this buffer
            for (int index = 0; index < nameValueCollection.Count; index++)
            {
                // Null keys are skipped; NameValueCollection allows them for query values given
                // without a name.
                string key = nameValueCollection.AllKeys[index];
                if (key != null && buttonParameters.Contains(key.ToUpper()))
                {
                    // Keys keep their original case, and Get joins repeated values with commas;
                    // for tfPDF=1 and tfhelp=0 among other keys, the result is tfPDF=1&tfhelp=0.
                    sb.Append(nameValueCollection.AllKeys[index] + "=" + nameValueCollection.Get(index) + "&");
                }
            }

            // cut the last "&" off.
            string buttons = sb.ToString();
            // Removes the trailing ampersand; when nothing matched, the string is empty and is
            // returned as is.
            if (buttons.LastIndexOf("&") > 0)
            {
                buttons = buttons.Substring(0, buttons.Length - 1);
            }

            return buttons;
        }

    }
}
