/*
 * Runs the engine command "ScheduledTask_GetList", which has no parameters. Its Execute overload
 * reads the payload into a ScheduledTasks collection.
 */
#region Using directives.
using System;
using System.Security;
using System.Text;
using Torvodex.onVision.WSDataProvider;
using Torvodex.onVision.WSDataProvider.Schedules;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands.Schedules
{
	/// <summary>
	/// Engine command "ScheduledTask_GetList".
	/// </summary>
	public class ScheduledTaskGetListCommand : Command
	{
		public ScheduledTaskGetListCommand() : base()
		{
			this.m_sCommandId = "ScheduledTask_GetList";
		}

		/// <summary>
		/// result is set only for a Success answer with a non-empty payload. A Warning or Error
		/// leaves it at its default.
		/// </summary>
		public CommandStatus Execute(out ScheduledTasks result)
		{
			result = default(ScheduledTasks);
			try
			{
				string response;
				base.Execute(out response);
				if (this.Status == CommandStatus.Success && !string.IsNullOrEmpty(response))
					result = XmlObject.Load<ScheduledTasks>(response);
			}
			catch (Exception exc)
			{
				// Errors from the engine call or from loading are recorded rather than thrown,
				// turning the status into Error.
				this.Result.AddError(exc);
			}
			return this.Status;
		}
	}
}
