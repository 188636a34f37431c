/*
 * Lets the user pick one bulk action (publish, delete or save) over the items found beneath the
 * console's selected node, shows those items as a checkable tree, and runs the action on a worker
 * thread while a modal progress dialog is open. Changing the action swaps the single filter on the
 * search wizard, re-runs its search and rebuilds the tree. Checked and expanded items are
 * remembered across rebuilds as comma-wrapped NodeID lists, and a running count of checked nodes
 * enables the Execute button. Execute asks for confirmation or a folder, creates the progress
 * dialog, starts the worker and blocks in ShowDialog until the worker reports completion; the
 * worker walks the tree's checked nodes and reports to that dialog through the shared _progress
 * field.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Agora.ReportDesk.GUI.Console;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Common;
using System.Threading;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Publishing;

namespace Agora.ReportDesk.GUI.Console.Wizards
{
    public class frmBulkWizard : Form
    {
        /// <summary>
        /// Values match the order in which the constructor adds the three captions to cmboActions,
        /// so SelectedIndex can be cast straight to this enum.
        /// </summary>
        private enum Actions
        {
            Publish = 0,
            Delete = 1,
            Save = 2
        }

        /// <summary>
        /// Items whose Category equals this value are never checkable for Publish or Save and are
        /// skipped by the publish and save walks; Delete does not exclude them.
        /// </summary>
        private const int DynamicItemID = 100000;

        private ReportDeskConsole _console;
        /// <summary>
        /// Holds the filter list and the search result tree; RootItem and its children supply the
        /// items shown in tvSelection.
        /// </summary>
        private ReportDeskBulkWizard _wizard;
        /// <summary>
        /// Top tree node for the wizard's root item; it has no Tag, which is how BeforeCheck,
        /// AfterCheck and the expand handlers recognise and skip it.
        /// </summary>
        private TreeNode _rootNode;
        /// <summary>
        /// Created anew for each Execute and shared with the worker thread, which logs to it,
        /// updates its bar and reads its Aborted flag.
        /// </summary>
        private frmBulkWizardProgress _progress;
        /// <summary>
        /// Checked NodeIDs, each wrapped in commas; with IDs 5 and 12 checked it reads ",5,,12,".
        /// Searching for ",1," cannot match inside ",12,", because both ends of every ID are
        /// marked.
        /// </summary>
        private string _selectionBuffer = "";
        /// <summary>
        /// Built up during a rebuild from the IDs still present and still checked, then replaces
        /// _selectionBuffer.
        /// </summary>
        private string _newSelectionBuffer = "";
        /// <summary>
        /// Expanded NodeIDs in the same comma-wrapped form, used to re-expand nodes after a
        /// rebuild.
        /// </summary>
        private string _expandedBuffer = "";
        private bool _rootItemIsPublishable = true;
        /// <summary>
        /// Number of checked nodes; set during a rebuild and moved by one per toggle in
        /// BeforeCheck.
        /// </summary>
        private int _checkedCount;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.TreeView tvSelection;
        private System.Windows.Forms.Button cmdClose;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ComboBox cmboActions;
        private System.Windows.Forms.Button cmdExecute;
        private System.Windows.Forms.ContextMenuStrip contextMenuStrip1;
        private System.Windows.Forms.ToolStripMenuItem toolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem allToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem childrenToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem selectToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem allItemsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem allChildItemsToolStripMenuItem;

        public frmBulkWizard(ReportDeskConsole console)
        {
            InitializeComponent();
            _console = console;

            // The wizard searches from the console's selected node, so that node's item becomes
            // the root shown in the tree.
            _wizard = new ReportDeskBulkWizard(_console.SelectedNode, _console);
            _rootNode = new TreeNode();
            _rootNode.Text = _wizard.RootItem.Title;            
            // The image list is keyed by IconKey and each icon is added only once; PopulateFrom
            // relies on the same list for every child node.
            if (!imageList1.Images.ContainsKey(_wizard.RootItem.IconKey)) imageList1.Images.Add(_wizard.RootItem.IconKey, _wizard.RootItem.Icon);
            _rootNode.ImageKey = _wizard.RootItem.IconKey;
            _rootNode.SelectedImageKey = _wizard.RootItem.IconKey;
            _rootNode.StateImageKey = _wizard.RootItem.IconKey;

            if (_console.SelectedDocument == null || _console.SelectedNode == null)
            {
                _rootItemIsPublishable = false;
            }
            else
            {
                _rootItemIsPublishable = _console.SelectedDocument.GetIsPublishable(_console.SelectedNode, _console.User);
            }            

            tvSelection.Nodes.Add(_rootNode);

            cmboActions.Items.Add(_console.oAgora.Culture.TransMes("@PUBLISH"));
            cmboActions.Items.Add(_console.oAgora.Culture.TransMes("@DELETE"));
            cmboActions.Items.Add(_console.oAgora.Culture.TransMes("@SAVE"));
            // Setting the index raises SelectedIndexChanged, which adds the Publish filter, runs
            // the first search and fills the tree.
            cmboActions.SelectedIndex = 0;

            // The form is copied into a Form variable because a ref argument must be a variable of
            // exactly the parameter's type.
            Form form = this;
            _console.oAgora.Culture.TransWindowsForm(ref form);
        }

        private void cmdClose_Click(object sender, EventArgs e)
        {
            this.Close();
            // Dispose follows Close so the form's components, including the image list, are
            // released at once.
            this.Dispose();
        }       

        /// <summary>
        /// Rebuilds every node under the root from the latest search result, restoring checks and
        /// expansion from the buffers.
        /// </summary>
        private void DisplayTree()
        {
            _checkedCount = 0;
            _newSelectionBuffer = "";
            // PopulateFrom reads the old _selectionBuffer while writing _newSelectionBuffer; the
            // swap must come after it, or restored checks would be lost as they are read.
            PopulateFrom(_wizard.RootItem, _rootNode);
            _rootNode.Expand();
            _selectionBuffer = _newSelectionBuffer;
            // With nothing restored as checked, Execute stays disabled until the user checks a
            // node.
            cmdExecute.Enabled = _checkedCount > 0;
        }

        /// <summary>
        /// Recursively mirrors a search item's children under the given tree node, after clearing
        /// that node's existing children.
        /// </summary>
        private void PopulateFrom(ReportDeskSearchItem item, TreeNode parent)
        {            
            parent.Nodes.Clear();
            TreeNode node;
            bool check = false;
            for (int i = 0; i < item.Count; i++)
            {
                node = new TreeNode();
                node.Text = item[i].Title;                
                node.Tag = item[i];

                // A child starts checked only if its NodeID was checked before the rebuild, so
                // checks survive a change of action or a re-search.
                check = _selectionBuffer.IndexOf("," + item[i].NodeID + ",") != -1;

                // For Publish and Save the restored check is dropped when the Category of the item
                // being populated equals DynamicItemID, matching what BeforeCheck refuses.
                switch ((Actions)cmboActions.SelectedIndex)
                {
                    case Actions.Publish:
                    case Actions.Save:
                        if (item.Category == DynamicItemID) check = false;
                        break;
                }
                node.Checked = check;

                // The count is kept here directly, because BeforeCheck, which normally maintains
                // it, is not what sets these initial checks.
                if (check)
                {                    
                    _newSelectionBuffer += "," + item[i].NodeID + ",";
                    _checkedCount++;
                }
                if (!imageList1.Images.ContainsKey(item[i].IconKey)) imageList1.Images.Add(item[i].IconKey, item[i].Icon);
                node.ImageKey = item[i].IconKey;
                node.SelectedImageKey = item[i].IconKey;
                node.StateImageKey = item[i].IconKey;
                parent.Nodes.Add(node);
                // Children are filled in before the expand test, so a restored expansion opens a
                // node that already holds its subtree.
                this.PopulateFrom(item[i], node);

                if (_expandedBuffer.IndexOf("," + item[i].NodeID +",") != -1)
                {
                    node.Expand();
                }
            }            
        }

        private void lvFilters_ItemChecked(object sender, ItemCheckedEventArgs e)
        {
            _wizard.getFilterAt(e.Item.Index).IsEnabled = e.Item.Checked;
            _wizard.Search();
            DisplayTree();
        }

        /// <summary>
        /// Runs on a worker thread started by cmdExecute_Click and ends by calling PublishComplete
        /// in every path, which the dialog waits for.
        /// </summary>
        private void RemoveItems()
        {
            try
            {
                // Waits 2000 ms before any call on _progress; the UI thread starts this thread and
                // only afterwards calls ShowDialog.
                Thread.Sleep(2000);
                List<ReportDeskSearchItem> items = new List<ReportDeskSearchItem>();
                for (int i = 0; i < _rootNode.Nodes.Count; i++)
                {
                    // Only top-level checked nodes are collected; below a checked node no
                    // descendants are added to the list.
                    FindCheckedItems(_rootNode.Nodes[i], items);
                }

                for (int i = 0; i < items.Count; i++)
                {
                    _progress.AppendLog(_console.oAgora.Culture.TransMes("@DELETING%", "'" + items[i].Title + "'"));
                    // A negative NodeID marks a dynamic item, which is removed through the
                    // document for its Category rather than as a stored node.
                    if (items[i].NodeID < 0)
                    {                        
                        ReportDeskBaseDocument document = ReportDeskDocuments.getDocument(items[i].Category);                        
                        document.DynamicItemDelete(items[i].NodeID, _console.User);
                    }
                    else
                    {                        
                        // The node is loaded with Full security mode before it is passed to
                        // DeleteNode.
                        ReportDeskBaseDocument.DeleteNode(ReportDeskData.GetNode(items[i].NodeID, items[i].Category, _console.User, ReportDeskSecurity.SecurityModes.Full), _console.User);
                    }
                    // Progress is reported before counting the item just done, so with 4 items the
                    // bar reads 0, 25, 50, 75 and only reaches 100 after the loop.
                    _progress.UpdateProgrss((int)(((float)i / (float)items.Count) * 100));

                    // Aborting throws so the catch below logs the message and completes the
                    // dialog; items already deleted stay deleted.
                    if (_progress.Aborted) throw new Exception(_console.oAgora.Culture.TransMes("@ABORTED"));
                }
                _progress.UpdateProgrss(100);
                // With no checked items the loop is skipped and the log reports a count of 0.
                _progress.AppendLog(_console.oAgora.Culture.TransMes("@ITEMS_DELETED%", items.Count.ToString()));
                _progress.PublishComplete();
            }
            catch (Exception ex)
            {
                _progress.UpdateProgrss(100);
                _progress.AppendLog(ex.Message);
                _progress.PublishComplete();
            }
        }

        /// <summary>
        /// Adds a checked node's item and stops there; otherwise it descends into the children.
        /// </summary>
        private void FindCheckedItems(TreeNode node, List<ReportDeskSearchItem> items)
        {
            if (node.Checked)
            {
                items.Add((ReportDeskSearchItem)node.Tag);
                return;
            }

            for (int i = 0; i < node.Nodes.Count; i++)
            {
                FindCheckedItems(node.Nodes[i], items);
            }
        }

        private void cmboActions_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Exactly one filter is active at a time, chosen by the action; the buffers are kept,
            // so checks on items that still match carry over.
            _wizard.removeAllFilters();
            switch ((Actions)cmboActions.SelectedIndex)
            {
                case Actions.Delete:
                    _wizard.addFilter(new Filters.ReportDeskDeletableFilter());
                    break;
                case Actions.Publish:
                    _wizard.addFilter(new Filters.ReportDeskPublishableContentFilter());                    
                    break;
                case Actions.Save:
                    _wizard.addFilter(new Filters.ReportDeskSaveableFilter());
                    break;
            }
            _wizard.Search();
            DisplayTree();
        }

        private void cmdExecute_Click(object sender, EventArgs e)
        {
            try
            {
                switch ((Actions)this.cmboActions.SelectedIndex)
                {
                    case Actions.Delete:
                        // Answering No returns before any progress dialog or thread exists.
                        if (MessageBox.Show(this, _console.oAgora.Culture.TransMes("@BGT_CONFDEL"), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No) return;

                        _progress = new frmBulkWizardProgress(_console.oAgora.Culture.TransMes("@INITIALISE_GEN", "@DELETE"));
                        Form form = _progress;
                        _console.oAgora.Culture.TransWindowsForm(ref form);                        
                        _progress.Text = _console.oAgora.Culture.TransMes("@PROGRESS");
                        new Thread(new ThreadStart(RemoveItems)).Start();
                        // ShowDialog blocks this handler until the dialog closes, so the lines
                        // after it run only once the worker has finished or been aborted.
                        _progress.ShowDialog();
                        // Only Delete re-searches and redraws afterwards, because removed items
                        // must leave the tree.
                        _wizard.Search();
                        DisplayTree();
                        break;
                    case Actions.Publish:
                        if (MessageBox.Show(this, _console.oAgora.Culture.TransMes("@PUBLISH?","@ITEMS"), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No) return;

                        _progress = new frmBulkWizardProgress(_console.oAgora.Culture.TransMes("@INITIALISE_GEN", "@PUBLISH"));
                        Form form1 = _progress;
                        _console.oAgora.Culture.TransWindowsForm(ref form1);                        
                        _progress.Text = _console.oAgora.Culture.TransMes("@PROGRESS");
                        new Thread(new ThreadStart(PublishItems)).Start();
                        _progress.ShowDialog();
                        break;
                    case Actions.Save:
                        // The worker reads SelectedPath from this dialog, so it must be chosen
                        // before the thread starts.
                        if (folderBrowserDialog1.ShowDialog(this) == DialogResult.Cancel) return;

                        _progress = new frmBulkWizardProgress(_console.oAgora.Culture.TransMes("@INITIALISE_GEN", "@SAVE"));
                        Form form2 = _progress;
                        _console.oAgora.Culture.TransWindowsForm(ref form2);                        
                        _progress.Text = _console.oAgora.Culture.TransMes("@PROGRESS");
                        new Thread(new ThreadStart(SaveItems)).Start();
                        _progress.ShowDialog();
                        break;
                }
            }
            catch (Exception ex)
            {
                // Closes a progress dialog left open when starting or showing it threw, then shows
                // the error.
                if (_progress != null)
                {
                    _progress.Close();
                    _progress.Dispose();
                }
                MessageBox.Show(ex.Message);
            }
        }

        

        /// <summary>
        /// This searchs through all the selected items and throws up a dialog
        /// next populates a dictionary with these options are these are then passed
        /// to the publish methods,
        /// </summary>        
        private void PublishItems()
        {
            // Both collecting options and publishing run on this worker thread, so GatherOptions'
            // message boxes appear from here while the progress dialog is showing.
            try
            {
                Thread.Sleep(2000);
                Dictionary<string, ReportDeskPublishingOptions> options = new Dictionary<string, ReportDeskPublishingOptions>();
                _progress.AppendLog(_console.oAgora.Culture.TransMes("@OPTIONS_GET"));
                for (int i = 0; i < _rootNode.Nodes.Count; i++)
                {
                    GatherOptions(_rootNode.Nodes[i], options);
                }
                // When no checked item yields options, the run ends early with the completion
                // message and no publishing.
                if (options.Count == 0)
                {
                    _progress.AppendLog(_console.oAgora.Culture.TransMes("@PUBLISH_COMPET"));
                    _progress.PublishComplete();
                    return;
                }
                _progress.AppendLog(_console.oAgora.Culture.TransMes("@BGT_COMP"));
                _progress.AppendLog(_console.oAgora.Culture.TransMes("@PUBLISHING"));
                Dictionary<string, ReportDeskPublishingOptions>.Enumerator enumerator = options.GetEnumerator();
                int categoryID, itemID;
                string[] ids;
                ReportDeskBaseDocument doc;
                float current = 0;
                while (enumerator.MoveNext())
                {
                    // Keys are written by GatherOptions as "Category,NodeID", so "7,42" gives
                    // category 7 and node 42.
                    ids = enumerator.Current.Key.Split(',');
                    categoryID = int.Parse(ids[0]);
                    itemID = int.Parse(ids[1]);
                    doc = ReportDeskDocuments.getDocument(categoryID);
                    _progress.setDocHandler(doc);
                    ReportDeskNode node = ReportDeskData.GetNode(itemID, categoryID, _console.User, ReportDeskSecurity.SecurityModes.Publish);
                    _progress.AppendLog(_console.oAgora.Culture.TransMes("@PUBLISHING%",node.Title));
                    try
                    {
                        // The handler is attached only for the duration of this node's publish so
                        // its messages reach the progress dialog.
                        doc.PublishingEventChanged += new ReportDeskBaseDocument.PublishingEventHandler(doc_PublishingEventChanged);
                        doc.PublishNodeOnThisThread(node, enumerator.Current.Value, ReportDeskUser.generatePublishingUser("PUBLISHING_USER_KEY_PLACEHOLDER", _console.User.UserName, _console.User.Profile),false);
                        doc.PublishingEventChanged -= doc_PublishingEventChanged;
                    }
                    catch (Exception ex)
                    {
                        // A failure on one node is logged and the loop moves on to the next.
                        _progress.AppendLog(_console.oAgora.Culture.TransMes("@PUBLISHED_CANT",node.Title) + " - " + ex.Message);
                    }
                    current++;
                    // The count rises before the update, so 3 nodes give 33, 66 and 100.
                    _progress.UpdateProgrss((int)((current / options.Count )*100));
					if (_progress.Aborted) throw new Exception(_console.oAgora.Culture.TransMes("@ABORTED"));

                }
                _progress.AppendLog(_console.oAgora.Culture.TransMes("@PUBLISH_COMPET"));
                _progress.PublishComplete();
            }
            catch (Exception ex)
            {
                _progress.UpdateProgrss(100);
                _progress.AppendLog(ex.Message);
                _progress.PublishComplete();
            }
        }

        /// <summary>
        /// Only the message is passed to the dialog; the overall bar is driven by PublishItems.
        /// </summary>
        void doc_PublishingEventChanged(int percentComplete, string message, ref bool abort, int nodeID)
        {
            _progress.UpdateCurrentMessage(message);
        }

        /// <summary>
        /// Navigates through the treenodes and raises the options dialog
        /// </summary>
        private void GatherOptions(TreeNode treeNode, Dictionary<string, ReportDeskPublishingOptions> options)
        {
            // Unlike FindCheckedItems, this walk keeps going into the children of a checked node,
            // so a checked parent and a checked child each get their own options.
            if (treeNode.Checked)
            {
                ReportDeskSearchItem item = treeNode.Tag as ReportDeskSearchItem;
                if (item.Category != DynamicItemID)
                {
                    try
                    {
                        ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(item.Category);
                        // The node is loaded in Publish security mode and must pass
                        // GetIsPublishable before any options are asked for.
                        ReportDeskNode node = ReportDeskData.GetNode(item.NodeID, item.Category, _console.User, ReportDeskSecurity.SecurityModes.Publish);
                        if (doc.GetIsPublishable(node, _console.User))
                        {
                            _progress.AppendLog(_console.oAgora.Culture.TransMes("@OPTIONS_GET%", node.Title));
                            string buffer = ReportDeskBaseDocument.GetLastPublishedBuffer(node, _console.User);

                            bool replace = false;

                            // If the publishing options were found from a previous publishing of this node,

                            // ask the user if they wish to reload the publishing options selected last time
                            if (buffer.Length > 0)
                            {
                                DialogResult result = MessageBox.Show(_console.oAgora.Culture.TransMes("@PUBLISH_REDLS%",  node.Title), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
                                // Cancel throws OperationCanceledException, which the catch below
                                // rethrows, so PublishItems' outer catch logs it and ends the
                                // whole run.
                                if (result == DialogResult.Cancel) throw new OperationCanceledException(_console.oAgora.Culture.TransMes("@ABORTED"));


                                // Yes sets replace so the saved buffer is used; No still passes
                                // the buffer but with replace false.
                                replace = result == DialogResult.Yes;
                            }

                            // Add handling for translation when publishing a node
                            _console.AddTranslationHandlingToDoc(doc);

                            // Translation handling is attached to the document only around this
                            // call.
                            ReportDeskPublishingOptions publishingOptions = doc.GetPublishingOptions(new ReportDeskDefaultSettings(200, 20), buffer, replace, node, _console.User);

                            // Remove handling for translation when publishing a node
                            _console.RemoveTranslationHandlingToDoc(doc);


                            // The chosen options are stored as the node's new last-published
                            // buffer before publishing starts, so the next run can offer them
                            // again.
                            ReportDeskBaseDocument.SaveLastPublishedBuffer(publishingOptions.SaveToBuffer(), node, _console.User);
                            // Dictionary.Add throws on a repeated key; the catch below logs that
                            // like any other error for this item.
                            options.Add(item.Category + "," + item.NodeID, publishingOptions);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Every exception other than a cancel is logged and skipped so the
                        // remaining nodes are still visited.
                        if (ex is OperationCanceledException) throw;
                        _progress.AppendLog(_console.oAgora.Culture.TransMes("@OPTIONS_GET_ER") + " - " + ex.Message);
                    }
                }
            }
            for (int i = 0; i < treeNode.Nodes.Count; i++)
            {
                GatherOptions(treeNode.Nodes[i], options);
            }
        }

        /// <summary>
        /// Saves the seleceted items to a location selected by the use from a dialog
        /// each item is saved with its respective file type.
        /// </summary>
        private void SaveItems()
        {
            try
            {
                Thread.Sleep(2000);
                List<ReportDeskSearchItem> items = new List<ReportDeskSearchItem>();
                for (int i = 0; i < _rootNode.Nodes.Count; i++)
                {
                    // The first walk only counts the items that will be saved, giving SaveItem a
                    // total for the progress bar.
                    FindSavedItems(_rootNode.Nodes[i], items);
                }
                int count = 0;
                for (int i = 0; i < _rootNode.Nodes.Count; i++)
                {
                    // The count is passed by reference so it runs on across all top-level
                    // subtrees.
                    SaveItem(_rootNode.Nodes[i], folderBrowserDialog1.SelectedPath, ref count, items.Count);
                }
                _progress.AppendLog(_console.oAgora.Culture.TransMes("@ITEM_ALL_SAVED"));
                _progress.PublishComplete();
            }
            catch (Exception ex)
            {
                _progress.UpdateProgrss(100);
                _progress.AppendLog(ex.Message);
                _progress.PublishComplete();
            }
        }

        /// <summary>
        /// Uses the same tests as SaveItem (checked and Category not DynamicItemID), so the total
        /// equals the number of times SaveItem increments its count.
        /// </summary>
        private void FindSavedItems(TreeNode node, List<ReportDeskSearchItem> items) 
        {
            if (node.Checked &&
                (((ReportDeskSearchItem)node.Tag).Category != DynamicItemID))
            {
                items.Add(((ReportDeskSearchItem)node.Tag));
            }
            for (int i = 0; i < node.Nodes.Count; i++)
            {
                FindSavedItems(node.Nodes[i], items);
            }
        }

        /// <summary>
        /// Saves a checked node's item under path and recurses into its children using path plus
        /// this node's text as their folder.
        /// </summary>
        private void SaveItem(TreeNode treeNode, string path, ref int count, int max)
        {
            if (treeNode.Checked)
            {
                ReportDeskSearchItem item = (treeNode.Tag as ReportDeskSearchItem);

                if (item.Category != DynamicItemID)
                {
                    ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(item.Category);

                    _progress.AppendLog(_console.oAgora.Culture.TransMes("@SAVING%", item.Title));
                    if (item.NodeID < 0) // If it is a dynamic node
                    {
                        // Dynamic items are saved only when their document allows it, under the
                        // node's text with no extension added here.
                        if (doc.GetDynamicItemCanSaveAs(item.NodeID, _console.User))
                        {
                            doc.DynamicItemSaveAs(path + "\\" + treeNode.Text, item.NodeID, _console.User);
                        }
                    }
                    else
                    {
                        ReportDeskNode node = ReportDeskData.GetNode(item.NodeID, item.Category, _console.User, ReportDeskSecurity.SecurityModes.Publish);

                        // Stored nodes take their extension from the node's "Extension" attribute.
                        ReportDeskAttribute attribute = ReportDeskData.GetAttribute(node, "Extension", _console.User);
                        string ext = attribute.Value.ToString();
                        string file = path + "\\" + treeNode.Text;
                        // The test ignores case, so "Budget.XLS" with ".xls" is left as it is,
                        // while "Budget" becomes "Budget.xls".
                        if (!file.ToLower().EndsWith(ext.ToLower())) file += ext;
                        doc.SaveFileHere(file, node, _console.User);
                    }
                    // The count rises for every checked item of an allowed Category, including
                    // dynamic ones that were not saved, so the bar ends at 100.
                    count++;
                    _progress.UpdateProgrss((int)(((float)count / (float)max) * 100));
                }
            }
            for (int i = 0; i < treeNode.Nodes.Count; i++)
            {
                // For a node "Reports" under folder C:\Out, a child "Q1" is saved as
                // C:\Out\Reports\Q1 plus its extension.
                SaveItem(treeNode.Nodes[i], path + "\\" + treeNode.Text, ref count, max);
            }
        }

        /// <summary>
        /// Keeps _selectionBuffer in step with the checks the user makes, so a later rebuild can
        /// restore them.
        /// </summary>
        private void tvSelection_AfterCheck(object sender, TreeViewEventArgs e)
        {
            if (e.Node.Tag != null)
            {
                // Replace removes every copy of the wrapped ID, so one uncheck clears it even if
                // it was added more than once.
                if (e.Node.Checked) _selectionBuffer += "," + (e.Node.Tag as ReportDeskSearchItem).NodeID + ",";
                else _selectionBuffer = _selectionBuffer.Replace("," + (e.Node.Tag as ReportDeskSearchItem).NodeID + ",", "");
            }
        }

        /// <summary>
        /// Records the node's ID so PopulateFrom can reopen it after a rebuild.
        /// </summary>
        private void tvSelection_AfterExpand(object sender, TreeViewEventArgs e)
        {
            if (e.Node.Tag != null)
            {
                _expandedBuffer += "," + (e.Node.Tag as ReportDeskSearchItem).NodeID + ",";
            }
        }

        private void tvSelection_AfterCollapse(object sender, TreeViewEventArgs e)
        {
            if (e.Node.Tag != null)
            {
                // Removes every copy of the ID, so a single collapse clears repeated entries from
                // earlier expands.
                _expandedBuffer = _expandedBuffer.Replace("," + (e.Node.Tag as ReportDeskSearchItem).NodeID + ",", "");
            }
        }

        /// <summary>
        /// Checks the direct children of the selected node only; deeper levels are left as they
        /// are.
        /// </summary>
        private void allToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (tvSelection.SelectedNode == null) return;            
            for (int i2 = 0; i2 < tvSelection.SelectedNode.Nodes.Count; i2++)
            {
                // A node is only assigned when unchecked, so each assignment is a real toggle that
                // BeforeCheck counts and may refuse.
                if (!tvSelection.SelectedNode.Nodes[i2].Checked) tvSelection.SelectedNode.Nodes[i2].Checked = true;
            }            
        }

        private void childrenToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (tvSelection.SelectedNode == null) return;
            SelectNodes(tvSelection.SelectedNode, true);
        }

        /// <summary>
        /// Sets every descendant of node to flag, depth-first, going through BeforeCheck and
        /// AfterCheck for each change.
        /// </summary>
        private void SelectNodes(TreeNode node, bool flag)
        {
            for (int i2 = 0; i2 < node.Nodes.Count; i2++)
            {
                if (node.Nodes[i2].Checked != flag) node.Nodes[i2].Checked = flag;
                SelectNodes(node.Nodes[i2], flag);
            }
        }

        /// <summary>
        /// Unchecks the direct children of the selected node only.
        /// </summary>
        private void allItemsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (tvSelection.SelectedNode == null) return;
            for (int i2 = 0; i2 < tvSelection.SelectedNode.Nodes.Count; i2++)
            {
                if (tvSelection.SelectedNode.Nodes[i2].Checked) tvSelection.SelectedNode.Nodes[i2].Checked = false;
            }
        }

        private void allChildItemsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            if (tvSelection.SelectedNode == null) return;
            SelectNodes(tvSelection.SelectedNode, false);
        }

        private void tvSelection_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // A click of any button, including the right-click that opens the context menu, makes
            // the clicked node the one the menu handlers act on.
            tvSelection.SelectedNode = e.Node;
        }

        /// <summary>
        /// Gatekeeper for every check change: refuses the root, refuses DynamicItemID items for
        /// Publish and Save, and otherwise moves the checked count.
        /// </summary>
        private void tvSelection_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            if (e.Node.Tag == null)
            {
                e.Cancel = true;
                return;
            }
            switch ((Actions)cmboActions.SelectedIndex)
            {
                case Actions.Publish:
                case Actions.Save:
                    if ((e.Node.Tag as ReportDeskSearchItem).Category == DynamicItemID)
                    {
                        e.Cancel = true;
                        return;
                    }
                    break;
            }
            // The node still shows its old state here, so a checked node is about to be unchecked
            // and the count falls by one.
            if (e.Node.Checked)
            {
                _checkedCount--;
            }
            else
            {
                _checkedCount++;
            }
            // Execute is enabled while at least one node is checked; two checks and one uncheck
            // leave 1 and keep it enabled.
            cmdExecute.Enabled = _checkedCount > 0;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the controls and hooks up their events; each control's Tag holds an @-prefixed
        /// key of the same form the code passes to TransMes, next to an English default Text.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmBulkWizard));
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.tvSelection = new System.Windows.Forms.TreeView();
            this.contextMenuStrip1 = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.allToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.childrenToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.selectToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.allItemsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.allChildItemsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.cmdClose = new System.Windows.Forms.Button();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.cmboActions = new System.Windows.Forms.ComboBox();
            this.cmdExecute = new System.Windows.Forms.Button();
            this.groupBox2.SuspendLayout();
            this.contextMenuStrip1.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBox2
            // 
            this.groupBox2.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox2.Controls.Add(this.tvSelection);
            this.groupBox2.Location = new System.Drawing.Point(12, 73);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(427, 275);
            this.groupBox2.TabIndex = 0;
            this.groupBox2.TabStop = false;
            this.groupBox2.Tag = "@SELECTION";
            this.groupBox2.Text = "Selection";
            // 
            // tvSelection
            // 
            this.tvSelection.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.tvSelection.CheckBoxes = true;
            this.tvSelection.ContextMenuStrip = this.contextMenuStrip1;
            this.tvSelection.ImageIndex = 0;
            this.tvSelection.ImageList = this.imageList1;
            this.tvSelection.Location = new System.Drawing.Point(6, 19);
            this.tvSelection.Name = "tvSelection";
            this.tvSelection.SelectedImageIndex = 0;
            this.tvSelection.Size = new System.Drawing.Size(412, 250);
            this.tvSelection.TabIndex = 0;
            this.tvSelection.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.tvSelection_AfterCheck);
            this.tvSelection.AfterCollapse += new System.Windows.Forms.TreeViewEventHandler(this.tvSelection_AfterCollapse);
            this.tvSelection.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.tvSelection_BeforeCheck);
            this.tvSelection.NodeMouseClick += new System.Windows.Forms.TreeNodeMouseClickEventHandler(this.tvSelection_NodeMouseClick);
            this.tvSelection.AfterExpand += new System.Windows.Forms.TreeViewEventHandler(this.tvSelection_AfterExpand);
            // 
            // contextMenuStrip1
            // 
            this.contextMenuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripMenuItem1,
            this.selectToolStripMenuItem});
            this.contextMenuStrip1.Name = "contextMenuStrip1";
            this.contextMenuStrip1.Size = new System.Drawing.Size(116, 48);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.allToolStripMenuItem,
            this.childrenToolStripMenuItem});
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(115, 22);
            this.toolStripMenuItem1.Tag = "@SELECT";
            this.toolStripMenuItem1.Text = "Select";
            // 
            // allToolStripMenuItem
            // 
            this.allToolStripMenuItem.Name = "allToolStripMenuItem";
            this.allToolStripMenuItem.Size = new System.Drawing.Size(141, 22);
            this.allToolStripMenuItem.Tag = "@ITEM_ALL_SEL";
            this.allToolStripMenuItem.Text = "All Items";
            this.allToolStripMenuItem.Click += new System.EventHandler(this.allToolStripMenuItem_Click);
            // 
            // childrenToolStripMenuItem
            // 
            this.childrenToolStripMenuItem.Name = "childrenToolStripMenuItem";
            this.childrenToolStripMenuItem.Size = new System.Drawing.Size(141, 22);
            this.childrenToolStripMenuItem.Tag = "@ITEM_ALL_CHILD";
            this.childrenToolStripMenuItem.Text = "All Child Items";
            this.childrenToolStripMenuItem.Click += new System.EventHandler(this.childrenToolStripMenuItem_Click);
            // 
            // selectToolStripMenuItem
            // 
            this.selectToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.allItemsToolStripMenuItem,
            this.allChildItemsToolStripMenuItem});
            this.selectToolStripMenuItem.Name = "selectToolStripMenuItem";
            this.selectToolStripMenuItem.Size = new System.Drawing.Size(115, 22);
            this.selectToolStripMenuItem.Tag = "@ITEM_DESELECT";
            this.selectToolStripMenuItem.Text = "Deselect";
            // 
            // allItemsToolStripMenuItem
            // 
            this.allItemsToolStripMenuItem.Name = "allItemsToolStripMenuItem";
            this.allItemsToolStripMenuItem.Size = new System.Drawing.Size(141, 22);
            this.allItemsToolStripMenuItem.Tag = "@ITEM_ALL_SEL";
            this.allItemsToolStripMenuItem.Text = "All Items";
            this.allItemsToolStripMenuItem.Click += new System.EventHandler(this.allItemsToolStripMenuItem_Click);
            // 
            // allChildItemsToolStripMenuItem
            // 
            this.allChildItemsToolStripMenuItem.Name = "allChildItemsToolStripMenuItem";
            this.allChildItemsToolStripMenuItem.Size = new System.Drawing.Size(141, 22);
            this.allChildItemsToolStripMenuItem.Tag = "@ITEM_ALL_CHILD";
            this.allChildItemsToolStripMenuItem.Text = "All Child Items";
            this.allChildItemsToolStripMenuItem.Click += new System.EventHandler(this.allChildItemsToolStripMenuItem_Click);
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // cmdClose
            // 
            this.cmdClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdClose.Location = new System.Drawing.Point(348, 354);
            this.cmdClose.Name = "cmdClose";
            this.cmdClose.Size = new System.Drawing.Size(91, 23);
            this.cmdClose.TabIndex = 1;
            this.cmdClose.Tag = "@CLOSE&";
            this.cmdClose.Text = "Close";
            this.cmdClose.UseVisualStyleBackColor = true;
            this.cmdClose.Click += new System.EventHandler(this.cmdClose_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.groupBox1.Controls.Add(this.cmboActions);
            this.groupBox1.Location = new System.Drawing.Point(13, 12);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(426, 55);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Tag = "@CHOOSE_PROC";
            this.groupBox1.Text = "Bulk wizard action";
            // 
            // cmboActions
            // 
            this.cmboActions.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.cmboActions.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmboActions.FormattingEnabled = true;
            this.cmboActions.Location = new System.Drawing.Point(9, 21);
            this.cmboActions.Name = "cmboActions";
            this.cmboActions.Size = new System.Drawing.Size(411, 21);
            this.cmboActions.TabIndex = 0;
            this.cmboActions.SelectedIndexChanged += new System.EventHandler(this.cmboActions_SelectedIndexChanged);
            // 
            // cmdExecute
            // 
            this.cmdExecute.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.cmdExecute.Location = new System.Drawing.Point(250, 354);
            this.cmdExecute.Name = "cmdExecute";
            this.cmdExecute.Size = new System.Drawing.Size(92, 23);
            this.cmdExecute.TabIndex = 3;
            this.cmdExecute.Tag = "@EXECUTE&";
            this.cmdExecute.Text = "Execute";
            this.cmdExecute.UseVisualStyleBackColor = true;
            this.cmdExecute.Click += new System.EventHandler(this.cmdExecute_Click);
            // 
            // frmBulkWizard
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(451, 389);
            this.Controls.Add(this.cmdExecute);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.cmdClose);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(232, 297);
            this.Name = "frmBulkWizard";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Tag = "@BULK_WIZARD";
            this.Text = "Bulk Wizard";
            this.groupBox2.ResumeLayout(false);
            this.contextMenuStrip1.ResumeLayout(false);
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
