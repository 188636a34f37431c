/*
 * Builds the engine command "PovSelChange" for one report instance, sending a point-of-view id and
 * an index.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "PovSelChange".
	/// </summary>
	public class PovSelChangeCommand : InstanceDependantCommand
	{
		private readonly string m_povId;
		private readonly string m_index;

		public PovSelChangeCommand(string povId, string index) : base()
		{
			this.m_sCommandId = "PovSelChange";
			this.m_povId = povId;
			this.m_index = index;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<pov_id>").Append(SecurityElement.Escape(m_povId)).Append("</pov_id>");
			// The index is sent as the string it was given, escaped, with no numeric check. A null
			// index leaves the element empty.
			buffer.Append("<index>").Append(SecurityElement.Escape(m_index)).Append("</index>");
		}
	}
}
