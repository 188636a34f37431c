/*
 * Builds the pick-list command "PickListDeSelectAll" for one report instance, sending a button
 * name after the InstanceId element.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "PickListDeSelectAll".
	/// </summary>
	public class PickListDeSelectAllCommand : PickListCommand
	{
		private readonly string m_buttonName;

		public PickListDeSelectAllCommand(string buttonName) : base()
		{
			this.m_sCommandId = "PickListDeSelectAll";
			this.m_buttonName = buttonName;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			// The name is escaped, so "A&B" goes out as "A&amp;B". A null name gives an empty
			// element.
			buffer.Append("<button_name>").Append(SecurityElement.Escape(m_buttonName)).Append("</button_name>");
		}
	}
}
