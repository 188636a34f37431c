using System;
using System.Windows.Forms;
using Agora.Console;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents.Alert;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug
{
	/// <summary>
	/// Test alert Automation
	/// </summary>
	public sealed class ReportDeskDebugCommandAlertAutomation : Command
	{
		public const string CommandID		= "DebugAlertAutomation";
		public const string CommandText	= "&Alert Automation";
		private ReportDeskConsole _console;

		#region Constructor Code
		/// <summary>
		/// Create a new ReportDeskDebugCommandAlertAutomation command.
		/// </summary>
		public ReportDeskDebugCommandAlertAutomation(ReportDeskConsole console) : base(CommandText)
		{
			this.ID = CommandID;
			_console = console;
		}// end constructor
		#endregion // Constructor Code

		#region Methods
		/// <summary>
		/// Implements the behaviour that occurs when the menu item is clicked, or the Run() method is called. 
		/// </summary>
		public override bool Execute()
		{
			try
			{
				// The tester needs a node, so nothing opens without a selection.
				if(_console.SelectedNode== null)
				{
					MessageBox.Show("Select a valid " +  ReportDeskCommon.ReportDeskTitle +" Node First", ReportDeskCommon.ReportDeskTitle);
					return false;
				}
				GUI.Console.Forms.Debug.AlertAutomationTester aat = new GUI.Console.Forms.Debug.AlertAutomationTester(_console.SelectedNode, _console.User);
				// Opened without an owner. Errors are shown in a message box, and the result is
				// false on every path.
				aat.ShowDialog();
			}// end try
			catch(Exception ex)
			{
				MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
			}// end catch

			return false;
		}// end sub()
		#endregion

	}// end class
}// end namespace
