/*
 * Menu command that opens help through the console's ShowHelp and always returns false. It has no
 * try/catch, so an exception from ShowHelp reaches the caller.
 */
using System;
using Agora.Console;

using Agora.ReportDesk.GUI.Console.Forms;

using Agora.ReportDesk.Common;


namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    /// <summary>
	/// Help Command Handler
	/// </summary>
    public class ReportDeskCommandHelp : Command
    {
		/// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "Help NetEnterprise";

        private ReportDeskConsole _console;

        public ReportDeskCommandHelp(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@HELP"))
        {
            _console = console;

			base.ID = CommandID;
        }

        public override bool Execute()
        {
            _console.ShowHelp();

            return false;
        }
    }
}
