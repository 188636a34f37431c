/*
 * Builds the engine command "DrillJump" for one report instance from a cell position and a mouse
 * button name.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "DrillJump".
	/// </summary>
	public class DrillJumpCommand : InstanceDependantCommand
	{
		private readonly string m_cellPosition;
		private readonly string m_mouseButton;

		public DrillJumpCommand(string cellPosition, string mouseButton) : base()
		{
			this.m_sCommandId = "DrillJump";
			this.m_cellPosition = cellPosition;
			this.m_mouseButton = mouseButton;
		}

		/// <summary>
		/// Writes the cell before the mouse button, both after InstanceId and both escaped. A null
		/// value leaves its element empty.
		/// </summary>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<cell>").Append(SecurityElement.Escape(m_cellPosition)).Append("</cell>");
			buffer.Append("<mouse_button>").Append(SecurityElement.Escape(m_mouseButton)).Append("</mouse_button>");
		}
	}
}
