/*
 * Menu command that renames the selected node through an input box. The entered value must not be
 * blank, must not match the title of another child of the same parent (ignoring case), and must
 * not contain any of | \ < > ? *. Each failed rule shows a message and calls Execute again from
 * the start. A valid title is saved with ReportDeskData.UpdateNode and copied to the tree node,
 * then the parent is refreshed, with a fallback of repopulating from the root.
 */
using System;
using System.Windows.Forms;
using Agora.Console;
using Agora.Needle;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.GUI.Console.Data;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// Rename Command Handler
	/// </summary>
	public sealed class ReportDeskCommandRename : Command
	{
        /// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "EditRename";

		/// <summary>
		/// Command Text
		/// </summary>
		public const string CommandText = "@RENAME &R";

        private ReportDeskConsole _console;

        public ReportDeskCommandRename(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@RENAME &R"))
        {
            _console = console;

			base.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                ReportDeskNode lSelNode = _console.SelectedNode;
                ReportDeskTreeNode lSelTreeNode = _console.SelectedTreeNode;

                if (lSelNode == null)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@INVALID_SELECT"), 
                                    ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK, 
                                    MessageBoxIcon.Error);
                    return false;
                }

                string lValue = "";
                try
                {
                    // The prompt is pre-filled with the current title and uses an icon read from
                    // the assembly's embedded Vision.ico. If the input box throws, the rename ends
                    // with false.
                    lValue = InputBox.Show(
                        _console.oAgora.Culture.TransMes("@RENAME"), 
                        _console.oAgora.Culture.TransMes("@VALUE_NEW_GEN", _console.oAgora.Culture.TransMes("@TITLE"), lSelNode.Title),
                        lSelNode.Title, 
                        _console.oAgora.Culture.TransMes("@OK&"), 
                        _console.oAgora.Culture.TransMes("@CANCEL&"), 
                        new IconManager(GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.GUI.Console.Icons.Vision.ico")).
                        FindIcon(
                        IconManager.IconStyle.
                        Xp16));
                }
                catch (Exception ex)
                { 
                    return false;
                }

                // Input made only of whitespace counts as empty.
                if (lValue.Trim() == "")
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@ENTER_A_VALUE"), 
                                    ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK, 
                                    MessageBoxIcon.Warning);
                    // Retries work by recursion, so each invalid entry adds a nested call to
                    // Execute.
                    return Execute();
                }

                int lCt = 0;
                
                // Only siblings are compared, and the node itself is skipped by NodeID, so keeping
                // the same title or changing only its case passes.
                for (lCt = 0;lCt < lSelTreeNode.Parent.ChildCount();lCt++)                
                {
                    if (lSelTreeNode.NodeID != (lSelTreeNode.Parent.ChildGet(lCt) as ReportDeskTreeNode).NodeID && 
                        (lSelTreeNode.Parent.ChildGet(lCt) as ReportDeskTreeNode).Title.ToLower().Equals(lValue.ToLower()))
                    {
                        // The message names the kind of the clashing sibling: folder when its
                        // Category is the folder category, otherwise file.
                        if ((lSelTreeNode.Parent.ChildGet(lCt) as ReportDeskTreeNode).Category == Agora.ReportDesk.Documents.ReportDeskFolder.CATEGORY)
                            MessageBox.Show(_console.oAgora.Culture.TransMes("@EXISTS_NAM_AL%", "@FOLDER", lValue), ReportDeskCommon.ReportDeskTitle,
                                            MessageBoxButtons.OK, 
                                            MessageBoxIcon.Information);
                        else
                            MessageBox.Show(_console.oAgora.Culture.TransMes("@EXISTS_NAM_AL%", "@FILE", lValue), ReportDeskCommon.ReportDeskTitle,
                                            MessageBoxButtons.OK, 
                                            MessageBoxIcon.Information);
                        return Execute();
                    }                    
                }

                if (lValue.IndexOfAny(new char[] {'|','\\','<','>','?','*'}) != -1)
                {
                    MessageBox.Show("Please do not use illegal characters in names",ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK,MessageBoxIcon.Information);

                    return Execute();
                }

                // The node object takes the new title before UpdateNode. The tree node's Text and
                // Title change only after the update succeeds.
                lSelNode.Title = lValue;

                try
                { 
                    ReportDeskData.UpdateNode(lSelNode,_console.User);                    
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Failed To Update Node - " + ex.Message, 
                                    ReportDeskCommon.ReportDeskTitle, 
                                    MessageBoxButtons.OK, 
                                    MessageBoxIcon.Error);
                    return false;
                }

                lSelTreeNode.Text = lSelNode.Title;
                lSelTreeNode.Title = lSelNode.Title;

                try
                {
                    // The parent is found by the selected node's ParentID. If that lookup or the
                    // refresh throws, the whole tree is repopulated from the root instead.
                    ReportDeskConsoleDisplay.refreshNode(_console.FindTreeNode(_console.SelectedNode.ParentID), _console.User, _console);
                }
                catch
                {
                    ReportDeskConsoleDisplay.populateFromNode(_console.RootTreeNode, _console.User, _console);
                }                
                
                return false;
            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed To Rename Node - " + ex.Message, 
                                    ReportDeskCommon.ReportDeskTitle, 
                                    MessageBoxButtons.OK, 
                                    MessageBoxIcon.Error);
                return true;
            }
        }
	}
}
