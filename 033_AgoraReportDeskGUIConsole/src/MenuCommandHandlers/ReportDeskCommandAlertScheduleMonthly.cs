/*
 * Schedules the selected node's alert monthly. The selected document supplies the alert buffer for
 * the selected node and user. The scheduler then prompts for monthly times, owned by the console's
 * form and using its culture, and the console schedules the buffer at those times. Any exception
 * ends in an error box and a false result, including one raised while the buffer is fetched.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Agora.Common.Schedule;
using Agora.Console;


using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    internal class ReportDeskCommandAlertScheduleMonthly : Command
    {
        public const string CommandID = "AlertSchedMonthly";
        public const string CommandText = "@MONTHLY";
        private ReportDeskConsole _console;

        public ReportDeskCommandAlertScheduleMonthly(ReportDeskConsole console)
            : base(CommandText)
        {
            this._console = console;
            this.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                string alertBuffer = _console.SelectedDocument.GetAlertScheduleBuffer(_console.SelectedNode, _console.User);                
                List<DateTime> timesList = Scheduler.ScheduleMonthly(_console.ConsoleDetails.FormOwner(), ReportDeskCommon.ReportDeskTitle, _console.oAgora.Culture);
                // With a null times list nothing is scheduled and false is returned.
                if (timesList == null)
                {
                    return (false);
                }
                _console.ScheduleAlertTask(alertBuffer, timesList);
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
