/*
 * Menu command that sends the selected node to publishing. The parameterless Execute validates the
 * selection, asks the document whether the node can be published, and swaps in a sub-publishable
 * node when the document supports that. It then asks the user to confirm, offering a republish
 * choice when a previous published buffer exists. The overload opens the publish manager through
 * the console and adds the node to ReportDeskPublishingManager.Instance with the republish flag.
 */
using System;
using System.Windows.Forms;
using Agora.Console;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;

using Agora.ReportDesk.GUI.Console.Forms;
using Agora.ReportDesk.GUI.Console.Settings;
using Agora.ReportDesk.GUI.Console.Publishing;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// Publish Command Handler
	/// </summary>
	public sealed class ReportDeskCommandPublish : Command
	{
        /// <summary>
		/// Command Text
		/// </summary>
		public const string CommandText = "@PUBLISH &P";

		/// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "ToolsPublish";

        private ReportDeskConsole _console;

        public ReportDeskCommandPublish(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@PUBLISH &P"))
        {
            _console = console;

			base.ID = CommandID;
        }


        /// <summary>
        /// This overload can be called directly with a node already chosen. It shows the publish
        /// manager before adding, and it reads the tree node from the console's current selection,
        /// not from its arguments.
        /// </summary>
        public bool Execute(ReportDeskNode selNode, ReportDeskBaseDocument selDoc,bool republish)
        {
            try
            {
                _console.FireShowPublishManager();
                ReportDeskPublishingManager.Instance.Add(selNode,_console.User,_console.SelectedTreeNode,_console,republish);

                return true;
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message,ReportDeskCommon.ReportDeskTitle,                                 
                                MessageBoxButtons.OK,MessageBoxIcon.Error);

                return true;
            }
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

                ReportDeskBaseDocument lDoc = _console.SelectedDocument;                                   
                ReportDeskNode lNode = _console.SelectedNode;

                if (!lDoc.GetIsPublishable(lNode,_console.User))
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@PUBLISHED_CANT", lNode.Title), ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK,MessageBoxIcon.Error);
                    return false;
                }

                // When sub-publishing is supported, the document returns the node to publish,
                // which replaces the selected node for the checks and the publish below.
                if (lDoc.GetSupportsSubPublishing(lNode,_console.User))
                {
                    try
                    {
                        lNode = lDoc.GetPublishableNode(lNode, _console.User);
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle,
                                        MessageBoxButtons.OK, MessageBoxIcon.Error);
                        return false;
                    }
                }

                bool lRepublish = false;
                DialogResult lResult;

                // A non-empty last published buffer leads to a three-way choice: Yes publishes
                // with the republish flag, No publishes without it, and Cancel stops.
                if (ReportDeskBaseDocument.GetLastPublishedBuffer(lNode, _console.User).Length > 0)
                {
                    lResult = MessageBox.Show(_console.oAgora.Culture.TransMes("@PUBLISH_REDLS%", lNode.Title), ReportDeskCommon.ReportDeskTitle,
                                              MessageBoxButtons.YesNoCancel,
                                              MessageBoxIcon.Question);
                    if (lResult == DialogResult.Cancel)
                    {
                        return false;
                    }

                    lRepublish = lResult == DialogResult.Yes ? true : false;
                }
                else
                {
                    // A node with an empty buffer only gets a Yes/No confirmation, and the
                    // republish flag stays false.
                    if (MessageBox.Show(_console.oAgora.Culture.TransMes("@PUBLISH?", lNode.Title), ReportDeskCommon.ReportDeskTitle,
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    {
                        return false;
                    }
                }

                return Execute(lNode, lDoc, lRepublish);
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
