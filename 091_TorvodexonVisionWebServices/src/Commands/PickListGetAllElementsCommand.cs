/*
 * Builds the pick-list command "PickListGetAllElements" for one report instance. It sends a button
 * name and a list definition after the InstanceId element.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "PickListGetAllElements".
	/// </summary>
	public class PickListGetAllElementsCommand : PickListCommand
	{
		private readonly string m_buttonName;
		private readonly string m_listDefinition;

		public PickListGetAllElementsCommand(string buttonName, string listDefinition) : base()
		{
			this.m_sCommandId = "PickListGetAllElements";
			this.m_buttonName = buttonName;
			this.m_listDefinition = listDefinition;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<button_name>").Append(SecurityElement.Escape(m_buttonName)).Append("</button_name>");
			// The list definition is escaped as text, so any markup in it reaches the engine as
			// entities, not as nested elements. A null definition leaves the element empty.
			buffer.Append("<list_definition>").Append(SecurityElement.Escape(m_listDefinition)).Append("</list_definition>");
		}
	}
}
