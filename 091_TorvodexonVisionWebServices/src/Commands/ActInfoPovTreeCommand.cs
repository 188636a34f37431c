/*
 * Builds the engine command "ActInfoPovTree" for one report instance. The constructor stores a
 * list view name, an element number and an action. The override writes them into the parameters
 * after the InstanceId element that the base class writes.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "ActInfoPovTree".
	/// </summary>
	public class ActInfoPovTreeCommand : InstanceDependantCommand
	{
		private readonly string m_listViewName;
		private readonly string m_elementNumber;
		private readonly string m_action;

		public ActInfoPovTreeCommand(string listViewName, string elementNumber, string action) : base()
		{
			this.m_sCommandId = "ActInfoPovTree";
			this.m_listViewName = listViewName;
			this.m_elementNumber = elementNumber;
			this.m_action = action;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			// SecurityElement.Escape turns &, <, >, quotes and apostrophes into entities, so "a<b"
			// is sent as "a&lt;b". A null value comes back null, appends nothing and leaves the
			// element empty.
			buffer.Append("<list_view_name>").Append(SecurityElement.Escape(m_listViewName)).Append("</list_view_name>");
			buffer.Append("<element_number>").Append(SecurityElement.Escape(m_elementNumber)).Append("</element_number>");
			buffer.Append("<action>").Append(SecurityElement.Escape(m_action)).Append("</action>");
		}
	}
}
