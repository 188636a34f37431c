/*
 * Imports one or more chosen files as new child nodes of the selected node, using parent ID 0 when
 * no node is selected. Execute checks that the target accepts additions and that the user has
 * write access. It then builds an open-file dialog whose filter lists every registered handler's
 * extensions and passes each chosen file to addFile. addFile picks a handler by extension, lets it
 * create the node, makes the title unique among siblings through CheckNodeTitle, and records an
 * Extension attribute. The selected tree node is refreshed after the loop, or as soon as the user
 * cancels at a web-page prompt.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.Console;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    public sealed class ReportDeskCommandImportFiles : Command
    {
        public const string CommandID = "FileInsertFiles";

        public const string CommandTitle = "@FILE&";

        private ReportDeskConsole _console;

        public ReportDeskCommandImportFiles(ReportDeskConsole console)
            : base(console.oAgora.Culture.TransMes(CommandTitle))
        {
            ID = CommandID;
            _console = console;
        }

        public override bool Execute()
        {
            try
            {
                // Node and tree node are read once and reused for every file and for the final
                // refresh.
                ReportDeskNode selectedNode = _console.SelectedNode;
                ReportDeskTreeNode selectedTreeNode = _console.SelectedTreeNode;

                //
                //  Check if the user is allow to add files and open the file selector
                //

                if (_console.SelectedNodeID != 0)
                {
                    //
                    //  If we need to import into a parent node test everything
                    //
                    if (selectedNode == null)
                    {
                        // A non-zero selected ID whose node cannot be resolved is refused. With ID
                        // zero all three checks are skipped and files go under parent ID 0.
                        MessageBox.Show("Select a valid " + ReportDeskCommon.ReportDeskTitle + " Node First", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return false;
                    }
                    else if (!_console.SelectedDocument.GetIsAppendable(selectedNode, _console.User))
                    {
                        MessageBox.Show(selectedNode.Title + " does not support files being added to it", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return false;
                    }
                    else if (!ReportDeskData.HasSecurityAccess(selectedNode, _console.User, ReportDeskSecurity.SecurityModes.Write))
                    {
                        // Write access is checked last, so a node that is not appendable reports
                        // that first even when access is also missing.
                        MessageBox.Show("You do not have security access to add files to selected item", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        return false;
                    }
                }
                // Multiselect lets several files be imported in one pass, and each file goes
                // through the loop below on its own.
                OpenFileDialog oFD = new OpenFileDialog();
                oFD.Multiselect = true;
                oFD.Title = _console.oAgora.Culture.TransMes("@SELECT_PLS%", "@FILES");
                // The localised all-files pair matching *.* comes first, so it is the dialog's
                // default filter, and handler pairs are appended after it.
                oFD.Filter = _console.oAgora.Culture.TransMes("@BGT_ALLFILES") + "|*.*";

                // Handlers are read by index, and an exception from one handler is ignored so the
                // others still contribute their entries.
                for (int i = 0; i < ReportDeskDocuments.RegisteredDocumentCount; i++)
                {
                    try
                    {
                        ReportDeskBaseDocument doc = ReportDeskDocuments.getRegisteredDocumentAt(i);

                        // A handler with an empty extension list adds no filter entry.
                        if (doc.FileExtensions.Length > 0)
                        {
                            // For FileExtensions ".doc|.rtf" this appends "|Desc
                            // (*.doc;*.rtf)|*.doc;*.rtf". The '|' separators are turned into ';'
                            // because the filter string itself uses '|' between display name and
                            // pattern.
                            oFD.Filter = oFD.Filter
                                + "|" + doc.DocumentHandlerShortDescription
                                + " (" + doc.FileExtensions.Replace("|", ";").Replace(".", "*.") + ")"
                                + "|" + doc.FileExtensions.Replace("|", ";").Replace(".", "*.");
                        }
                    }
                    catch (Exception ex)
                    {
                    }
                }
                // Only Cancel aborts here; nothing has been added yet, so no refresh is needed.
                if (oFD.ShowDialog().Equals(DialogResult.Cancel))
                {
                    return false;
                }

                string filename = "";
                for (int i = 0; i < oFD.FileNames.Length; i++)
                {
                    // The long form of the path is preferred; if it comes back empty, the name the
                    // dialog returned is used instead.
                    filename = ReportDeskCommon.ToLongPathName(oFD.FileNames[i]);
                    if (filename == "")
                    {
                        filename = oFD.FileNames[i];
                    }
                    // A file taken from the internet cache is a link to a web page, so the user is
                    // asked before it is imported.
                    // Where the system has no internet cache folder (Mono), its path is empty and
                    // would match every file.
                    string internetCache = System.Environment.GetFolderPath(Environment.SpecialFolder.InternetCache);
                    if (internetCache != "" && filename.StartsWith(internetCache))
                    {
                        string message = "";
                        if (oFD.FileNames.Length > 1)
                        {
                            message = "One of the files selected was a link to a web page.";
                        }
                        else
                        {
                            message = "The file selected was a link to a web page.";
                        }
                        message = message + "\r\n" + ReportDeskCommon.ReportDeskTitle + " will not import this file as URL unless the URL file filter has been selected.\r\nDo you wish to continue adding this file?";

                        // Yes imports this file and No skips only this file, keeping the loop
                        // going. Cancel stops the loop and refreshes the tree, and files already
                        // added stay imported.
                        switch (MessageBox.Show(message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Exclamation))
                        {
                            case DialogResult.Yes:
                                addFile(filename, selectedNode, selectedTreeNode);
                                break;

                            case DialogResult.No:
                                break;

                            case DialogResult.Cancel:
                                ReportDeskConsoleDisplay.refreshNode(selectedTreeNode, _console.User, _console);
                                return true;
                        }
                    }
                    else
                    {
                        addFile(filename, selectedNode, selectedTreeNode);
                    }
                }
                // A single refresh after all files makes the new children visible.
                ReportDeskConsoleDisplay.refreshNode(selectedTreeNode, _console.User, _console);

                return true;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                // An unexpected error is shown, but true is still returned, as on success.
                return true;
            }
        }

        /// <summary>
        /// Adds one file under the given node, using parent ID 0 when it is null. Each stage
        /// handles its own failure. A missing handler or a failed add shows a message, logs it and
        /// stops for this file only. A failed attribute write is shown, but the node that was
        /// already created is kept.
        /// </summary>
        private void addFile(string filename, ReportDeskNode selectedNode, ReportDeskTreeNode selectedTreeNode)
        {
            int selectedNodeID = 0;
            if (selectedNode == null)
            {
                selectedNodeID = 0;
            }
            else
            {
                selectedNodeID = selectedNode.NodeID;
            }

            ReportDeskBaseDocument document;
            try
            {
                // The handler is looked up by the extension including its dot, as
                // Path.GetExtension returns it, e.g. ".pdf" for "C:\a\report.pdf".
                document = ReportDeskDocuments.getDocument(Path.GetExtension(filename));
            }
            catch (Exception ex)
            {
                MessageBox.Show("Could Not Find Document Handler - " + ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                _console.Logger.add("Menu Event", "Could Not Add File - " + ex.Message, ex.StackTrace);
                return;
            }

            ReportDeskNode newNode;
            try
            {
                newNode = document.AddFile(filename, selectedNodeID, _console.User);
                // The title check runs in the same try as the add. A failure while renaming is
                // therefore reported as "Failed To Add File", although the node was already
                // created.
                CheckNodeTitle(selectedNodeID, newNode, _console.User, 0);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed To Add File - " + ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                _console.Logger.add("Add Folder", "Failed To Add File - " + ex.Message, ex.StackTrace);
                return;
            }

            //
            //  Add File Extension Attribute
            //

            ReportDeskAttribute fileExtAttribute = new ReportDeskAttribute(newNode, "Extension", "The Extension of the file being added", "", Path.GetExtension(filename));
            // The attribute built above stores the same dotted extension that chose the handler.
            try
            {
                ReportDeskData.AddAttribute(newNode, fileExtAttribute, _console.User);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed To Add File Extension Attribute - " + ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Makes the node's title unique among the parent's children, ignoring case, by appending
        /// "_n" with the smallest free n. checkCount 0 tests the bare title, and each clash
        /// recurses with checkCount + 1. Example: with siblings "Report" and "report_1", count 0
        /// clashes, count 1 clashes, and count 2 is free, so the title becomes "Report_2" and the
        /// node is saved. Import Folder also calls this method.
        /// </summary>
        internal static void CheckNodeTitle(int parentNodeID, ReportDeskNode node, ReportDeskUser user, int checkCount)
        {
            string tmpTitle = "";
            if (checkCount > 0)
            {
                tmpTitle = "_" + checkCount;
            }

            List<ReportDeskNode> childNodes = ReportDeskData.GetChildNodes(parentNodeID, user, ReportDeskSecurity.SecurityModes.None);
            Boolean isPresent = false;
            for (int i = 0; i < childNodes.Count; i++)
            {
                // The node's own entry is skipped by ID so it never clashes with itself, and both
                // sides are lowercased before comparing.
                if ((childNodes[i].NodeID != node.NodeID) && (childNodes[i].Title.ToLower() == (node.Title.ToLower() + tmpTitle)))
                {
                    isPresent = true;
                    break;
                }
            }

            if (isPresent)
            {
                CheckNodeTitle(parentNodeID, node, user, checkCount + 1);
                return;
            }

            // Count 0 without a clash means the original title is already unique, so the node is
            // not updated.
            if (tmpTitle.Length == 0)
            {
                return;
            }
            node.Title = node.Title + tmpTitle;
            ReportDeskData.UpdateNode(node, user);
        }
    }
}
