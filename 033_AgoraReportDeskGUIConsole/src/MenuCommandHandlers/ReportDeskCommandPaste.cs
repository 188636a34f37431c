/*
 * Menu command that pastes at the selected tree position by passing the work to the console's
 * NodePaste. Any exception is shown in a message box, and the command returns true whether or not
 * the paste succeeded.
 */
using System;
using System.Windows.Forms;
using Agora.Console;

using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// Paste Command Handler
	/// </summary>
	public sealed class ReportDeskCommandPaste : Command
	{
        /// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "FileEditPaste";

		/// <summary>
		/// Command Title
		/// </summary>
		public const string CommandTitle = "@PASTE&";

        private ReportDeskConsole _console;

        public ReportDeskCommandPaste(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@PASTE&"))
        {
			base.ID = CommandID;
            _console = console;
        }

        public override bool Execute()
        {
            try
            {
                _console.NodePaste();

                return true;
            }
            catch (System.Exception ex)
            {
                // The exception message is shown as it is, with no added context.
                MessageBox.Show(ex.Message,ReportDeskCommon.ReportDeskTitle,                                 
                                MessageBoxButtons.OK,MessageBoxIcon.Error);
                return true;
            }
        }
	}
}
