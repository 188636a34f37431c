using System;
using Agora.Console;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Data;
using System.Windows.Forms;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
   //The file update command handler
    public sealed class ReportDeskCommandUpdate : Command
    {
        //Specify the commands ID
        public const string CommandID = "FileUpdate";
        public const string CommandTitle = "@UPDATE2& &U";

        //Refenrece to the console
        private ReportDeskConsole _console;

        //Constructor that takes in the console that calls this
        public ReportDeskCommandUpdate(ReportDeskConsole console)
            : base(console.oAgora.Culture.TransMes("@UPDATE2& &U"))
        {
            _console = console;

            ID = CommandID;
        }

        //Handle what should happen when the command is executed
        override public bool Execute()
        {
            try
            {

                //Get the selected node and the respective document handler
                ReportDeskNode node = _console.SelectedNode;
                // Both values are read from the console's current selection, so they must be taken
                // before any dialog can change it.
                ReportDeskBaseDocument doc = _console.SelectedDocument;

                //Make sure that the selected node is what is expected
                if (null == node || null == doc)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@INVALID_SELECT"), ReportDeskCommon.ReportDeskTitle
                       , MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }

                //Get the update filter for the doc extension
                string filter;
                try
                {
                    // A failure here ends the command before any file dialog opens, leaving the
                    // document untouched.
                    filter = doc.GetUpdateableFilters(node, _console.User);
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Failed To Get Update Filters - " + ex.Message, ReportDeskCommon.ReportDeskTitle
                       , MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return true;
                }

                //Open the open file dialog which will be used to get the file
                //that will update the document's data
                OpenFileDialog ofd = new OpenFileDialog();
                ofd.Filter = filter;
                // Cancelling returns false, which is the same result as the no-republish path
                // below.
                if (DialogResult.Cancel.Equals(ofd.ShowDialog()))
                {
                    return false;
                }

                //Check the new file's extension with saved version
                try
                {
                    // Comparison is case-insensitive and by suffix only, so "a.PDF" matches a
                    // stored "pdf" or ".pdf" alike.
                    if (!ofd.FileName.ToLower().EndsWith(ReportDeskData.GetAttribute(node, "Extension", _console.User).Value.ToString().ToLower()))
                    {
                        if (MessageBox.Show(_console.ConsoleDetails.FormOwner(), "The extension of the selected file does not match that of the stored one.\r\nUpdating the file could break the publishing and launching ablities.\r\nDo you wish to continue?", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                        {
                            return true;
                        }
                    }
                }
                catch (Exception)
                {
                    // Any failure reading the stored extension (missing attribute, null value)
                    // lands here and asks the user instead of stopping.
                    if (MessageBox.Show(_console.ConsoleDetails.FormOwner(), "No extension information could be found about this node.\r\nUpdating the file could break the publishing and launching ablities.\r\nDo you wish to continue?", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    {
                        return true;
                    }
                }

                //Try to update the document's data
                try
                {
                    // The stored data is replaced only after both the extension check and the
                    // user's confirmation.
                    doc.UpdateWithFile(ofd.FileName, node, _console.User);
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Failed To Get Update Data With File - " + ex.Message, ReportDeskCommon.ReportDeskTitle
                       , MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return true;
                }

                //Inform the user that the update was successful
                MessageBox.Show(_console.oAgora.Culture.TransMes("@UPDATED_WITH%", node.Title, ofd.FileName), ReportDeskCommon.ReportDeskTitle
                   , MessageBoxButtons.OK, MessageBoxIcon.Information);
                DialogResult result;

                //Ask if the node should be republished because of the new update
                if (doc.GetIsPublished(node,_console.User))
                {
                    // A non-empty last-published buffer means saved options exist, so the user may
                    // reuse them (Yes) or choose afresh (No); Cancel skips publishing.
                    if (ReportDeskBaseDocument.GetLastPublishedBuffer(node,_console.User).Length > 0)
                    {
                        result = MessageBox.Show(_console.oAgora.Culture.TransMes("@PUBLISH_REDLS%", node.Title), ReportDeskCommon.ReportDeskTitle
                           , MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);

                        if (result == DialogResult.Yes)
                        {
                            // The third argument says whether the saved publishing options are
                            // reused.
                            return new ReportDeskCommandPublish(_console).Execute(node, doc,true);
                        }

                        if (result == DialogResult.No)
                        {
                            return new ReportDeskCommandPublish(_console).Execute(node, doc,false);

                        }
                    }
                    else
                    {
                       // With no saved options only a fresh publish is offered.
                       if (MessageBox.Show(_console.oAgora.Culture.TransMes("@PUBLISH?", node.Title), ReportDeskCommon.ReportDeskTitle
                           , MessageBoxButtons.YesNo, MessageBoxIcon.Question)==DialogResult.Yes)
                       {
                           return new ReportDeskCommandPublish(_console).Execute(node, doc, false);

                       }
                    }
                }

                //Let selected tree node control handle everything if the node should not be republished
                _console.setSelectedReportDeskTreeNode(_console.SelectedTreeNode);

                return false;
            }
            catch (Exception ex)
            {
                MessageBox.Show("Failed To Update File - " + ex.Message, ReportDeskCommon.ReportDeskTitle
                   , MessageBoxButtons.OK, MessageBoxIcon.Error);
                return true;
            }
        }
    }
}
