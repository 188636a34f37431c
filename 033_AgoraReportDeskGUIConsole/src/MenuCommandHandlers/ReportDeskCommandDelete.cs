/*
 * Menu command that deletes the selected item. Items with a negative selected ID are removed
 * through the selected document's DynamicItemDelete after a confirmation, and then their parent is
 * refreshed. Other items must pass a null check, a Full access security check and a confirmation
 * before ReportDeskBaseDocument.DeleteNode runs. During that call a second thread shows a progress
 * form that polls the shared volatile flag and closes once Execute clears the flag in finally. The
 * selected node and tree node are kept in fields because the progress thread reads the tree node's
 * text.
 */
using System;
using System.Windows.Forms;
using System.Threading;
using Agora.Console;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.GUI.Console.Data;
using Agora.ReportDesk.GUI.Console.Forms;
using Agora.Needle;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// Delete Command Handler
	/// </summary>
    public sealed class ReportDeskCommandDelete : Command
    {
		/// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "FileEditDelete";

		/// <summary>
		/// Command Title
		/// </summary>
		public const string CommandTitle = "@DELETE&";

        private ReportDeskConsole _console;
        /// <summary>
        /// This flag is shared with the progress thread. Execute sets it true before starting
        /// ShowForm and false when the delete ends, and it is volatile so the polling loop sees the
        /// change.
        /// </summary>
        private volatile bool showing;
        private ReportDeskNode selectedNode = null;
        /// <summary>
        /// This is stored as a field, not a local, so ShowForm on the other thread can read its
        /// Text for the progress message.
        /// </summary>
        private ReportDeskTreeNode selectedTreeNode = null;

        public ReportDeskCommandDelete(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@DELETE&"))
        {
            _console = console;

			base.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                // A negative selected ID takes the dynamic item path, which skips the security
                // check and the progress form used for stored nodes below.
                if (_console.SelectedNodeID < 0)
                {
                    if (MessageBox.Show(_console.oAgora.Culture.TransMes("@DELETE_ITEM?"),ReportDeskCommon.ReportDeskTitle,
                                        MessageBoxButtons.YesNo,MessageBoxIcon.Question).Equals(DialogResult.No))
                    { 
                        return false;
                    }

                    _console.SelectedDocument.DynamicItemDelete(
                        _console.SelectedNodeID,
                        _console.User);
                    
                    // The parent is refreshed rather than the deleted node itself, so the removed
                    // entry drops out of its list.
                    ReportDeskConsoleDisplay.refreshNode(_console.SelectedTreeNode.Parent as ReportDeskTreeNode, _console.User, _console);
                    return false;
                }

                selectedNode = _console.SelectedNode;
                selectedTreeNode = _console.SelectedTreeNode;

                if (selectedNode == null)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@INVALID_SELECT"), ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK,MessageBoxIcon.Error);

                    return false;
                }

                // Deleting needs Full access, and lower modes are refused before the user is asked
                // to confirm.
                if (!ReportDeskData.HasSecurityAccess(selectedNode,_console.User,ReportDeskSecurity.SecurityModes.Full))
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@ACCESS_DEN"), 
                                    ReportDeskCommon.ReportDeskTitle, 
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Error);
                    return false;
                }

                _console.Logger.add("Menu Delete","Request To Delete Selected Items");

                if (MessageBox.Show(_console.oAgora.Culture.TransMes("@DELETE_ITEM?"), 
                                    ReportDeskCommon.ReportDeskTitle, 
                                    MessageBoxButtons.YesNo, 
                                    MessageBoxIcon.Question).Equals(DialogResult.No))
                {
                    return false;
                }

                // The flag is raised before the thread starts so the loop in ShowForm does not
                // exit on its first check.
                showing = true;
                Thread t = new Thread(ShowForm);
                t.Start();

                try
                {
                    // A false result takes the error branch below. The tree is refreshed in both
                    // cases so it matches the stored state.
                    if (ReportDeskBaseDocument.DeleteNode(selectedNode, _console.User))
                    { 
                        try
                        {
                            ReportDeskConsoleDisplay.removeTreeItem(selectedTreeNode,_console);
                        }
                        catch (Exception ex)
                        {
                            MessageBox.Show("Failed To Remove Node From Console - " + ex.Message, 
                                            ReportDeskCommon.ReportDeskTitle, 
                                            MessageBoxButtons.OK, 
                                            MessageBoxIcon.Error);

                            // If removing the tree item failed, refreshing the node rereads its
                            // state so the console tree is not left showing a stale view.
                            ReportDeskConsoleDisplay.refreshNode(selectedTreeNode,_console.User,_console);

                            return false;
                        }

						ReportDeskConsoleDisplay.refreshNode(selectedTreeNode, _console.User, _console);
                        return true;
                    }
                    else
                    {
                        MessageBox.Show(_console.oAgora.Culture.TransMes("@ITEM_REMOVE_ER"), 
                                        ReportDeskCommon.ReportDeskTitle, 
                                        MessageBoxButtons.OK, 
                                        MessageBoxIcon.Error);
                        ReportDeskConsoleDisplay.refreshNode(selectedTreeNode,_console.User,_console);

                        return true;
                    }                    
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Failed To Remove Node From Database - " + ex.Message, 
                                    ReportDeskCommon.ReportDeskTitle, 
                                    MessageBoxButtons.OK, 
                                    MessageBoxIcon.Error);

                    ReportDeskConsoleDisplay.refreshNode(selectedTreeNode, _console.User, _console);

                    return false;
                }
                finally
                { 
                    // This runs on every exit from the inner try, including the returns above, so
                    // the progress loop always stops.
                    showing = false;
                }
            }
            catch (Exception ex)
            { 
                // The flag is cleared again for exceptions thrown outside the inner try.
                showing = false;
                
                MessageBox.Show(ex.Message,ReportDeskCommon.ReportDeskTitle,                                 
                                MessageBoxButtons.OK,MessageBoxIcon.Error);
                return true;
            }
        }

        /// <summary>
        /// Runs on the thread started by Execute. It shows the progress form, pumps messages with
        /// Application.DoEvents every 100 ms while showing stays true, and then cancels the form.
        /// </summary>
        private void ShowForm()
        {
            frmProgress fProgress = new frmProgress(ReportDeskCommon.ReportDeskTitle, _console.oAgora.Culture.TransMes("@DELETING%", selectedTreeNode.Text));

            fProgress.Show();

            while (showing)
            {
                Application.DoEvents();
                Thread.Sleep(100);
            }

            fProgress.Cancel();
        }
    }
}
