/*
 * Menu command that writes the selected item's binary data to a temporary file, hands the path to
 * the console's LaunchManager and then updates the menu. Dynamic items, which have a negative
 * selected ID, get their data and extension from GetDynamicItemLaunchData. Stored nodes get data
 * from GetLaunchableFile, are refused if already launched, and take their extension from the
 * node's "Extension" attribute; when that fails the user is asked and the answer is saved. Names
 * containing characters invalid in file names are replaced by the translated "@FILE_NAME" text.
 */
using System;
using System.IO;
using Agora.Console;
using System.Windows.Forms;

using Agora.ReportDesk.Common;

using Agora.ReportDesk.GUI.Console.Forms;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// Launch Command Handler
	/// </summary>
	public sealed class ReportDeskCommandLaunch : Command
	{
        /// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "ToolsLaunch";

		/// <summary>
		/// Command Title
		/// </summary>
		public const string CommandTitle = "@LAUNCH &l";

        private ReportDeskConsole _console;

        public ReportDeskCommandLaunch(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@LAUNCH &l"))
        {
            _console = console;

			base.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                byte[] lData;
                string lExt = "";
                string lPath;

                if (_console.SelectedNodeID < 0)
                {
                    try
                    {
                        // lExt is passed by ref and filled by the document along with the data.
                        lData = _console.SelectedDocument.GetDynamicItemLaunchData(ref lExt,
                                                                              _console.SelectedNodeID,
                                                                              _console.User);
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show("Failed to get launchable files binary data - " + ex.Message,
                                        ReportDeskCommon.ReportDeskTitle,
                                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return true;
                    }

                    try
                    {
                        string lDynName = _console.SelectedTreeNode.Text;
                        if (lDynName.IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
                        {
                            lDynName = _console.oAgora.Culture.TransMes("@FILE_NAME");
                        }
                        // An extension with invalid file name characters is dropped, so the file
                        // is written under the name alone.
                        if (lExt.IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
                        {
                            lExt = "";
                        }
                        lPath = ReportDeskCommon.WriteDataToTempFile(lData, lDynName + lExt);
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show("Failed to get write file to temp location - " + ex.Message,
                                        ReportDeskCommon.ReportDeskTitle,
                                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return true;
                    }

                    // The dynamic path does not call getIsAlreadyLaunched, which the stored node
                    // path below does.
                    _console.LaunchManager.launchFile(lPath, _console.SelectedNode);
                    _console.SetMenu();
                    return false;
                }

                ReportDeskNode lNode = _console.SelectedNode;

                if (lNode == null || _console.SelectedDocument == null)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@INVALID_SELECT"), ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK,MessageBoxIcon.Error);
                    return false;                                    
                }
                    
                // This is checked by NodeID, so a stored node that LaunchManager still reports as
                // launched is not launched again.
                if (_console.LaunchManager.getIsAlreadyLaunched(lNode.NodeID))
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@APP_LAUNCH_ERR", lNode.Title), ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK,MessageBoxIcon.Warning);
                    return false;
                }                        

                try
                {
                    lData = _console.SelectedDocument.GetLaunchableFile(lNode, _console.User);
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Failed to get launchable files binary data - " + ex.Message,ReportDeskCommon.ReportDeskTitle, 
                                    MessageBoxButtons.OK,MessageBoxIcon.Error);                                    
                    return true;
                }                        

				string lFileName = lNode.Title;

				if (lFileName.IndexOfAny(Path.GetInvalidFileNameChars()) != -1)
				{
					lFileName = _console.oAgora.Culture.TransMes("@FILE_NAME");
				}
				                    
                try
				{
					// Any exception here, including a missing attribute, leads to asking the user
					// for the extension.
					lExt = ReportDeskData.GetAttribute(lNode, 
						"Extension", 
						_console.User).Value.ToString();
				}
				catch (Exception ex)
				{
					try
					{
						lExt = InputBox.Show("Enter File Extension", 
							"Failed to find stored file extension.\r\nPlease enter extension", 
							"", 
							_console.oAgora.Culture.TransMes("@OK&"),
							_console.oAgora.Culture.TransMes("@CANCEL&"),
							null);
					}
					catch (Exception iex) 
					{
						// If the input box throws, the launch stops without writing a file.
						return true;
					}

					// The entered extension is stored as a new "Extension" attribute, so later
					// launches of this node can read it instead of asking again.
					ReportDeskAttribute lAtt = new ReportDeskAttribute(lNode,"Extension",
						"User Defined Extension","",lExt);

					ReportDeskData.AddAttribute(lNode,lAtt,_console.User);
				}
				
				// This normalises the extension: "xls" becomes ".xls", while ".xls" is kept as it
				// is.
				if (!lExt.StartsWith("."))
				{
					lExt = "." + lExt;
				}

				// The comparison ignores case, so a title "Sales.XLS" with extension ".xls" stays
				// as it is, while a title "Sales" becomes "Sales.xls".
				if (!lFileName.ToLower().EndsWith(lExt.ToLower()))
				{
					lFileName = lFileName + lExt;
				}
				
                try
                {
					lPath = ReportDeskCommon.WriteDataToTempFile(lData, lFileName);
                }
                catch (Exception ex)
                {                        
                    MessageBox.Show("Failed to get write file to temp location - " + ex.Message, ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK,MessageBoxIcon.Error);                    
                    return true;
                }

                _console.LaunchManager.launchFile(lPath, lNode);
                _console.SetMenu();
                return false;                

            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed to launch file - " + ex.Message, ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK, MessageBoxIcon.Error);
                return true;
            }
            
        }
	}
}
