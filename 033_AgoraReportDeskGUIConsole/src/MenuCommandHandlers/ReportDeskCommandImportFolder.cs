/*
 * Imports the files chosen in the import-folder form and rebuilds their subfolder structure as
 * folder nodes under the selected node. Execute may first find or create a folder node named from
 * a segment of the chosen folder path. It shows a progress form on a separate thread when more
 * than five files are selected, then calls addFile for each file. addFile walks each file's
 * relative path, finding or creating one folder node per directory through addFolder, and then
 * adds the file as the single-file import does. The showing flag is the only state shared with the
 * progress thread.
 */
using System;
using System.Collections.Generic;
using System.Threading;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.IO;

using Agora.Console;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.GUI.Console.Forms;
using Agora.ReportDesk.GUI.Console.Forms.FilterControls;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    public class ReportDeskCommandImportFolder : Command
    {
        public const string CommandID = "FileInsertFolder";

        public const string CommandTitle = "@FOLDER";


        private ReportDeskConsole _console;
        /// <summary>
        /// Set by this thread before the progress thread starts; setting it false ends the progress
        /// loop.
        /// </summary>
        private bool showing;


        public ReportDeskCommandImportFolder(ReportDeskConsole console)
            : base(console.oAgora.Culture.TransMes(CommandTitle))
        {
            ID = CommandID;
            _console = console;
        }

        public override bool Execute()
        {
            try
            {
                frmImportFolder importFolderForm = new frmImportFolder(_console);
                if (importFolderForm.ShowDialog() == DialogResult.Cancel)
                {
                    return false;
                }

                int folderNodeID = _console.SelectedNodeID;
                if (importFolderForm.CreateNewFolder)
                {
                    // Example: FolderName "C:\Data\Reports\" splits into "C:", "Data", "Reports",
                    // "" so the second-to-last segment, "Reports", names the folder. "C:\" gives
                    // only two segments, so no folder is created and the selected node stays the
                    // target.
                    string[] pathFolders = importFolderForm.FolderName.Split(Path.DirectorySeparatorChar);
                    if (pathFolders.Length > 2)
                    {
                        folderNodeID = addFolder(pathFolders[pathFolders.Length - 2], folderNodeID);
                    }
                }

                // The flag is set before the thread starts so that its loop does not exit at once.
                if (importFolderForm.SelectedFiles.Length > 5)
                { showing = true; new Thread(new ThreadStart(ShowForm)).Start(); }

                for (int i = 0; i < importFolderForm.SelectedFiles.Length; i++)
                {
                    addFile(importFolderForm.SelectedFiles[i], importFolderForm.FolderName, folderNodeID);
                }
                // Clearing the flag lets the progress thread close its form. The catch clears it
                // as well, so an error does not leave the form running.
                showing = false;

                ReportDeskConsoleDisplay.refreshNode(_console.SelectedTreeNode, _console.User, _console);

                return true;
            }
            catch (Exception ex)
            {
                showing = false;
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return false;
            }
        }
        /// <summary>
        /// Runs on its own thread. It shows the progress form, pumps that thread's messages with
        /// DoEvents every 100 ms until showing turns false, and then calls Cancel on the form.
        /// </summary>
        private void ShowForm()
        {
            frmProgress prg = new frmProgress(ReportDeskCommon.ReportDeskTitle, "Importing Folder");
            prg.Show();
            while (showing)
            {
                Application.DoEvents();
                Thread.Sleep(100);
            }
            prg.Cancel();
        }

        /// <summary>
        /// Returns the ID of the child folder named folderName under parentNodeID, or creates that
        /// folder. The title is quoted with single quotes doubled, e.g. O'Brien becomes 'O''Brien'.
        /// Any exception from the lookup is treated as no match and leads to creation.
        /// </summary>
        private int addFolder(string folderName, int parentNodeID)
        {
            int newNodeID = 0;
            try
            {
                newNodeID = ReportDeskData.FindNode(ReportDeskFolder.CATEGORY, new string[] { "ParentID", "Title" }, new string[] { "=", "=" }, new string[] { parentNodeID.ToString(), "'" + folderName.Replace("'", "''") + "'" }, _console.User, ReportDeskSecurity.SecurityModes.None).NodeID;
            }
            catch (Exception ex)
            {
                ReportDeskNode newFolderNode = new ReportDeskNode(ReportDeskFolder.CATEGORY, parentNodeID, ReportDeskNodeType.Folder, ReportDeskActiveStatus.Active);
                newFolderNode.Title = folderName;
                newFolderNode.Code = "Folder";
                newFolderNode.Comments = ReportDeskCommon.ReportDeskTitle + " Folder";
                ReportDeskData.AddNode(newFolderNode, _console.User);
                return newFolderNode.NodeID;
            }
            return newNodeID;
        }

        private void addFile(string filename, string folderName, int pNodeID)
        {
            int selectedNodeID = pNodeID;
            // A null FolderName puts the file directly under pNodeID.
            if (folderName != null)
            {
                // Example: folder "C:\Data\" and file "C:\Data\a\b\x.pdf" leave "a\b\x.pdf", which
                // splits into "a", "b", "x.pdf". Folders a and then b are found or created, and
                // the file goes under b. The last segment is the file name and is never made a
                // folder, and empty segments are skipped.
                string[] pathFolders = filename.Remove(0, folderName.Length).Split(Path.DirectorySeparatorChar);
                for (int j = 0; j < pathFolders.Length - 1; j++)
                {
                    if (pathFolders[j].Length > 0)
                    {
                        selectedNodeID = addFolder(pathFolders[j], selectedNodeID);
                    }
                }
            }
            // From here the steps match the single-file import, including the shared title
            // de-duplication and the Extension attribute. Each failure affects this file only, so
            // the remaining files still import.
            ReportDeskBaseDocument document;
            try
            {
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
                ReportDeskCommandImportFiles.CheckNodeTitle(selectedNodeID, newNode, _console.User, 0);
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
            try
            {
                ReportDeskData.AddAttribute(newNode, fileExtAttribute, _console.User);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed To Add File Extension Attribute - " + ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
    }
}
