/*
 * Builds the parameters of a "Login" command that authenticates with a ticket and the project and
 * report catalog GUIDs instead of user credentials. Password, domain and authentication system are
 * sent as empty elements and impersonation as 0, while the three supplied values are XML-escaped
 * before they are appended.
 */
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
	///<summary>Summary description for LoginWithTicketCommand.</summary>
	public class LoginWithTicketCommand : Command
	{
		///<summary>
		/// Creates a new LoginWithTicketCommand.
		///</summary>
		public LoginWithTicketCommand(string ticket, string projectGuid, string reportCatalogGuid)
		{
			this.m_sCommandId = "Login";
			m_sTicket = ticket;
			m_sProjectGuid = projectGuid;
			m_sReportCatalogGuid = reportCatalogGuid;
		}

		private readonly string m_sProjectGuid = "";
		private readonly string m_sReportCatalogGuid = "";
		private readonly string m_sTicket = "";

		/// <summary>
		/// WriteParameters
		/// </summary>
		/// <param name="buffer">The buffer</param>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			// Base parameters are written first, so the login elements follow them inside the
			// parameters node.
			base.OnWriteParametersNodeChildren (ref buffer);
			buffer.Append(@"<LoginImpersonate>0</LoginImpersonate>");
			buffer.Append(@"<password></password>");
			
			buffer.Append(@"<ProjectGUID>");
			buffer.Append(System.Security.SecurityElement.Escape(this.m_sProjectGuid));
			buffer.Append(@"</ProjectGUID>");
			
			buffer.Append(@"<ReportCatalogGUID>");
			buffer.Append(System.Security.SecurityElement.Escape(this.m_sReportCatalogGuid));
			buffer.Append(@"</ReportCatalogGUID>");

			buffer.Append(@"<AuthSysGuid></AuthSysGuid>");
			buffer.Append(@"<domain></domain>");

			// SecurityElement.Escape replaces &, <, >, quotes and apostrophes, so such characters
			// in a ticket stay text inside the Ticket element.
			buffer.Append(@"<Ticket>");
			buffer.Append(System.Security.SecurityElement.Escape(this.m_sTicket));
			buffer.Append(@"</Ticket>");
		}
	}
}
