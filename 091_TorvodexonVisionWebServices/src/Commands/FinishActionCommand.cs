/*
 * Builds the engine command "FinishAction" for one report instance, sending a token and a
 * parameters string.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "FinishAction".
	/// </summary>
	public class FinishActionCommand : InstanceDependantCommand
	{
		private readonly string m_token;
		private readonly string m_parameters;

		public FinishActionCommand(string token, string parameters) : base()
		{
			this.m_sCommandId = "FinishAction";
			this.m_token = token;
			this.m_parameters = parameters;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<token>").Append(SecurityElement.Escape(m_token)).Append("</token>");
			// The parameters string is escaped as text, so markup inside it arrives as entities
			// rather than as child elements. For example, "<x/>" is sent as "&lt;x/&gt;".
			buffer.Append("<params>").Append(SecurityElement.Escape(m_parameters)).Append("</params>");
		}
	}
}
