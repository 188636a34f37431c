/*
 * Sends the ActInfoLvTree command for a list view: the constructor stores the list view name, node
 * number and action, and the parameter writer emits them as listview, nodenum and action elements.
 */
#region Using directives.

using System.Security;
using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class ActInfoLvTreeCommand : InstanceDependantCommand
	{
		string m_sAction = "";
    string m_sListViewName = "";
    string m_sNodenum = "";
		public ActInfoLvTreeCommand(string listViewName,string nodenum,string action) : base()
		{
			this.m_sCommandId = "ActInfoLvTree";
      this.m_sListViewName = listViewName;
      this.m_sNodenum = nodenum;
      this.m_sAction=action;
		}

		/// <summary>
		/// Base children come first, then the three elements in fixed order; each value goes
		/// through SecurityElement.Escape, so for example a&amp;b is written as a&amp;amp;b.
		/// </summary>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
		
      buffer.Append("<listview>");
      buffer.Append(SecurityElement.Escape(m_sListViewName));
      buffer.Append("</listview>");
      
      buffer.Append("<nodenum>");
      buffer.Append(SecurityElement.Escape(m_sNodenum));
      buffer.Append("</nodenum>");

      buffer.Append("<action>");
      buffer.Append(SecurityElement.Escape(m_sAction));
      buffer.Append("</action>");
		}
	}
}
