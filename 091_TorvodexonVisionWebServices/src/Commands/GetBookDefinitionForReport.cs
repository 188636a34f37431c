using System;

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Summary description for GetBookDefinitionForReport.
	/// </summary>
	public class GetBookDefinitionForReport : BookPrintCommand
	{
		private readonly string m_sReportID;

		/// <summary>
		/// Command to get the BookDefinition for the current report.
		/// </summary>
		public GetBookDefinitionForReport(string reportID) : base()
		{
			this.m_sCommandId = "BookPrintWizard_GetBookDefinitionForReport";
			this.m_sDescription = "Gets the Book Definition for the current report.";

			this.m_sReportID = reportID;
		}

		/// <summary>
		/// WriteParameters
		/// </summary>
		/// <param name="buffer">The buffer</param>
		protected override void OnWriteParametersNodeChildren(ref System.Text.StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren (ref buffer);
			buffer.Append(@"<ReportID>");
			// The report ID is XML-escaped because it is placed inside element text.
			buffer.Append(System.Security.SecurityElement.Escape(this.m_sReportID));
			buffer.Append(@"</ReportID>");
		}

		/// <summary>
		/// Executes the command on the server.
		/// </summary>
		/// <returns>The status of the execution</returns>
		public CommandStatus Execute(out WSDataProvider.Books.ReportBook book) 
		{
			book = null;
			
			try 
			{
				string result = String.Empty;
				base.Execute(out result);

				// On any failure book remains null and the error is recorded in Result.
				book = Torvodex.onVision.WSDataProvider.XmlObject.Load<Torvodex.onVision.WSDataProvider.Books.ReportBook>(result);
			}
			catch (System.Exception ex) 
			{
				this.Result.AddError(ex);
			}

			return this.Status;
		}
	}
}
