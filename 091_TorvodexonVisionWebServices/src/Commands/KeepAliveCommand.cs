/*
 * Builds the engine command "KeepAlive". It derives straight from Command, so it writes an empty
 * parameters element with no InstanceId.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Engine command "KeepAlive".
	/// </summary>
	public class KeepAliveCommand : Command
	{
		public KeepAliveCommand() : base()
		{
			this.m_sCommandId = "KeepAlive";
		}
	}
}
