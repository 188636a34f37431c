/*
 * Builds the engine command "CloseInstance". It has no override of its own, so its parameters hold
 * only the InstanceId element from the base class.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "CloseInstance".
	/// </summary>
	public class CloseInstanceCommand : InstanceDependantCommand
	{
		public CloseInstanceCommand() : base()
		{
			this.m_sCommandId = "CloseInstance";
		}
	}
}
