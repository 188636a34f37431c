/*
 * Opens a modal debug viewer for the console's selected node, giving it the node, the current user
 * and the selected document. With no node selected it shows a prompt and opens nothing. Any
 * exception raised while building or showing the viewer is shown in an error box instead of
 * propagating.
 */
using System;
using System.Windows.Forms;
using Agora.Console;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.GUI.Console.Forms.Debug;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers.Debug
{    
    internal class ReportDeskDebugCommandMetaDataViewer : Command
    {
        public const string CommandID = "MetaDataViewer";
        public const string CommandText = "&Meta Data Viewer";

        private ReportDeskConsole _console;

        public ReportDeskDebugCommandMetaDataViewer(ReportDeskConsole console) : 
            base(CommandText)
        {
            this._console = console;
            this.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                // The selection is checked before the viewer is built, because the viewer's
                // constructor receives the node directly.
                if (_console.SelectedNode == null)
                {
                    MessageBox.Show("Select a valid " + ReportDeskCommon.ReportDeskTitle + " Node First", ReportDeskCommon.ReportDeskTitle);
                    return (false);
                }
                frmMetaDataViewer viewer = new frmMetaDataViewer(_console.SelectedNode, _console.User, _console.SelectedDocument);
                viewer.ShowDialog();
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            return (false);
        }
    }
}
