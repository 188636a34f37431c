#region Using directives.
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "ExecuteReportPrint": prints the current report (or the report of the given
	/// scheduled task) to a PDF file of the given name.
	/// </summary>
	public class ExecuteReportPrint : InstanceDependantCommand
	{
		public ExecuteReportPrint() : base()
		{
			this.m_sCommandId = "ExecuteReportPrint";
		}

		public Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskDefinition CurrentScheduledTask { get; set; }

		public string ReportFileName { get; set; }

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			if (CurrentScheduledTask != null)
				buffer.Append("<ScheduledTask>").Append(CurrentScheduledTask.Save()).Append("</ScheduledTask>");
			buffer.Append("<report_file_name>").Append(xmlEncode(ReportFileName)).Append("</report_file_name>");
		}
	}
}
