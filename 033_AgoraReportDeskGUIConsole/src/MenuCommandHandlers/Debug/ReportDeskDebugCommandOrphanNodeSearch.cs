using System;
using System.Windows.Forms;
using Agora.Console;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.GUI.Console.Forms.Debug;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug
{    
    /// <summary>
    /// Orphan Node Search.
    /// </summary>
    public class ReportDeskDebugCommandOrphanNodeSearch : Command
    {
        /// <summary>
        /// The ID of the Event.
        /// </summary>
        public const string CommandID = "OrphanNodeSearch";

        /// <summary>
        /// The display text of this command.
        /// </summary>
        public const string CommandText = "&Orphan Node Search";
        /// <summary>
        /// Only the console's user is read from this; the search does not depend on which node is
        /// selected.
        /// </summary>
        private ReportDeskConsole _console;

        /// <summary>
        /// Constructs a new Orphan Node Search Debug Command.
        /// </summary>
        /// <param name="console">The current ReportDesk Console.</param>
        public ReportDeskDebugCommandOrphanNodeSearch(ReportDeskConsole console) : 
            base(CommandText)
        {
            this._console = console;
            this.ID = CommandID;
        }

        /// <summary>
        /// This method is called when the event will execute.
        /// </summary>
        /// <returns>True if the event executed correctly, false otherwise.</returns>
        public override bool Execute()
        {
            try
            {
                // No node check is needed here, since the search form receives only the current
                // user.
                frmOrphanNodeSearch viewer = new frmOrphanNodeSearch(_console.User);
                viewer.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // Returns false on every path, including a successful search and a shown error.
            return (false);
        }
    }
}
