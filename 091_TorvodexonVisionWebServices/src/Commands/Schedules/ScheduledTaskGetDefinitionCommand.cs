/*
 * Runs the engine command "ScheduledTask_GetDefinition" for one task id. Its Execute overload
 * reads the answer's payload into a ScheduledTaskDefinition with XmlObject.Load.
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
	/// Engine command "ScheduledTask_GetDefinition".
	/// </summary>
	public class ScheduledTaskGetDefinitionCommand : Command
	{
		private readonly string m_taskId;

		public ScheduledTaskGetDefinitionCommand(string taskId) : base()
		{
			this.m_sCommandId = "ScheduledTask_GetDefinition";
			this.m_taskId = taskId;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<task_id>").Append(SecurityElement.Escape(m_taskId)).Append("</task_id>");
		}

		/// <summary>
		/// Returns the engine status. The definition is produced only on Success, so callers should
		/// test the status before using result.
		/// </summary>
		public CommandStatus Execute(out ScheduledTaskDefinition result)
		{
			result = default(ScheduledTaskDefinition);
			try
			{
				string response;
				base.Execute(out response);
				// An empty payload with Success, for instance an empty engine answer, leaves
				// result at its default rather than loading an empty document.
				if (this.Status == CommandStatus.Success && !string.IsNullOrEmpty(response))
					result = XmlObject.Load<ScheduledTaskDefinition>(response);
			}
			catch (Exception exc)
			{
				// The exception's message is added to Result's errors, which also sets the status
				// to Error. The method returns normally.
				this.Result.AddError(exc);
			}
			return this.Status;
		}
	}
}
