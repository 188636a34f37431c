/*
 * Builds the engine command "RepositorySettings", whose parameters hold only the session timeout;
 * no InstanceId is written.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "RepositorySettings".
	/// </summary>
	public class RepositorySettingsCommand : Command
	{
		private readonly int m_sessionTimeout;

		public RepositorySettingsCommand(int sessionTimeout) : base()
		{
			this.m_sCommandId = "RepositorySettings";
			this.m_sessionTimeout = sessionTimeout;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			// The int is written through ToString, so 20 gives
			// <session_timeout>20</session_timeout>.
			buffer.Append("<session_timeout>").Append(SecurityElement.Escape(m_sessionTimeout.ToString())).Append("</session_timeout>");
		}
	}
}
