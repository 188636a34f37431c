using System;
using Agora.Console;

using Agora.ReportDesk.GUI.Console.Forms.Debug;
using System.Windows.Forms;

using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug
{
	/// <summary>
	/// Displays debugging information for the document handlers that are connected to the
	/// documents in the system at this time
	/// </summary>
	internal class ReportDeskDebugCommandDocumentHandlers : Command
	{
		public const string CommandID		= "DebugDocumentHandlers";
		public const string CommandText	= "Document &Handlers";
		private ReportDeskConsole _console;

		#region Constructor Code
		public ReportDeskDebugCommandDocumentHandlers(ReportDeskConsole console) : base(CommandText)
		{
			_console = console;
			this.ID = CommandID;
		}
		#endregion

		#region Methods
		public override bool Execute()
		{
			try
			{	
				// Opened without an owner. Errors are shown in a message box.
				frmDocumentHandlers fdh = new frmDocumentHandlers();
				fdh.ShowDialog();

			}// end try
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}// end catch

			// The result is false on every path.
			return false;
		}// end method Execute()
		#endregion

	}
}
