/*
 * Reads the alert server and port from the settings handler stored under "Alert", then opens the
 * alert management dialog for them, owned by the console's window.
 */
using System;
using Agora.Console;
using Agora.ReportDesk.Documents.Alert;
using Agora.ReportDesk.GUI.Console.Forms.Debug;
using System.Windows.Forms;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.GUI.Console.Settings;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug
{
    class ReportDeskDebugCommandAlertManagment : Command
    {
		public const string CommandID		= "DebugAlertManagement";
		public const string CommandText	= "&Alert Management";
		private ReportDeskConsole _console;

		#region Constructor Code
		/// <summary>
		/// Create a new ReportDeskDebugCommandAlertManagment command.
		/// </summary>
		public ReportDeskDebugCommandAlertManagment(ReportDeskConsole console) : base(CommandText)
		{
			this.ID = CommandID;
			_console = console;
		}
		#endregion

		#region Methods
		/// <summary>
		/// Implements the behaviour that occurs when the menu item is clicked, or the Run() method is called. 
		/// </summary>
		public override bool Execute()
		{
			try
			{
				AlertIntergrationOptions aio = new AlertIntergrationOptions();
				try
				{
					(_console.SettingsManager["Alert"] as ReportDeskAlertSettings).PopulateAlertOptions(aio);  
				}
				catch (Exception)
				{
					// If the "Alert" entry is missing, is not a ReportDeskAlertSettings (the as
					// cast gives null), or fails to fill the options, the command stops quietly
					// with no dialog and no message.
					return false;
				}
				frmAlertManagement fma = new frmAlertManagement(aio.Server, aio.Port);
				fma.ShowDialog(_console.ConsoleDetails.FormOwner()); 
			}
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}

			// Execute returns false on every path, including after the dialog has closed.
			return false;
		}
		#endregion
    }
}
