namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Summary description for BookPrintExecutePrint.
	/// </summary>
	public class BookPrintExecutePrint : BookPrintCommand
	{
		protected Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskDefinition m_ScheduledTask;

		/// <summary>
		/// Command to start a Book print operation.
		/// </summary>
		public BookPrintExecutePrint() : base()
		{
			this.m_sCommandId = "BookPrintWizard_ExecutePrint";
			this.m_sDescription = "Executes the current Book Print operation.";
		}
		public Torvodex.onVision.WSDataProvider.Schedules.ScheduledTaskDefinition CurrentScheduledTask
		{
			get 
			{
				return this.m_ScheduledTask;
			}
			set
			{
				this.m_ScheduledTask = value;
			}
		}
		/// <summary>
		/// WriteParameters
		/// </summary>
		/// <param name="buffer">The buffer</param>
		protected override void OnWriteParametersNodeChildren(ref System.Text.StringBuilder buffer)
		{
			// Throws if no scheduled task was set, because the cast and Save run on null. That
			// happens before the base parameters are written.
			string sScheduledTask = ((WSDataProvider.XmlObject)m_ScheduledTask).Save();
			
			base.OnWriteParametersNodeChildren (ref buffer);
			buffer.Append(@"<ScheduledTask>");
			// The saved task XML is inserted as it is, without escaping, so that it forms child
			// elements.
			buffer.Append(sScheduledTask);
			buffer.Append(@"</ScheduledTask>");

		}

		/// <summary>
		/// Executes the command on the server.
		/// </summary>
		/// <returns>The status of the execution</returns>
		public CommandStatus Execute(out int progress) 
		{
			// -1 signals failure; 0 means the print request was sent. Check the returned Status
			// for details.
			progress = -1;
			try 
			{
				base.Execute();
				progress = 0;
			}
			catch (System.Exception ex) 
			{
				this.Result.AddError(ex);
			}
			return this.Status;
		}
	}
}
