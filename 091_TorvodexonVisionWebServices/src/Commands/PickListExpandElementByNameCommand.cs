/*
 * Builds the pick-list command "PickListExpandElementByName" for one report instance. It sends a
 * button name and an element name after the InstanceId element.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "PickListExpandElementByName".
	/// </summary>
	public class PickListExpandElementByNameCommand : PickListCommand
	{
		private readonly string m_buttonName;
		private readonly string m_elementName;

		public PickListExpandElementByNameCommand(string buttonName, string elementName) : base()
		{
			this.m_sCommandId = "PickListExpandElementByName";
			this.m_buttonName = buttonName;
			this.m_elementName = elementName;
		}

		/// <summary>
		/// The base call writes InstanceId first. The button name and then the element name follow,
		/// each escaped, so a name such as "R&amp;D" is sent as "R&amp;amp;D".
		/// </summary>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<button_name>").Append(SecurityElement.Escape(m_buttonName)).Append("</button_name>");
			buffer.Append("<element_name>").Append(SecurityElement.Escape(m_elementName)).Append("</element_name>");
		}
	}
}
