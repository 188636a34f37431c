using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Globalization;
using System.Web;
using System.Xml.Serialization;
using System.IO;
using System.Security;
using System.Web.UI.WebControls;
using System.Web.UI;

using ICSharpCode.SharpZipLib.Zip;

namespace Torvodex.onVision.WebServices.Application.Classes
{
  public static class Util
  {
    public static string GetQueryString(HttpRequest request)
    {
      if (request == null)
      {
        return null;
      }

      // Url.Query keeps the leading "?"; this strips it, so "?a=1" becomes "a=1".
      if (request.Url.Query.StartsWith("?"))
      {
        return request.Url.Query.Remove(0, 1);
      }

      return request.Url.Query;
    }

    /// <summary>
    /// returns an escaped string i.e. these strings may not contain the given quote-mark
    /// </summary>
    /// <param name="quotMark">for example " or '</param>
    /// <param name="data">can be null</param>
    /// <returns></returns>
    public static string EscapeStringParameter(char quotMark, string data)
    {
      if (string.IsNullOrEmpty(data))
      {
        return data;
      }

      // Any other quote character returns the data unchanged.
      if (quotMark != '\'' && quotMark != '"')
      {
        return data;
      }

      // first escape character '\'
      string result = data.Replace(@"\", @"\\");
      // now escape character quotMark
      result = result.Replace(quotMark.ToString(), @"\" + quotMark.ToString());

      return result;
    }

    /// <summary>
    /// Escape string for JS usage. 
    /// </summary>
    /// <param name="jsString"></param>
    /// <returns>Returns escaped string.</returns>
    public static string EscapeJSString(string jsString)
    {
      string escaped = jsString.Replace(@"\", @"\\");
      escaped = escaped.Replace(@"'", @"\'").Replace("\"", "\\\"");

      return escaped;
    }

    public static string GetRootUrl()
    {
      string strUrl = HttpContext.Current.Request.Url.AbsoluteUri;

      // Cuts the query string from the absolute URL; a URL with no "?" is returned whole.
      int nQueryStart = strUrl.IndexOf("?");

      if (nQueryStart == -1)
      {
        return strUrl;
      }

      return strUrl.Substring(0, nQueryStart);
    }

    public static string convertUTF8StringToBase64(string s)
    {
      return Convert.ToBase64String(Encoding.UTF8.GetBytes(s));
    }

    public static string convertFromBase64ToUTF8String(string base64String)
    {
      byte[] utf8Bytes = Convert.FromBase64String(base64String);

      return Encoding.UTF8.GetString(utf8Bytes);
    }

    /// <summary>
    /// Returns the first start tag through the first end tag, tags included, or empty. The match is
    /// an exact text match, so a tag with attributes is not found.
    /// </summary>
    public static string GetXmlTagString(string xml, string tagName)
    {
      // parameters correct?
      if (string.IsNullOrEmpty(xml)) return string.Empty;

      string startTag = "<" + tagName + ">";
      string endTag = "</" + tagName + ">";

      int indexStart = xml.IndexOf(startTag);

      // start tag found
      if (indexStart > -1)
      {
        // look after end tag
        int indexEnd = xml.IndexOf(endTag);
        if (indexEnd > -1)
        {
          // Adds the end tag's length, name plus "</>" (3 characters). For example, for "a", the
          // text "<a>x</a>" gives start 0, end 4 + 4 = 8.
          indexEnd += (tagName.Length + 3);
          int outputLength = indexEnd - indexStart;

          // get substring, including tags
          return xml.Substring(indexStart, outputLength);
        }
      }

      // return empty string if methods fails
      return string.Empty;
    }
   /// <summary>
    /// converts a string to a cdata xml string 
    /// </summary>
    /// <param name="value"></param>
    /// <returns>cdata string</returns>
    public static string toCDATA(string value)
    {
      if (value == null)
        return "<![CDATA[]]>";
      return "<![CDATA[" + value + "]]>";
    }
        /// <summary>
    /// Reads HttpRequest queary string for given value. 
    /// HttpServerUtility.UrlDecode() is called before returning the string. 
    /// HttpServerUtility.urlDecode() can be called before calling 
    /// HttpRequest.QueryString.Get() since QueryString.Get() alread 
    /// calls UrlDecode on its results.
    /// </summary>
    /// <param name="request"></param>
    /// <param name="query"></param>
    /// <returns>Decoded value</returns>
    public static string GetQueryStringValue(
      HttpServerUtility server,
      HttpRequest request,
      string query)
    {
      try
      {
        // HttpServerUtility.urlDecode() could be called before calling 
        // HttpRequest.QueryString.Get() since QueryString.Get() alread 
        // calls UrlDecode on its results. But this causes the and(&) value to get decoded automatically,
        // which gives invalid xml and toolbar items are not displayed.           
        return server.UrlDecode(request.QueryString.Get(query));
        
      }
      catch (Exception e)
      {
        Log.WriteDebug(e);
        throw e;
      }
    }

    /// <summary>
    /// Serializes object to string of xml.
    /// </summary>
    /// <param name="obj"></param>
    /// <returns></returns>
    private static string SerializeObject(Object obj)
    {
      try
      {
        StringBuilder sb = new StringBuilder();
        StringWriter sw = new StringWriter(sb);
        XmlSerializer serializer = new XmlSerializer(obj.GetType());
        serializer.Serialize(sw, obj);
        return sb.ToString();
      }
      catch (System.Exception e)
      {
        Log.WriteDebug(e);
        return null;
      }
    }
    public static String toTag(String tag, String content)
    {
      if (String.IsNullOrEmpty(tag))
        return String.Empty;

      // Content is not escaped; a null or empty tag yields an empty string.
      return "<" + tag + ">" + content + "</" + tag + ">";
    }
    public static bool IsNumericValue(string value)
     {
       bool retval;
       Double dummy;
       // Accepts any number style in invariant culture, so "1,000" and "1e3" both count as
       // numeric.
       retval = Double.TryParse(value,
                                NumberStyles.Any,
                                NumberFormatInfo.InvariantInfo,
                                out dummy);
       return retval;
     }
    /// <summary>
    /// Scales by 3.937 and rounds; for example, 10 gives 39. That is hundredths of an inch, not
    /// whole inches.
    /// </summary>
    public static int ConvertMillimetersToInches(int millimeters)
    {
        double onevalueFortwoDecimals = 3.937;
        return (int)Math.Round((float)millimeters * onevalueFortwoDecimals);

    }
    /// <summary>
    /// Inverse of the above; for example, 39 / 3.937 rounds to 10.
    /// </summary>
    public static int ConvertInchesToMillimeters(int inches)
    {
        double onevalueFortwoDecimals = 3.937;
        return (int)Math.Round((float)inches / onevalueFortwoDecimals);
    }
    /// <summary>
    /// If the html's length is 0, return null; otherwise, replace the 
    /// spaces to &nbsp; which will be accpted by IE 7
    /// </summary>
    /// <param name="value">actual string</param>
    /// <returns>the new string</returns>
    public static string EncodeSpaces(string value)
    {
        if (string.IsNullOrEmpty(value))
            return string.Empty;
        return value.Replace(" ", "&nbsp;");
    }
    public static bool IsIPadDevice()
    {
        // Throws when the request sends no User-Agent.
        return HttpContext.Current.Request.UserAgent.ToLower().Contains("ipad");
    }
    /// <summary>
    /// Counts the file entries in the zip and returns -1 on any error. A missing zip gives 0.
    /// </summary>
    static public int NumberOfFilesInZipFile(string DirectoryPathName, string ZipFileName)
    {
        int count = 0;
        try
        {
            string pathName = DirectoryPathName + "/" + ZipFileName;
            if (File.Exists(pathName))
            {
                // The stream is closed only on success; an exception skips the Close call.
                ZipInputStream zipStream = new ZipInputStream(File.OpenRead(pathName));
                ZipEntry entry;
                while ((entry = zipStream.GetNextEntry()) != null)
                {
                    if (entry.IsFile)
                    {
                        count++;
                    }
                }

                // close stream
                zipStream.Close();
            }
        }
        catch (Exception)
        {
            count = -1;
        }
        return count;
    }
    /// <summary>
    /// Writes every file entry to the same PdfFileName, so with several entries only the last
    /// survives. The zip is deleted afterwards. Returns false on any error; a missing zip still
    /// returns true.
    /// </summary>
    static public bool UnZipSingleFile(string DirectoryPathName, string ZipFileName, string PdfFileName)
    { 
        bool retval = true;
        try
        {
            string pathName = DirectoryPathName + "/" + ZipFileName;
            if (File.Exists(pathName))
            {
                ZipInputStream zipStream = new ZipInputStream(File.OpenRead(pathName));
                ZipEntry entry;
                while ((entry = zipStream.GetNextEntry()) != null)
                {
                    if (entry.IsFile)
                    {
                        // extract file properly
                        string extractFileName = DirectoryPathName + "/" + PdfFileName;

                        using (FileStream fileNameStream = File.Create(extractFileName))
                        {
                            int size = 2048;
                            byte[] data = new byte[2048];
                            while (true)
                            {
                                size = zipStream.Read(data, 0, data.Length);
                                if (size > 0)
                                {
                                    fileNameStream.Write(data, 0, size);
                                }
                                else
                                {
                                    break;
                                }
                            }

                            fileNameStream.Close();
                        }
                    }
                }

                // close stream
                zipStream.Close();

                // delete zip file from the disk.
                File.Delete(pathName);
            }
        }
        catch (Exception)
        {
            retval = false;
        }
        return retval;
    }
  }
}
