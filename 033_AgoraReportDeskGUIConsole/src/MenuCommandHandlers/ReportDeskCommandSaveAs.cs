/*
 * Menu command that saves the selected item to a file chosen in a SaveFileDialog. A negative
 * NodeID sends both the filter lookup and the save to the document's dynamic item methods, while
 * other nodes use GetSaveableFilters and SaveFileHere. The chosen path and file name are checked
 * for invalid characters before saving, and success is confirmed with a message naming the file.
 */
using System;
using System.Windows.Forms;
using System.IO;
using Agora.Console;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// SaveAs Command Handler
	/// </summary>
	public sealed class ReportDeskCommandSaveAs : Command
	{
        /// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "FileSaveAs";

		/// <summary>
		/// Command Title
		/// </summary>
		public const string CommandTitle = "@SAVE_AS &S";

        private ReportDeskConsole _console;

        public ReportDeskCommandSaveAs(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@SAVE_AS &S"))
        {
            _console = console;

			base.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                if (_console.SelectedNode == null || _console.SelectedDocument == null)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@INVALID_SELECT"), ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK,MessageBoxIcon.Error);
                    return false;
                }

                ReportDeskNode lNode = _console.SelectedNode;
                string lFilters;

                try
                {
                    // The same negative ID test is made again before the save, so both steps take
                    // the same branch for a given node.
                    if (lNode.NodeID < 0)
                    {
                        lFilters = _console.SelectedDocument.GetDynamicItemSaveAsFilter(lNode.NodeID,_console.User);
                    }
                    else
                    {
                        lFilters = _console.SelectedDocument.GetSaveableFilters(lNode,_console.User);
                    }
                }
                catch (Exception ex)
                {
                 
                    MessageBox.Show("Failed To Get Save Filters - " + ex.Message, ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                    
                    return true;
                }

                // The document's filter string becomes the dialog's filter, and the node title
                // pre-fills the file name.
                SaveFileDialog lSave = new SaveFileDialog();
                
                lSave.Filter = lFilters;
                lSave.FileName = lNode.Title;
                    
                // Cancel returns false without saving anything.
                if (lSave.ShowDialog().Equals(DialogResult.Cancel))
                {
                    return false;
                }
                    
                // Path.GetFullPath normalises the chosen name first; if it throws on a malformed
                // path, the outer catch reports it.
                if (Path.GetFullPath(lSave.FileName).IndexOfAny(Path.GetInvalidPathChars()) != -1)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@FOLDER_INVALID"), ReportDeskCommon.ReportDeskTitle);
                    return true;
                }

                // Only the name part, without its extension, is tested against invalid file name
                // characters.
                if (Path.GetFileNameWithoutExtension(lSave.FileName).IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@FILE_INVALID", lSave.FileName), ReportDeskCommon.ReportDeskTitle);
                    return true;
                }
                    
                try
                {
                    if (lNode.NodeID < 0)
                    {
                        _console.SelectedDocument.DynamicItemSaveAs(lSave.FileName,lNode.NodeID,_console.User);
                    }
                    else
                    {
                        _console.SelectedDocument.SaveFileHere(lSave.FileName,lNode,_console.User);
                    }
                }
                catch (Exception ex)
                {
                    // Errors from either save method are reported and return true. The success
                    // message below is shown only when no exception occurred.
                    MessageBox.Show("Failed To Get Save File - " + ex.Message, ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return true;
                }                    

                MessageBox.Show(_console.oAgora.Culture.TransMes("@FILE_SAVED", lSave.FileName), ReportDeskCommon.ReportDeskTitle,
                                                MessageBoxButtons.OK,MessageBoxIcon.Information);
                
                return false;
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message,ReportDeskCommon.ReportDeskTitle,                                 
                                MessageBoxButtons.OK,MessageBoxIcon.Error);
                return true;
            }

        }
	}
}
