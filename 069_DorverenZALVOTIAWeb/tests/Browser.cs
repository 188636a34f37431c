/*
 * Drives the web application over HTTP for tests, as one browser session would. Post sends a
 * URL-encoded form, Upload sends a multipart form with one file, and Get fetches a page. All three
 * go through Send, which attaches the instance's cookie container. That way a cookie set by one
 * answer goes out with the next request. HTTP error statuses come back as an Answer rather than an
 * exception, so tests can assert on them.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Web;

namespace Dorveren.ZALVOTIA.Web.Tests
{
    /// <summary>One user's session with the web application: keeps its cookies.</summary>
    internal sealed class Browser
    {
        /// <summary>
        /// Shared by every request of this instance; a new Browser starts with no cookies and so
        /// with no session.
        /// </summary>
        private readonly CookieContainer _cookies = new CookieContainer();
        /// <summary>
        /// Page names are appended to this text as they are, so the two must join into a valid URL.
        /// </summary>
        private readonly string _site;

        internal Browser(string site)
        {
            _site = site;
        }

        internal sealed class Answer
        {
            internal int Status;
            internal byte[] Body;
            /// <summary>
            /// Decodes the body as UTF-8 on each read, whatever charset the response declared.
            /// </summary>
            internal string Text { get { return Encoding.UTF8.GetString(Body); } }
        }

        internal Answer Post(string page, params string[] nameValues)
        {
            StringBuilder form = new StringBuilder();
            // nameValues alternates names and values. With an odd count the last name has no value
            // and is dropped: ("a", "1", "b") sends only "a=1".
            for (int i = 0; i + 1 < nameValues.Length; i += 2)
            {
                if (form.Length > 0) form.Append('&');
                // UrlEncode escapes "&" and "=", so a value cannot split into further pairs.
                form.Append(HttpUtility.UrlEncode(nameValues[i])).Append('=').Append(HttpUtility.UrlEncode(nameValues[i + 1]));
            }
            // An empty form still goes out as a POST with a zero-length body, because the byte
            // array passed on is not null.
            return Send(page, "application/x-www-form-urlencoded", Encoding.UTF8.GetBytes(form.ToString()));
        }

        /// <summary>Posts a form with one file, as a browser's file upload does.</summary>
        internal Answer Upload(string page, string fieldName, string fileName, byte[] content, params string[] nameValues)
        {
            // A new GUID boundary keeps the delimiter from turning up inside the file content,
            // where it would end the part early.
            string boundary = "----" + Guid.NewGuid().ToString("N");
            MemoryStream body = new MemoryStream();
            // Part headers are written as UTF-8 text, while the file content is written as raw
            // bytes between them.
            Action<string> write = s => { byte[] b = Encoding.UTF8.GetBytes(s); body.Write(b, 0, b.Length); };
            for (int i = 0; i + 1 < nameValues.Length; i += 2)
                write("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + nameValues[i] + "\"\r\n\r\n" + nameValues[i + 1] + "\r\n");
            // Field names and the file name are written unescaped, so they must contain no quote
            // or line break.
            write("--" + boundary + "\r\nContent-Disposition: form-data; name=\"" + fieldName + "\"; filename=\"" + fileName + "\"\r\nContent-Type: application/octet-stream\r\n\r\n");
            body.Write(content, 0, content.Length);
            // The closing delimiter ends in two dashes, and the CRLF before it belongs to the
            // delimiter, not to the file content.
            write("\r\n--" + boundary + "--\r\n");
            return Send(page, "multipart/form-data; boundary=" + boundary, body.ToArray());
        }

        internal Answer Get(string page)
        {
            return Send(page, null, null);
        }

        private Answer Send(string page, string contentType, byte[] body)
        {
            // page is joined to the site as text, so it may carry a query string.
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(_site + page);
            request.CookieContainer = _cookies;
            // 120000 ms is two minutes for each request.
            request.Timeout = 120000;
            if (body != null)
            {
                // Only a body makes the request a POST; Get passes null, and the request stays a
                // GET.
                request.Method = "POST";
                request.ContentType = contentType;
                // The length is set before the request stream is opened, so the body is sent with
                // a fixed length.
                request.ContentLength = body.Length;
                using (Stream s = request.GetRequestStream()) s.Write(body, 0, body.Length);
            }
            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)request.GetResponse();
            }
            catch (WebException e)
            {
                // Failures without a response, such as a refused connection or a timeout, are
                // rethrown. Statuses such as 404 or 500 carry a response and are returned as an
                // Answer.
                if (e.Response == null) throw;
                response = (HttpWebResponse)e.Response;
            }
            using (response)
            using (Stream s = response.GetResponseStream())
            using (MemoryStream m = new MemoryStream())
            {
                // The body is copied in full before the response is disposed, so the Answer holds
                // no open stream.
                s.CopyTo(m);
                return new Answer { Status = (int)response.StatusCode, Body = m.ToArray() };
            }
        }
    }
}
