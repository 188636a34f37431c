/*
 * Creates a new folder node under the selected node, or under parent ID 0 when nothing is
 * selected, after checking that the target accepts additions and is writable. addFolder asks for a
 * name in an input box. When the name is blank or already used by a child of the selected tree
 * node, it prompts again through recursion, with the rejected name or the original default as the
 * next default. The node is then saved and added to the tree display as a new child.
 */
using System;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.Console;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    public sealed class ReportDeskCommandNewFolder : Command
    {
        public const string CommandID = "FileNewFolder";

        public const string CommandTitle = "@FOLDER &o";

        private ReportDeskConsole _console;

        public ReportDeskCommandNewFolder(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes(CommandTitle))
        {
            ID = CommandID;
            _console = console;
        }

        public override bool Execute()
        {
            try
            {
                ReportDeskNode selectedNode = _console.SelectedNode;
                ReportDeskTreeNode selectedTreeNode = _console.SelectedTreeNode;

                //
                //  If we need to import into a parent node test everything
                //
                if (_console.SelectedNodeID != 0)
                {
                    // A selected document is also required, because appendability is asked of it
                    // next.
                    if (selectedNode == null || _console.SelectedDocument == null)
                    {
                        MessageBox.Show("Select a valid " + ReportDeskCommon.ReportDeskTitle + " Node First", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return false;
                    }
                    if (!_console.SelectedDocument.GetIsAppendable(selectedNode, _console.User))
                    {
                        MessageBox.Show(selectedNode.Title + " does not support folders being added to it.", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return false;
                    }
                    if (!ReportDeskData.HasSecurityAccess(selectedNode, _console.User, ReportDeskSecurity.SecurityModes.Write))
                    {
                        MessageBox.Show("You do not have security access to add a new folder to selected item", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return false;
                    }
                }

                // "New Folder" is only the default text shown in the input box.
                addFolder("New Folder", selectedNode, selectedTreeNode);
                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
        }

        private void addFolder(string initValue, ReportDeskNode selectedNode, ReportDeskTreeNode selectedTreeNode)
        {
            int parentNodeID = 0;
            if (selectedNode == null)
            {
                parentNodeID = 0;
            }
            else
            {
                parentNodeID = selectedNode.NodeID;
            }

            _console.Logger.add("Add Folder", "Request To Add New Folder");
            string newName;
            try
            {
                // The input box uses a localised prompt and localised buttons plus the console's
                // icon. Any exception from showing it ends the request without adding anything.
                newName = Agora.ReportDesk.Common.InputBox.Show(
                            ReportDeskCommon.ReportDeskTitle,
                            _console.oAgora.Culture.TransMes("@ENTER_FOLD_NAM"),
                            initValue,
                            _console.oAgora.Culture.TransMes("@OK&"),
                            _console.oAgora.Culture.TransMes("@CANCEL&"),
                            new Agora.Needle.IconManager(GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.GUI.Console.Icons.Vision.ico")).FindIcon(Needle.IconManager.IconStyle.Classic16)
                );
            }
            catch (Exception)
            {
                return;
            }
            _console.Logger.add("Add Folder", "Trying To Add New Folder '" + newName + "'");

            // A blank or whitespace-only name brings up the prompt again with the original
            // default; a name that passes is stored untrimmed.
            if (newName.Trim() == "")
            {
                MessageBox.Show(_console.oAgora.Culture.TransMes("@NAME_MANDAT"), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                addFolder(initValue, selectedNode, selectedTreeNode);
                return;
            }

            // Duplicates are checked against the displayed children of the selected tree node,
            // ignoring case. The clashing name becomes the next default so the user can edit it.
            for (int i = 0; i < selectedTreeNode.ChildCount(); i++)
            {
                if (((ReportDeskTreeNode)selectedTreeNode.ChildGet(i)).Title.ToLower().Equals(newName.ToLower()))
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@EXISTS_NAM_AL%", "@FOLDER", newName), ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    addFolder(newName, selectedNode, selectedTreeNode);
                    return;
                }
            }

            // The folder node gets the folder category, the chosen parent, Folder type and Active
            // status.
            ReportDeskNode newNode = new ReportDeskNode(Agora.ReportDesk.Documents.ReportDeskFolder.CATEGORY, parentNodeID, ReportDeskNodeType.Folder, ReportDeskActiveStatus.Active);
            newNode.Title = newName;
            newNode.Code = "Folder";
            newNode.Comments = ReportDeskCommon.ReportDeskTitle + " Folder";
            try
            {
                // If saving fails, the error is shown and logged, and nothing is added to the
                // tree.
                ReportDeskData.AddNode(newNode, _console.User);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed To Add Folder - " + ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                _console.Logger.add("Add Folder", ex.Message, ex.StackTrace);
                return;
            }

            try
            {
                // The tree is updated only after the node is saved, so a display failure here
                // leaves a saved folder with no new tree entry.
                ReportDeskConsoleDisplay.addNewChild(selectedTreeNode, newNode, _console.User,_console);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed To Display New Folder - " + ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                _console.Logger.add("Add Folder", ex.Message, ex.StackTrace);
                return;
            }
        }
    }
}
