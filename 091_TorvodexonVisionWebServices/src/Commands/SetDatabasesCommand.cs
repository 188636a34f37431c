/*
 * Sends the user's business-database logons to the engine as command "SetDatabases". The request
 * carries the project and report catalog names, then the DataSources' own Save() output.
 */
#region Using directives.
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "SetDatabases": the business-database logons the user entered.
	/// </summary>
	public class SetDatabasesCommand : Command
	{
		private readonly string m_strProjectID;
		private readonly string m_strReportCatalogID;
		private readonly WSDataProvider.DataSources m_DataSources;

		public SetDatabasesCommand(string projectID, string reportCatalogID, WSDataProvider.DataSources dataSources) : base()
		{
			this.m_sCommandId = "SetDatabases";
			m_strProjectID = projectID;
			m_strReportCatalogID = reportCatalogID;
			m_DataSources = dataSources;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			// SecurityElement.Escape turns <, >, &, " and ' into entities, so "R&D" is sent as
			// "R&amp;D". A null id becomes an empty element rather than being left out.
			buffer.Append("<project_name>").Append(SecurityElement.Escape(m_strProjectID ?? string.Empty)).Append("</project_name>");
			buffer.Append("<report_catalog_name>").Append(SecurityElement.Escape(m_strReportCatalogID ?? string.Empty)).Append("</report_catalog_name>");
			// Without data sources the element is left out altogether, while the two name elements
			// are always written.
			if (m_DataSources != null)
				buffer.Append(m_DataSources.Save());
		}
	}
}
