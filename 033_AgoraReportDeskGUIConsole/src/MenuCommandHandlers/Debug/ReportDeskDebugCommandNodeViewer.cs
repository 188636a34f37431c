using System;
using System.Windows.Forms;
using Agora.Console;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.GUI.Console.Forms.Debug;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug
{    
    /// <summary>
    /// Node Viewer.
    /// </summary>
    public sealed class ReportDeskDebugCommandNodeViewer : Command
    {
        /// <summary>
        /// The ID of the Event.
        /// </summary>
        public const string CommandID = "DebugNodeViewer";

        /// <summary>
        /// The display text of this command.
        /// </summary>
        public const string CommandText = "Node &Viewer";
        /// <summary>
        /// Set once in the constructor; Execute reads the current selection and user from it on
        /// every call.
        /// </summary>
        private ReportDeskConsole _console;

        /// <summary>
        /// Constructs a new Node Viewer Debug Command.
        /// </summary>
        /// <param name="console">The current ReportDesk Console.</param>
        public ReportDeskDebugCommandNodeViewer(ReportDeskConsole console) : 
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
                // A node must be selected first; otherwise a message is shown and no viewer opens.
                if (_console.SelectedNode == null)
                {
                    MessageBox.Show("Select a valid " + ReportDeskCommon.ReportDeskTitle + " Node First", ReportDeskCommon.ReportDeskTitle);
                    return (false);
                }
                // Shown modally, so the console waits until the viewer is closed.
                NodeDetailsViewer viewer = new NodeDetailsViewer(_console.SelectedNode, _console.User);
                viewer.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            // Returns false on every path, so callers cannot use the result to tell success from
            // failure.
            return (false);
        }
    }
}
