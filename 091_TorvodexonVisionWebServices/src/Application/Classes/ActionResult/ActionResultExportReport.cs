/*
 * Loads an export-report action result from its ExportReport child element. When asked for a
 * response, it stores an XML description of the export in the session and returns an
 * ExportReport?<token> string. LoadFrom must run first, since BuildExportReportInfo and
 * GetResponse read the fields and token it fills. The XML goes to
 * TORVODEXSessionVariables.Instance.ExtendedActionExportReportInfo and overwrites any earlier
 * value for the session.
 */
using System.Text;
using System.Web.UI;
using Torvodex.onVision.WebServices.Application.Classes.Document;

namespace Torvodex.onVision.WebServices.Application.Classes.ActionResult
{
	internal class ActionResultExportReport : ActionResultAction
	{
		private static readonly string ELEM_EXPORT_REPORT =			"ExportReport";
		private static readonly string ELEM_DOCUMENAT_NAME =		"documentName";
		private	static readonly string ELEM_EXPORTED_REPORT_TYPE =	"exportReportType";
		private static readonly string ELEM_FILE_EXTENSION =		"fileExtension";
		private static readonly string ELEM_FILE_DATA =				"data";

		private string m_documentName		= string.Empty;
		private int m_exportReportType		= 0;
		private string m_fileExtension		= string.Empty;
		private string m_data				= string.Empty;

		public string DocumentName
		{
			get{ return m_documentName; }
		}

		public int ExportReportType
		{
			get{ return m_exportReportType; }
		}

		public string FileExtension
		{
			get{ return m_fileExtension; }
		}

		public string Data
		{
			get{ return m_data; }
		}

		#region "overridden methods from base-classes"

		internal override void LoadFrom(Element parentElement)
		{
			Element childElem = GetChildElement( parentElement, ELEM_EXPORT_REPORT );
			base.LoadFrom( childElem );
			m_documentName			= childElem.GetValue( ELEM_DOCUMENAT_NAME ).GetString();
			m_exportReportType		= childElem.GetValue( ELEM_EXPORTED_REPORT_TYPE ).GetInt();
			m_fileExtension			= childElem.GetValue( ELEM_FILE_EXTENSION ).GetString();
			m_data					= childElem.GetValue( ELEM_FILE_DATA ).GetString();
		}

		internal override string GetResponse(TORVODEXConnector connector, System.Web.UI.Page webPage, string buttonName, string range)
		{
			// The session value is written before the URL is built, so the returned string is only
			// handed out once the matching export info exists.
			this.BuildExportReportInfo(webPage);

			StringBuilder url = new StringBuilder();
			url.Append("ExportReport?");
			url.Append(_token.ToString());

			return url.ToString();
		}

		private void BuildExportReportInfo(System.Web.UI.Page webPage)
		{	
			StringBuilder report = new StringBuilder();
			report.Append("<ExportReportInfo>");

			report.Append("<DocumentName>");
			// Only the document name is HTML-encoded; the file extension and export type are
			// appended as they are, and the data goes through Util.toCDATA.
			report.Append( webPage.Server.HtmlEncode (m_documentName) );
			report.Append("</DocumentName>");

			report.Append("<FileExtension>");
			report.Append(m_fileExtension);
			report.Append("</FileExtension>");

			report.Append("<Data>");
				report.Append(Torvodex.onVision.WebServices.Application.Classes.Util.toCDATA(m_data));
			report.Append("</Data>");

			report.Append("<ExportType>");
			report.Append(m_exportReportType);
			report.Append("</ExportType>");

			report.Append("</ExportReportInfo>");

			TORVODEXSessionVariables.Instance.ExtendedActionExportReportInfo = report.ToString();	
		}

		#endregion
	}
}
