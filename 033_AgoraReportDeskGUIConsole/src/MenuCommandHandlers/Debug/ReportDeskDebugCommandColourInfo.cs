using System;
using System.Windows.Forms;
using Agora.Console;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.GUI.Console.Forms.Debug;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug
{
	/// <summary>
	/// Colour Info
	/// </summary>
	internal class ReportDeskDebugCommandColourInfo : Command
	{
		public const string CommandID		= "ColourInfo";
		public const string CommandText	= "&Colour Info";
		private ReportDeskConsole _console;

		#region Constructor Code
		/// <summary>
		/// Create a new ReportDeskDebugCommandColourInfo command.
		/// </summary>
        public ReportDeskDebugCommandColourInfo(ReportDeskConsole console) : base(CommandText)
		{
			_console = console;
			this.ID = CommandID;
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
				// Opened without an owner. Errors are shown in a message box.
				frmColourInfo fs = new frmColourInfo();
				fs.ShowDialog();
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
