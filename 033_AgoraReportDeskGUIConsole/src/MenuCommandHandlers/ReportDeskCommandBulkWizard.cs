/*
 * Menu command that shows the bulk wizard as a modal dialog for the console. Once the wizard
 * closes, it refreshes the selected tree node so the tree shows what the wizard changed. Its text
 * is the localised translation of the title key.
 */
using System;
using System.Windows.Forms;
using Agora.Console;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.GUI.Console.Wizards;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    public class ReportDeskCommandBulkWizard : Command
    {
        public const string CommandID = "ToolsBulkWizard";
        public const string CommandTitle = "@BULK_WIZARD";

        private ReportDeskConsole _console;

        public ReportDeskCommandBulkWizard(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes(CommandTitle))
        {
            this._console = console;
            this.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                new frmBulkWizard(_console).ShowDialog();
                ReportDeskConsoleDisplay.refreshNode(_console.SelectedTreeNode, _console.User, _console);
                return (true);
            }
            catch (Exception ex)
            {
                // The error is shown, but true is still returned, as on success.
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                return (true);
            }
        }
    }
}
