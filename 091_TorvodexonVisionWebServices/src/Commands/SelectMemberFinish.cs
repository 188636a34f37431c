/*
 * Sends the SelectMember_Finish command, using only the base class parameters and execution.
 */
#region Using directives.


#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	public class SelectMemberFinish : InstanceDependantCommand
	{
		public SelectMemberFinish() : base()
		{
			this.m_sCommandId = "SelectMember_Finish";
		}
	}
}
