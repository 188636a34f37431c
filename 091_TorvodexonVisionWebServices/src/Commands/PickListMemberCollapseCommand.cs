/*
 * Builds the pick-list command "PickListMemberCollapse" for one report instance, sending a cell id
 * and an index.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "PickListMemberCollapse".
	/// </summary>
	public class PickListMemberCollapseCommand : PickListCommand
	{
		private readonly string m_cellId;
		/// <summary>
		/// The index is kept as a string and sent as given. No numeric check is made here, so a
		/// value such as "abc" reaches the engine unchanged.
		/// </summary>
		private readonly string m_index;

		public PickListMemberCollapseCommand(string cellId, string index) : base()
		{
			this.m_sCommandId = "PickListMemberCollapse";
			this.m_cellId = cellId;
			this.m_index = index;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<cell>").Append(SecurityElement.Escape(m_cellId)).Append("</cell>");
			buffer.Append("<index>").Append(SecurityElement.Escape(m_index)).Append("</index>");
		}
	}
}
