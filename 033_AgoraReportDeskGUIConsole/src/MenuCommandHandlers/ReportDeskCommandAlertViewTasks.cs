/*
 * Menu command that opens the alert task viewer. It fills an AlertIntergrationOptions object from
 * the console's "Alert" settings entry, checks that the configured server and port can be reached,
 * and only then shows frmAlertTaskViewer modally over the console's owner form. Any failure ends
 * the command with false, and only the connection failure tells the user.
 */
using System;
using System.Windows.Forms;
using Agora.Console;
using Agora.Needle;

using Agora.ReportDesk.GUI.Console.Forms;
using Agora.ReportDesk.GUI.Console.Data;
using Agora.ReportDesk.GUI.Console.Settings;
using Agora.ReportDesk.Documents.Alert;
using Agora.ReportDesk.GUI.Console.Publishing;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Data;
using Agora.Common.Alert;
using Agora.Portal.Tokenizer;
using Agora.Common.Schedule;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    internal class ReportDeskCommandAlertViewTasks : Command
    {
        public const string CommandID = "AlertViewTasks";
        public const string CommandText = "@TASKS";

        private ReportDeskConsole _console;

        public ReportDeskCommandAlertViewTasks(ReportDeskConsole console) : base(CommandText) 
        {
            _console = console;
            base.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                AlertIntergrationOptions lOpts = new AlertIntergrationOptions();

                // If reading the settings throws, the command returns false without a message, so
                // the viewer never opens with partly filled options.
                try
                {
                    ((ReportDeskAlertSettings)_console.SettingsManager["Alert"]).PopulateAlertOptions(lOpts);
                }
                catch (Exception ex)
                {
                    return false;
                }

                // This check runs before the form is built, so the viewer is never opened against
                // a manager that cannot be reached.
                if (!Agora.Common.Alert.Common.TestConnection(lOpts.Server, lOpts.Port))
                {
                    MessageBox.Show(_console.ConsoleDetails.FormOwner(), "Check Alert Settings. Failed To Connect To Manager", ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return false;
                }

                // The viewer gets the console and the filled options and is shown modally, so
                // Execute returns true only after it closes.
                frmAlertTaskViewer lViewer = new frmAlertTaskViewer(_console, lOpts);
                lViewer.ShowDialog(_console.ConsoleDetails.FormOwner());

                return true;
            }
            catch (Exception ex)
            {
                return false;
            }
        }

    }
}
