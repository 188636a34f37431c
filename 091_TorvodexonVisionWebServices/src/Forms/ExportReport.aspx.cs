/*
 * On the first, non-postback load, reads fileName, documentName and fileExtension from the query
 * string and streams the named file from the current connector's working folder as an attachment.
 * ModifyFileName cleans the file name with ReplaceSomeChars. The document name, which becomes the
 * download name, is encoded to suit the browser the connector reports. Postbacks and requests
 * without a non-blank fileName send nothing.
 */
using System;
using System.IO;
using System.Web.UI;

namespace Torvodex.onVision.WebServices.Forms
{
	public class ExportReport : System.Web.UI.Page
	{
        protected System.Web.UI.HtmlControls.HtmlForm form1;

		protected void Page_Load(object sender, System.EventArgs e)
		{
			if( !Page.IsPostBack)
			{
				string fileName = Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryStringValue(Server, Request, "fileName");
				fileName = ModifyFileName(fileName);

				string documentName = Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryStringValue(Server, Request, "documentName");
				documentName = ModifyDocumentName(documentName);

				string fileExtension = Torvodex.onVision.WebServices.Application.Classes.Util.GetQueryStringValue(Server, Request, "fileExtension");
			
				if( fileName != null && fileName.Trim().Length > 0)
				{
					Response.Clear();
					Response.Buffer = true;
					Response.Charset = "utf-8";
					// The download name is documentName plus fileExtension; fileName itself only
					// selects which file is sent.
					Response.AddHeader( "Content-Disposition", "attachment; filename="+documentName+"."+fileExtension );
					Response.ContentType = "application/download";
					// Path.GetFileName keeps only the last segment, so any folder part of fileName
					// is dropped and the file is always looked up directly in the working folder.
					Response.TransmitFile( Path.Combine(Torvodex.onVision.WebServices.TORVODEXSessionVariables.Instance.CurrentTorvodexConnector.WorkingFolderPath, Path.GetFileName(fileName)) );
					Response.End();
				}
			}
		}


		#region Helper functions

		private string GetQueryStringValue(string SearchString)
		{
			try
			{
				return Server.UrlDecode(Request.QueryString.Get(SearchString));
			}
			catch(Exception exc)
			{
				Log.WriteDebug(exc);
				throw exc;
			}
		}

		private string ModifyFileName(string FileName)
		{
			if (string.IsNullOrEmpty(FileName))
				return FileName;
			string strFileName = FileName;
			int nLast = strFileName.LastIndexOf("/");
			string strFileNameWithoutFile = strFileName.Substring(0, nLast + 1);
			// Takes the last four characters as the extension, and a name shorter than four makes
			// Substring throw. Example: docs/My Report.pdf gives nLast 4, prefix docs/, extension
			// .pdf and middle "My Report." (dot included), which ReplaceSomeChars turns into
			// My+Report, giving docs/My+Report.pdf.
			string strExtension = strFileName.Substring(strFileName.Length - 4);
			string strFileNameWithoutExtensionAndPath = strFileName.Substring(nLast + 1, strFileName.Length - nLast - 4);
			strFileNameWithoutExtensionAndPath = ReplaceSomeChars(strFileNameWithoutExtensionAndPath);
			strFileName = strFileNameWithoutFile + strFileNameWithoutExtensionAndPath + strExtension;
			return strFileName;
		}
		
		private string ModifyDocumentName(string DocumentName)
		{
			string strDocumentName = DocumentName;

			TORVODEXConnector torvodexConnector = Torvodex.onVision.WebServices.TORVODEXSessionVariables.Instance.CurrentTorvodexConnector;
			string userAgent = torvodexConnector.BrowserType(Request.ServerVariables);

			if( userAgent.StartsWith("MSIE"))		// IE
			{
				strDocumentName =  System.Web.HttpUtility.UrlEncode(strDocumentName);
			}
			if( userAgent.IndexOf("NS;") > -1 )		// Netscape
			{
				strDocumentName = strDocumentName.Replace(" ", "+");
			}
			
			return strDocumentName;
		}

		private string ReplaceSomeChars(string s)
		{
			string s1 = s;
			// Spaces become +, ² and ³ become 2 and 3, and every other listed character is
			// removed.
			s1 = s1.Replace(" ", "+").
				Replace("§", "").
				Replace("$", "").
				Replace("%", "").
				Replace("&", "").
				Replace(";", "");
			s1 = s1.Replace(",", "").
				Replace(".", "").
				Replace("#", "").
				Replace("'", "").
				Replace("*", "").
				Replace("ß", "");
			s1 = s1.Replace("@", "").
				Replace("€", "").
				Replace("²", "2").
				Replace("³", "3").
				Replace("{", "").
				Replace("}", "");
			s1 = s1.Replace("[", "").
				Replace("]", "").
				Replace("´", "").
				Replace("`", "");
			s1 = s1.Replace("|", "").
				Replace("µ", "").
				Replace("~", "").
				Replace("°", "").
				Replace("^", "");
			return s1;
		}
		#endregion
	}
}
