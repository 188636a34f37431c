/*
 * Reads typed values and a set of h-prefixed form fields from HTTP requests for the IRequestHelper
 * contract. The typed query-string readers fall back to false or 0 when a key is missing or
 * unparsable, so callers cannot tell absence from an explicit false or 0. The h-field and JSONP
 * readers do not use a request argument; they fetch the current request from the
 * IHttpContextHelper registered in ServiceLocator.
 */
using System;
using System.Web;
using Dorveren.BI.ApplicationStudio.WebServices.DataContracts.Services;

namespace Torvodex.onVision.WebServices.Services
{
    public class RequestHelper : IRequestHelper
    {
        private const string REQUEST_HNUMBER = "hNumber";
        private const string REQUEST_HCULTURE = "hCulture";
        private const string REQUEST_HDATE = "hDate";
        private const string REQUEST_HCURRENCY = "hCurrency";
        private const string REQUEST_HARRAY = "hArray";
        private const string REQUEST_HTIMESHIFT = "hTimeshift";
        private const string REQUEST_JSONP_CALLBACK = "callback";

        public string GetHostName(HttpRequest request)
        {
            return request.Url.Host;
        }

        public int GetPort(HttpRequest request)
        {
            return request.Url.Port;
        }

        public string GetVirtualDirectory(HttpRequest request)
        {
            // For /app/page.aspx the split gives an empty first entry, then app, then page.aspx,
            // so index 1 is the first path segment, app.
            string[] absolutPath = request.Url.AbsolutePath.Split('/');

            return absolutPath[1];
        }

        public bool GetBool(HttpRequest request, string key)
        {
            bool result;

            // A failed Boolean.TryParse leaves result false, and that is what is returned when the
            // integer parse also fails.
            if (Boolean.TryParse(request.QueryString.Get(key), out result) == false)
            {
                int intResult;
                if (Int32.TryParse(request.QueryString.Get(key), out intResult))
                {
                    // Any non-zero integer counts as true: 1 and -5 give true, 0 gives false, and
                    // yes or a missing key give false.
                    result = Convert.ToBoolean(intResult);
                }
            }

            return result;
        }

        public int GetInt(HttpRequest request, string key)
        {
            int result = 0;
            Int32.TryParse(request.QueryString.Get(key), out result);
            return result;
        }

        public string GetString(HttpRequest request, string key)
        {
            return request.QueryString.Get(key);
        }

        public string GetHNumber(HttpRequest request)
        {
            IHttpContextHelper httpContextHelper = ServiceLocator.Instance.GetService<IHttpContextHelper>();
            // Read from the posted form, not the query string, and from the request the context
            // helper returns rather than from the request parameter.
            return httpContextHelper.GetRequest().Form.Get(REQUEST_HNUMBER);
        }

        public string GetHCulture(HttpRequest request)
        {
            IHttpContextHelper httpContextHelper = ServiceLocator.Instance.GetService<IHttpContextHelper>();
            return httpContextHelper.GetRequest().Form.Get(REQUEST_HCULTURE);
        }

        public string GetHDate(HttpRequest request)
        {
            IHttpContextHelper httpContextHelper = ServiceLocator.Instance.GetService<IHttpContextHelper>();
            return httpContextHelper.GetRequest().Form.Get(REQUEST_HDATE);
        }

        public string GetHCurrency(HttpRequest request)
        {
            IHttpContextHelper httpContextHelper = ServiceLocator.Instance.GetService<IHttpContextHelper>();
            return httpContextHelper.GetRequest().Form.Get(REQUEST_HCURRENCY);
        }

        public string GetHArray(HttpRequest request)
        {
            IHttpContextHelper httpContextHelper = ServiceLocator.Instance.GetService<IHttpContextHelper>();
            return httpContextHelper.GetRequest().Form.Get(REQUEST_HARRAY);
        }

        public string GetHTimeshift(HttpRequest request)
        {
            IHttpContextHelper httpContextHelper = ServiceLocator.Instance.GetService<IHttpContextHelper>();
            return httpContextHelper.GetRequest().Form.Get(REQUEST_HTIMESHIFT);
        }

        public bool ContainsParam(HttpRequest request, string key)
        {
            // Params covers the query string, form, cookies and server variables, so a key found
            // in any of them counts.
            var obj = request.Params[key];
            if (obj == null)
            {
                return false;
            }
            return true;
        }

        public bool ContainsJSONPCallbackParam()
        {
            IHttpContextHelper httpContextHelper = ServiceLocator.Instance.GetService<IHttpContextHelper>();
            // Unlike ContainsParam, only the query string is checked for the callback key.
            return httpContextHelper.GetRequest().QueryString[REQUEST_JSONP_CALLBACK] != null;
        }

        public string GetJSONPCallbackParam()
        {
            IHttpContextHelper httpContextHelper = ServiceLocator.Instance.GetService<IHttpContextHelper>();
            return httpContextHelper.GetRequest().QueryString[REQUEST_JSONP_CALLBACK];
        }
    }
}
