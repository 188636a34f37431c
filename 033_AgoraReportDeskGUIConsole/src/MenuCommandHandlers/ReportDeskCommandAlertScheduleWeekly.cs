/*
 * Weekly counterpart of the alert scheduling commands. It builds the alert buffer from the
 * selected document, node and user, and asks the scheduler for weekly times through a dialog owned
 * by the console's form in the console's culture. Buffer and times then go to the console to be
 * scheduled.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Agora.Common.Schedule;
using Agora.Console;


using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    internal class ReportDeskCommandAlertScheduleWeekly : Command
    {
        public const string CommandID = "AlertSchedWeekly";
        public const string CommandText = "@WEEKLY";
        private ReportDeskConsole _console;

        public ReportDeskCommandAlertScheduleWeekly(ReportDeskConsole console)
            : base(CommandText)
        {
            this._console = console;
            this.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                string searchBuffer = _console.SelectedDocument.GetAlertScheduleBuffer(_console.SelectedNode, _console.User);
                // The buffer is built before the dialog, so an error there reaches the catch
                // before the user is ever prompted.
                List<DateTime> timesList = Scheduler.ScheduleWeekly(_console.ConsoleDetails.FormOwner(),ReportDeskCommon.ReportDeskTitle,_console.oAgora.Culture);
                if (timesList == null)
                {
                    return (false);
                }
                _console.ScheduleAlertTask(searchBuffer, timesList);
                return (true);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message, ReportDeskCommon.ReportDeskTitle, MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return (false);
            }
        }
    }
}
