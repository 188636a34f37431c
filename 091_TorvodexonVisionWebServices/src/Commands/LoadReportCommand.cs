/*
 * Builds the engine command "LoadReport" for one report instance, naming the report by a GUID and
 * a unique name.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "LoadReport".
	/// </summary>
	public class LoadReportCommand : InstanceDependantCommand
	{
		private readonly string m_reportGuid;
		private readonly string m_reportUniqueName;

		/// <summary>
		/// Neither identifier is checked here. A null one is still sent, as an empty element,
		/// because the escape returns null and nothing is appended.
		/// </summary>
		public LoadReportCommand(string reportGuid, string reportUniqueName) : base()
		{
			this.m_sCommandId = "LoadReport";
			this.m_reportGuid = reportGuid;
			this.m_reportUniqueName = reportUniqueName;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<report_guid>").Append(SecurityElement.Escape(m_reportGuid)).Append("</report_guid>");
			buffer.Append("<report_unique_name>").Append(SecurityElement.Escape(m_reportUniqueName)).Append("</report_unique_name>");
		}
	}
}
