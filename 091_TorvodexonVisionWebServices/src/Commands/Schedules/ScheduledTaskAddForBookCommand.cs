/*
 * Runs the engine command "ScheduledTask_AddForBook" for one book id. Its Execute overload sends
 * the command through the base Execute. It then reads the answer's payload into a
 * ScheduledTaskDefinition with XmlObject.Load.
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
	/// Engine command "ScheduledTask_AddForBook".
	/// </summary>
	public class ScheduledTaskAddForBookCommand : Command
	{
		private readonly string m_bookId;

		public ScheduledTaskAddForBookCommand(string bookId) : base()
		{
			this.m_sCommandId = "ScheduledTask_AddForBook";
			this.m_bookId = bookId;
		}

		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);
			buffer.Append("<book_id>").Append(SecurityElement.Escape(m_bookId)).Append("</book_id>");
		}

		/// <summary>
		/// result stays at its default unless the engine answers Success with a non-empty payload.
		/// An empty answer counts as Success but still leaves result unset.
		/// </summary>
		public CommandStatus Execute(out ScheduledTaskDefinition result)
		{
			result = default(ScheduledTaskDefinition);
			try
			{
				string response;
				base.Execute(out response);
				if (this.Status == CommandStatus.Success && !string.IsNullOrEmpty(response))
					result = XmlObject.Load<ScheduledTaskDefinition>(response);
			}
			catch (Exception exc)
			{
				// Failures anywhere in the call or the load end up here. The exception message
				// joins the error list and the status becomes Error, so callers only check the
				// returned status.
				this.Result.AddError(exc);
			}
			return this.Status;
		}
	}
}
