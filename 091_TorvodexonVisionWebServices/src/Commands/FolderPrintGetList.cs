/*
 * Asks the server for the list hierarchy of one range in a report: ReportGuid and RangeGuid are
 * set as properties, written escaped as report and range elements, and Execute returns the raw
 * response string.
 */
#region Using directives.

using System;
using System.Security;
using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class FolderPrintGetList : FolderPrintCommand
	{
		protected string m_sRangeGuid;
		protected string m_sReportGuid;

		public FolderPrintGetList() : base()
		{
			this.m_sCommandId = "FolderPrint_GetList";
			this.m_sDescription = "Retrievs the list (hierarchy) for a range from the Server.";
		}

		public string ReportGuid
		{
			get { return this.m_sReportGuid; }
			set { this.m_sReportGuid = value; }
		}

		public string RangeGuid
		{
			get { return this.m_sRangeGuid; }
			set { this.m_sRangeGuid = value; }
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren (ref buffer);

			buffer.Append("<report>");
			buffer.Append(SecurityElement.Escape(m_sReportGuid));
			buffer.Append("</report>");

			buffer.Append("<range>");
			buffer.Append(SecurityElement.Escape(m_sRangeGuid));
			buffer.Append("</range>");
		}
		
		/// <summary>
		/// The response is passed back unparsed; on an exception list stays null, the error is
		/// added to Result, and the current Status is returned.
		/// </summary>
		public CommandStatus Execute (out String list)
		{
			list = null;

			try
			{
				String response = string.Empty;
				base.Execute(out response);
				list = response;
			} 
			catch(Exception exc)
			{
				this.Result.AddError(exc);				
			}

			return this.Status;
		}
	}
}
