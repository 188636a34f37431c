using System;
using System.Windows.Forms;
using Agora.Console;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.GUI.Console.Forms.Debug;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug
{    
    /// <summary>
    /// System Settings.
    /// </summary>
    public sealed class ReportDeskDebugCommandSystemSettings : Command
    {
        /// <summary>
        /// The ID of the Event.
        /// </summary>
        public const string CommandID = "DebugSystemSettings";

        /// <summary>
        /// The display text of this command.
        /// </summary>
        public const string CommandText = "&System Settings";
        /// <summary>
        /// Stored by the constructor but never read by Execute, which needs no console state.
        /// </summary>
        private ReportDeskConsole _console;

        /// <summary>
        /// Constructs a new System Settings Debug Command.
        /// </summary>
        /// <param name="console">The current ReportDesk Console.</param>
        public ReportDeskDebugCommandSystemSettings(ReportDeskConsole console) : 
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
                // The settings form takes no console state and is shown modally.
                SystemSettings viewer = new SystemSettings();
                viewer.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // Always returns false, even after the settings dialog has closed normally.
            return (false);
        }
    }
}
