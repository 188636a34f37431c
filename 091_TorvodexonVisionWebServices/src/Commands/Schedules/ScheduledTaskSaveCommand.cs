/*
 * Sends a scheduled-task definition to the engine as command "ScheduledTask_Save" and returns the
 * id from the answer. The constructor fixes the command id and keeps the task. The override adds
 * the task's own Save() output after the parameters the base writes. Execute runs the base command
 * and then reads a Guid from the answer's root element text.
 */
#region Using directives.
using System;
using System.Text;
using Torvodex.onVision.WSDataProvider.Schedules;
#endregion Using directives.

namespace Torvodex.onVision.WebServices.Commands.Schedules
{
	/// <summary>
	/// Engine command "ScheduledTask_Save": stores a task definition; the answer is the task's id.
	/// </summary>
	public class ScheduledTaskSaveCommand : Command
	{
		private readonly ScheduledTaskDefinition m_ScheduledTask;

		public ScheduledTaskSaveCommand(ScheduledTaskDefinition task) : base()
		{
			this.m_sCommandId = "ScheduledTask_Save";
			this.m_ScheduledTask = task;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append(m_ScheduledTask.Save());
		}

		public CommandStatus Execute(out Guid? scheduleID)
		{
			// Cleared first, so scheduleID stays null on a failed status, an empty answer or any
			// exception.
			scheduleID = null;
			try
			{
				string response;
				base.Execute(out response);
				var document = new System.Xml.XmlDocument();
				if (this.Status == CommandStatus.Success && !string.IsNullOrEmpty(response))
				{
					document.LoadXml(response);
					// The Guid constructor throws FormatException on text that is not a Guid. The
					// catch records it in Result, and scheduleID stays null.
					scheduleID = new Guid(document.DocumentElement.InnerText);
				}
			}
			catch (Exception exc)
			{
				this.Result.AddError(exc);
			}
			return this.Status;
		}
	}
}
