/*
 * Builds the pick-list command "PickListSearch" for one report instance. It sends a button name, a
 * search pattern and what to search by, in that order, after the InstanceId element.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "PickListSearch".
	/// </summary>
	public class PickListSearchCommand : PickListCommand
	{
		private readonly string m_buttonName;
		private readonly string m_pattern;
		private readonly string m_searchBy;

		public PickListSearchCommand(string buttonName, string pattern, string searchBy) : base()
		{
			this.m_sCommandId = "PickListSearch";
			this.m_buttonName = buttonName;
			this.m_pattern = pattern;
			this.m_searchBy = searchBy;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<button_name>").Append(SecurityElement.Escape(m_buttonName)).Append("</button_name>");
			// The pattern is escaped like the other values, so "a&b" is sent as "a&amp;b". Any
			// wildcard characters pass through unchanged, since only XML special characters are
			// replaced.
			buffer.Append("<pattern>").Append(SecurityElement.Escape(m_pattern)).Append("</pattern>");
			buffer.Append("<search_by>").Append(SecurityElement.Escape(m_searchBy)).Append("</search_by>");
		}
	}
}
