/*
 * Shows the publishing queue held by the ReportDeskPublishingManager singleton in a list view,
 * where row i always stands for manager entry i. Manager events may arrive off the UI thread, so
 * the handlers use Invoke to run the rebuild, in-place update or tree refresh on the form's own
 * thread. Buttons pass the selected row index straight to the manager as an entry index. Closing
 * only hides the form, so the instance and its event subscriptions stay alive and can be shown
 * again.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Agora.ReportDesk.GUI.Console.Publishing;

namespace Agora.ReportDesk.GUI.Console.Forms
{
    public partial class frmPublishingManager : Form
    {
        /// <summary>
        /// Delegates are created once in the constructor and handed to Invoke by the event
        /// handlers.
        /// </summary>
        private UpdatePublishingList _UpdatePublishingList;
        private DisplayPublishingList _DisplayPublishingList;
        private Agora.ReportDesk.GUI.Console.ReportDeskConsole _console;
        private RefreshConsoleTree _RefreshConsoleTree;

        public frmPublishingManager(Agora.ReportDesk.GUI.Console.ReportDeskConsole console)
        {
            InitializeComponent();
            _console = console;

            _RefreshConsoleTree = RefreshTree;

            // TransWindowsForm takes a ref Form, and this cannot be passed by ref, so a local copy
            // of the reference is passed.
            Form form = this;
            _console.oAgora.Culture.TransWindowsForm(ref form);

            _DisplayPublishingList = this.DisplayPublishingList;
            _UpdatePublishingList = this.UpdatePublishingList;

            // These subscriptions last as long as the form, because closing only hides it.
            ReportDeskPublishingManager.Instance.Updated += Instance_Updated;
            ReportDeskPublishingManager.Instance.EntryListUpdated += Instance_EntryListUpdated;
        }


        #region "Display List"
        /// <summary>
        /// Clears and rebuilds every row from the manager's current entries, so row indexes match
        /// entry indexes again after entries are added, removed or reordered. Each row gets the
        /// title, the translated state, the percent with a "%" suffix and the status message.
        /// </summary>
        private void DisplayPublishingList()
        {
            this.lvPublishing.Items.Clear();
            ListViewItem item = null;
            for (int i = 0; i < ReportDeskPublishingManager.Instance.Count; i++)
            {
                item = new ListViewItem();
                item.Text = ReportDeskPublishingManager.Instance[i].Node.Title;
                switch (ReportDeskPublishingManager.Instance[i].PublishingState)
                {
                    case ReportDeskPublishingStates.Publishing:
                        item.SubItems.Add(_console.oAgora.Culture.TransMes("@PUBLISHING"));
                        break;
                    case ReportDeskPublishingStates.GettingOptions:
                        item.SubItems.Add(_console.oAgora.Culture.TransMes("@OPTIONS_GET"));
                        break;
                    case ReportDeskPublishingStates.Cancelled:
                        item.SubItems.Add(_console.oAgora.Culture.TransMes("@PH_CANCELLED"));
                        break;
                    case ReportDeskPublishingStates.Failed:
                        item.SubItems.Add(_console.oAgora.Culture.TransMes("@FAILED"));
                        break;
                    case ReportDeskPublishingStates.Finished:
                        item.SubItems.Add(_console.oAgora.Culture.TransMes("@FINISHED"));
                        break;
                    case ReportDeskPublishingStates.Waiting:
                        item.SubItems.Add(_console.oAgora.Culture.TransMes("@PENDING"));
                        break;
                }
                item.SubItems.Add(ReportDeskPublishingManager.Instance[i].PercentComplete + "%");
                item.SubItems.Add(ReportDeskPublishingManager.Instance[i].StatusMessage);
                this.lvPublishing.Items.Add(item);
            }
        }

        #endregion

        #region "Update List"

        /// <summary>
        /// Rewrites the subitems of existing rows in place and assumes the row count equals the
        /// manager count, which Instance_Updated checks before choosing this path. It also counts
        /// waiting entries and takes the window-title percent from the last entry that is
        /// Publishing or GettingOptions.
        /// </summary>
        private void UpdatePublishingList()
        {
            int numPending = 0;
            int currentPercentComplete = 0;
            bool foundProcessing = false;
            for (int i = 0; i < ReportDeskPublishingManager.Instance.Count; i++)
            {
                switch (ReportDeskPublishingManager.Instance[i].PublishingState)
                {
                    case ReportDeskPublishingStates.Publishing:
                        this.lvPublishing.Items[i].SubItems[1].Text = _console.oAgora.Culture.TransMes("@PUBLISHING");
                        currentPercentComplete = ReportDeskPublishingManager.Instance[i].PercentComplete;
                        foundProcessing = true;
                        break;
                    case ReportDeskPublishingStates.GettingOptions:
                        this.lvPublishing.Items[i].SubItems[1].Text = _console.oAgora.Culture.TransMes("@OPTIONS_GET");
                        currentPercentComplete = ReportDeskPublishingManager.Instance[i].PercentComplete;
                        foundProcessing = true;
                        break;
                    case ReportDeskPublishingStates.Cancelled:
                        this.lvPublishing.Items[i].SubItems[1].Text = _console.oAgora.Culture.TransMes("@PH_CANCELLED");
                        break;
                    case ReportDeskPublishingStates.Failed:
                        this.lvPublishing.Items[i].SubItems[1].Text = _console.oAgora.Culture.TransMes("@FAILED");
                        break;
                    case ReportDeskPublishingStates.Finished:
                        this.lvPublishing.Items[i].SubItems[1].Text = _console.oAgora.Culture.TransMes("@FINISHED");
                        break;
                    case ReportDeskPublishingStates.Waiting:
                        this.lvPublishing.Items[i].SubItems[1].Text = _console.oAgora.Culture.TransMes("@PENDING");
                        numPending++;
                        break;
                }
                // A negative percent is shown as "..." instead of a number.
                if (ReportDeskPublishingManager.Instance[i].PercentComplete < 0)
                {
                    this.lvPublishing.Items[i].SubItems[2].Text = "...";
                }
                else
                {
                    this.lvPublishing.Items[i].SubItems[2].Text = ReportDeskPublishingManager.Instance[i].PercentComplete + "%";
                }
                this.lvPublishing.Items[i].SubItems[3].Text = ReportDeskPublishingManager.Instance[i].StatusMessage;

                // The status box follows the single selected row; with no single selection it is
                // cleared.
                if (lvPublishing.SelectedItems.Count == 1)
                {
                    if (lvPublishing.SelectedItems[0].Index == i)
                    {
                        DisplayStatus(i);
                    }
                }
                else
                {
                    rtbStatus.Text = "";
                }
            }

            // Example: two Waiting entries and one Publishing entry at 40 give the title
            // "@PUBLISH_MANAGE" text plus " - " plus "@PROGRESS_%PEND" filled with "40" and "2".
            // With nothing waiting but one entry active, the title ends in " - 40%"; with neither,
            // only the title text is shown.
            if (numPending > 0)
            {
                this.Text = _console.oAgora.Culture.TransMes("@PUBLISH_MANAGE") + " - " + _console.oAgora.Culture.TransMes("@PROGRESS_%PEND", "" + currentPercentComplete, "" + numPending);
            }
            else
            {
                if (foundProcessing)
                {
                    this.Text = _console.oAgora.Culture.TransMes("@PUBLISH_MANAGE") + " - " + currentPercentComplete + "%";
                }
                else
                {
                    this.Text = _console.oAgora.Culture.TransMes("@PUBLISH_MANAGE");
                }
            }
        }
        #endregion

        #region "Event handling"
        /// <summary>
        /// A change to the entry list itself always triggers a full rebuild.
        /// </summary>
        private void Instance_EntryListUpdated()
        {
            this.Invoke(_DisplayPublishingList);
        }

        /// <summary>
        /// A count mismatch means entries were added or removed, so updating rows by index would
        /// not line up and a rebuild is done instead. A completed entry also refreshes its node in
        /// the console tree, found by node ID.
        /// </summary>
        private void Instance_Updated(ReportDeskPublishingEntry entry)
        {
            if (this.lvPublishing.Items.Count != ReportDeskPublishingManager.Instance.Count)
            {
                this.Invoke(_DisplayPublishingList);
            }
            else
            {
                this.Invoke(_UpdatePublishingList);
            }

            if (entry.IsCompleted)
            {
                this.Invoke(_RefreshConsoleTree, entry.Node.NodeID);
            }
        }

        /// <summary>
        /// Finds the console tree node for the ID and refreshes it for the current user. Any
        /// exception is swallowed, so a node that cannot be found does not stop the update path.
        /// </summary>
        private void RefreshTree(int nodeID)
        {
            try
            {
                Agora.ReportDesk.GUI.Console.ReportDeskTreeNode node = _console.FindTreeNode(nodeID);
                Agora.ReportDesk.GUI.Console.ReportDeskConsoleDisplay.refreshNode(node, _console.User, _console);
            }
            catch (Exception)
            {
            }
        }

        #endregion

        /// <summary>
        /// Cancelling the close and hiding keeps the form and its subscriptions for later reuse.
        /// </summary>
        private void frmPublishingManager_FormClosing(object sender, FormClosingEventArgs e)
        {
            e.Cancel = true;
            this.Hide();
        }

        /// <summary>
        /// This handler and the move-down, remove and abort handlers do nothing unless exactly one
        /// row is selected. They pass that row's index to the manager as the entry index.
        /// </summary>
        private void cmdMoveUp_Click(object sender, EventArgs e)
        {
            if (this.lvPublishing.SelectedItems.Count != 1)
            {
                return;
            }
            ReportDeskPublishingManager.Instance.MoveUp(this.lvPublishing.SelectedItems[0].Index);
        }

        private void cmdMoveDown_Click(object sender, EventArgs e)
        {
            if (this.lvPublishing.SelectedItems.Count != 1)
            {
                return;
            }
            ReportDeskPublishingManager.Instance.MoveDown(this.lvPublishing.SelectedItems[0].Index);
        }

        private void cmdRemove_Click(object sender, EventArgs e)
        {
            if (this.lvPublishing.SelectedItems.Count != 1)
            {
                return;
            }
            ReportDeskPublishingManager.Instance.Remove(this.lvPublishing.SelectedItems[0].Index);
        }

        /// <summary>
        /// Clean-up acts on the manager as a whole and needs no selection.
        /// </summary>
        private void cmdCleanUp_Click(object sender, EventArgs e)
        {
            ReportDeskPublishingManager.Instance.CleanUp();
        }

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            if (this.lvPublishing.SelectedItems.Count != 1)
            {
                return;
            }
            ReportDeskPublishingManager.Instance.Abort(this.lvPublishing.SelectedItems[0].Index);
        }

        /// <summary>
        /// Selects the entry's node in its tree view by casting its tree node's Extender to a
        /// TreeNode. Any failure, such as a bad cast or a null view, is ignored.
        /// </summary>
        private void lvPublishing_DoubleClick(object sender, EventArgs e)
        {
            if (this.lvPublishing.SelectedItems.Count != 1)
            {
                return;
            }
            try
            {
                ((TreeNode)ReportDeskPublishingManager.Instance[this.lvPublishing.SelectedItems[0].Index].TreeNode.Extender).TreeView.SelectedNode = (TreeNode)ReportDeskPublishingManager.Instance[this.lvPublishing.SelectedItems[0].Index].TreeNode.Extender;
            }
            catch (Exception)
            {
            }
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            this.Hide();
        }

        /// <summary>
        /// The status box is cleared first, so a cleared or multiple selection leaves it empty.
        /// </summary>
        private void lvPublishing_SelectedIndexChanged(object sender, EventArgs e)
        {
            rtbStatus.Text = "";
            if (this.lvPublishing.SelectedItems.Count != 1)
            {
                return;
            }
            // Abort is enabled only when the selected entry is Publishing or GettingOptions and
            // its document handler reports SupportsAborting.
            if (ReportDeskPublishingManager.Instance[this.lvPublishing.SelectedItems[0].Index].PublishingState == ReportDeskPublishingStates.Publishing ||
                ReportDeskPublishingManager.Instance[this.lvPublishing.SelectedItems[0].Index].PublishingState == ReportDeskPublishingStates.GettingOptions)
            {
                this.cmdCancel.Enabled = ReportDeskPublishingManager.Instance[this.lvPublishing.SelectedItems[0].Index].DocumentHandler.SupportsAborting;
            }
            else
            {
                this.cmdCancel.Enabled = false;
            }

            DisplayStatus(lvPublishing.SelectedItems[0].Index);
        }

        /// <summary>
        /// Example: title "Sales" at 40 percent gives "Sales (% 40)", then a blank line, then a
        /// space followed by the status message.
        /// </summary>
        private void DisplayStatus(int index)
        {
            string txt = "";
            txt = ReportDeskPublishingManager.Instance[index].Node.Title + " (% " + ReportDeskPublishingManager.Instance[index].PercentComplete + ")\r\n";
            txt += "\r\n " + ReportDeskPublishingManager.Instance[index].StatusMessage;

            this.rtbStatus.Text = txt;
        }


    }
}
