/*
 * Menu command that opens the portal helper dialog for the selected node. It first requires both a
 * selected node and a selected document, then asks the document whether the node can be shown on
 * the portal. Only then does it build ReportDeskPortalHelper from the portal settings entry, the
 * node, document, user and culture, and show it modally. Exceptions anywhere are shown to the
 * user, and the command returns true.
 */
using System;
using System.Windows.Forms;
using Agora.Console;

using Agora.ReportDesk.Common;

using Agora.ReportDesk.GUI.Console.Settings;
using Agora.ReportDesk.GUI.Console.Forms;

using Agora.ReportDesk.Documents;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
	/// <summary>
	/// Portal Helper Command Handler
	/// </summary>
	public sealed class ReportDeskCommandPortalHelper : Command
	{
        /// <summary>
		/// Command ID
		/// </summary>
		public const string CommandID = "ToolsPortalHelper";

		/// <summary>
		/// Command Title
		/// </summary>
		private const string CommandText = "@PORTAL_HELPER &h";


        private ReportDeskConsole _console;

        /// <summary>
        /// The title comes from translating the same key that CommandText holds.
        /// </summary>
        public ReportDeskCommandPortalHelper(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@PORTAL_HELPER &h"))
        {
			base.ID = CommandID;
            _console = console;
        }

        public override bool Execute()
        {
            try
            {
                ReportDeskNode lNode = _console.SelectedNode;
                ReportDeskBaseDocument lDoc = _console.SelectedDocument;

                if (lNode == null || lDoc == null)
                {
                    MessageBox.Show(_console.oAgora.Culture.TransMes("@INVALID_SELECT"), 
                                    ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK, 
                                    MessageBoxIcon.Error);
                    return false;
                }

                // The check takes the user as well as the node, so the answer is given per user.
                if (!lDoc.GetIsPortalDisplayable(lNode,_console.User))
                {
                    MessageBox.Show("Portal Display Not Supported", 
                                    ReportDeskCommon.ReportDeskTitle,
                                    MessageBoxButtons.OK, 
                                    MessageBoxIcon.Error);
                    return false;
                }

                // Settings are looked up by ReportDeskPortalSettings.SettingsName and cast; an
                // entry of another type makes the cast throw, which the catch below reports.
                ReportDeskPortalHelper lHelper = new ReportDeskPortalHelper((ReportDeskPortalSettings)_console.SettingsManager[ReportDeskPortalSettings.SettingsName],
                                                              _console.SelectedNode,_console.SelectedDocument,_console.User,
                                                              _console.oAgora.Culture);
            
                lHelper.ShowDialog();

                return true;
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(ex.Message,ReportDeskCommon.ReportDeskTitle,                                 
                                MessageBoxButtons.OK,MessageBoxIcon.Error);
                return true;
            }
        }
	}
}
