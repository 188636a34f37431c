/*
 * Menu command that cuts the selected tree node by passing the work to the console's NodeCut. The
 * base Command title is the translated "@CUT&" text, not the raw constant.
 */
using System;
using Agora.Console;
using System.Windows.Forms;

using Agora.ReportDesk.GUI.Console.Forms;

using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// Cut Command Handler
	/// </summary>
	public sealed class ReportDeskCommandCut : Command
	{
        /// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "FileEditCut";

		/// <summary>
		/// Command Title
		/// </summary>
		public const string CommandTitle = "@CUT&";

        private ReportDeskConsole _console;

        public ReportDeskCommandCut(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@CUT&"))
        {
            _console = console;
			base.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                _console.NodeCut();

                return true;
            }
            catch (System.Exception ex)
            {
                // Errors from NodeCut are shown to the user, and the command still returns true,
                // the same value as on success.
                MessageBox.Show(ex.Message,ReportDeskCommon.ReportDeskTitle,                                 
                                MessageBoxButtons.OK,MessageBoxIcon.Error);
                return true;
            }
        }
	}
}
