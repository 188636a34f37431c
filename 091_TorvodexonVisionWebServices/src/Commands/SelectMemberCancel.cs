/*
 * Sends the SelectMember_Cancel command with only the base class parameters; the override adds
 * nothing beyond the base call.
 */
#region Using directives.

using System.Text;

#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class SelectMemberCancel : InstanceDependantCommand
	{
		public SelectMemberCancel() : base()
		{
			this.m_sCommandId = "SelectMember_Cancel";
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
		}
	}
}
