/*
 * Builds the pick-list command "GetPickListAttributes". PickListCommand adds nothing, so its
 * parameters hold only the InstanceId element.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "GetPickListAttributes".
	/// </summary>
	public class GetPickListAttributesCommand : PickListCommand
	{
		public GetPickListAttributesCommand() : base()
		{
			this.m_sCommandId = "GetPickListAttributes";
		}
	}
}
