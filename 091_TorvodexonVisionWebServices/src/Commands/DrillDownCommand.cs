/*
 * Builds the engine command "DrillDown" for one report instance, sending the given cell position.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "DrillDown".
	/// </summary>
	public class DrillDownCommand : InstanceDependantCommand
	{
		private readonly string m_cellPosition;

		public DrillDownCommand(string cellPosition) : base()
		{
			this.m_sCommandId = "DrillDown";
			this.m_cellPosition = cellPosition;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			// The position goes into an element named cell. A null position leaves that element
			// empty, because the escape returns null.
			buffer.Append("<cell>").Append(SecurityElement.Escape(m_cellPosition)).Append("</cell>");
		}
	}
}
