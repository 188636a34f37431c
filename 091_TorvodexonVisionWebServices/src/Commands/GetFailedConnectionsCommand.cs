using System.Security;
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
	public class GetFailedConnectionsCommand : Command
	{
		#region Fields

		private readonly string m_strProjectID = "";
		private readonly string m_strReportCatalogID = "";

		private readonly string m_strAuthSystemGuid = string.Empty;
		private readonly string m_strUser = string.Empty;

		#endregion

		#region Constructors

		public GetFailedConnectionsCommand(string authSystemGuid, string user, string projectID, string reportCatalogID) : base()
		{
			m_sCommandId = "GetFailedConnections";
			
			m_strAuthSystemGuid = authSystemGuid;
			m_strUser = user;
			m_strProjectID = projectID;
			m_strReportCatalogID = reportCatalogID;
		}

		#endregion
		#region overridden protected methods

		/// <summary>
		/// Method to build a part of the request node must be overwritten by derived classes.
		/// </summary>
		/// <param name="buffer">
		/// The complete request document is build successively. You add the part of the document that represent
		/// this object into this buffer. The caller itsself does not have any knowledge of the document.
		/// </param>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);

			// AuthSysGuid
			buffer.Append("<AuthSysGuid>");
			buffer.Append(m_strAuthSystemGuid);
			buffer.Append("</AuthSysGuid>");
			// User
			buffer.Append("<UserName>");
			buffer.Append(SecurityElement.Escape(m_strUser));
			buffer.Append("</UserName>");
		}

		/// <summary>
		/// Method to build the main command tag of the document.
		/// </summary>
		/// <param name="buffer"></param>
		protected override void OnWriteCommandNodeChildren(ref StringBuilder buffer)
		{
			this.OnWriteSessionKeyNode(ref buffer);
			this.OnWriteRepositoryNode(ref buffer);

			buffer.Append("<project_name>");
			buffer.Append(SecurityElement.Escape(m_strProjectID));
			buffer.Append("</project_name>");

			buffer.Append("<report_catalog_name>");
			buffer.Append(SecurityElement.Escape(m_strReportCatalogID));
			buffer.Append("</report_catalog_name>");

			this.OnWriteUserNode(ref buffer);
			this.OnWriteDescriptionNode(ref buffer);
			this.OnWriteParametersNode(ref buffer);
		}

		#endregion
	}
}
