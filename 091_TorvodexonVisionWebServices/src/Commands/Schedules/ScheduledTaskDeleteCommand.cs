/*
 * Runs the engine command "ScheduledTask_Delete" for one task id. Its Execute overload turns the
 * engine's status into a true or false result.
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
	/// Engine command "ScheduledTask_Delete".
	/// </summary>
	public class ScheduledTaskDeleteCommand : Command
	{
		private readonly string m_taskId;

		public ScheduledTaskDeleteCommand(string taskId) : base()
		{
			this.m_sCommandId = "ScheduledTask_Delete";
			this.m_taskId = taskId;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<task_id>").Append(SecurityElement.Escape(m_taskId)).Append("</task_id>");
		}

		public CommandStatus Execute(out bool result)
		{
			result = default(bool);
			try
			{
				string response;
				base.Execute(out response);
				// Only Success counts as deleted. Warning and Error both give false, and an empty
				// answer counts as Success.
				result = this.Status == CommandStatus.Success;
			}
			catch (Exception exc)
			{
				// If the call throws, result keeps its false default. The exception message is
				// recorded in Result, and the returned status becomes Error.
				this.Result.AddError(exc);
			}
			return this.Status;
		}
	}
}
