/*
 * Menu command that shows the NodeProperties dialog for the selected node. It passes the node, the
 * user, the tree node's display text, the full path of the parent tree node and the culture.
 * Without a selected node it shows an invalid selection message and returns false; after the
 * dialog closes, or on any exception, it returns true.
 */
using System;
using System.Windows.Forms;
using Agora.Console;

using Agora.ReportDesk.GUI.Console.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Data;


namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// Properties Command Handler
	/// </summary>
	public sealed class ReportDeskCommandProperties : Command
	{
        /// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "ViewProperties";

		/// <summary>
		/// Command Title
		/// </summary>
		public const string CommandText = "@PROPERTIES&";

        private ReportDeskConsole _console;

        public ReportDeskCommandProperties(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@PROPERTIES&"))
        {
            _console = console;

			base.ID = CommandID;

        }

        public override bool Execute()
        {
            try
            {
                if (_console.SelectedNode == null)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@INVALID_SELECT"), ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK,MessageBoxIcon.Error);
                    return false;
                }
                
                // The location shown is the FullPath of the parent's Extender cast to a WinForms
                // TreeNode. A selected tree node with no parent makes this throw, and the catch
                // shows the error.
                NodeProperties lProperties = new NodeProperties(_console.SelectedNode,
                                                                _console.User,
                                                                _console.SelectedTreeNode.Text,
                                                                ((TreeNode)_console.SelectedTreeNode.Parent.Extender).FullPath,
                                                                null, _console.oAgora.Culture);
                lProperties.ShowDialog();
                return true;
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle,                                 
                                MessageBoxButtons.OK, MessageBoxIcon.Error);
                return true;
            }
        }
	}
}
