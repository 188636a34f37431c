/*
 * Builds a ChangePassword request. The constructor XML-encodes every argument once, and the two
 * overrides later append those stored values as elements. OnWriteCommandNodeChildren writes the
 * session key, repository, project and report catalog names, user and description, then the
 * parameters node. The three password elements are added in OnWriteParametersNodeChildren after
 * whatever the base writes.
 */
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
	public class ChangePasswordCommand : Command
	{
		#region Fields

		private readonly string m_strNewPassword = "";
		private readonly string m_strNewPasswordConfirmed = "";
		private readonly string m_strOldPassword = "";
		private readonly string m_strProjectID = "";
		private readonly string m_strReportCatalogID = "";

		#endregion

		#region Constructors

		public ChangePasswordCommand(string projectName, string reportCatalogName, string oldPassword, string newPassword, string newPasswordConfirmed) : base()
		{
			m_sCommandId = "ChangePassword";

			// Values are encoded here, so the write methods append them without escaping again;
			// encoding them a second time would double-escape characters such as &.
			m_strProjectID			= xmlEncode(projectName);
			m_strReportCatalogID	= xmlEncode(reportCatalogName);
			
			m_strNewPassword			= xmlEncode(newPassword);
			m_strOldPassword			= xmlEncode(oldPassword);
			m_strNewPasswordConfirmed	= xmlEncode(newPasswordConfirmed);
		}

		#endregion

		#region Display methods

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);

			buffer.Append("<old_password>");
			buffer.Append(m_strOldPassword);
			buffer.Append("</old_password>");

			buffer.Append("<new_password>");
			buffer.Append(m_strNewPassword);
			buffer.Append("</new_password>");

			buffer.Append("<confirmed_password>");
			buffer.Append(m_strNewPasswordConfirmed);
			buffer.Append("</confirmed_password>");
		}

		/// <summary>
		/// Method to build the main command tag of the document.
		/// </summary>
		/// <param name="buffer"></param>
		protected override void OnWriteCommandNodeChildren(ref StringBuilder buffer)
		{
			this.OnWriteSessionKeyNode(ref buffer);
			this.OnWriteRepositoryNode(ref buffer);

			// project_name and report_catalog_name sit between the repository node and the user
			// node, and this call order is the element order of the emitted XML.
			buffer.Append("<project_name>");
			buffer.Append(m_strProjectID);
			buffer.Append("</project_name>");

			buffer.Append("<report_catalog_name>");
			buffer.Append(m_strReportCatalogID);
			buffer.Append("</report_catalog_name>");

			this.OnWriteUserNode(ref buffer);
			this.OnWriteDescriptionNode(ref buffer);
			this.OnWriteParametersNode(ref buffer);
		}

		#endregion
	}
}
