/*
 * Menu command that schedules the selected node's alert daily. It first asks the selected document
 * for the alert buffer of the selected node and user. The scheduler then prompts for daily times,
 * with the console's form as owner and the console's culture, and both are handed to the console's
 * alert scheduling. Any exception is shown with a hand icon and gives false.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Agora.Common.Schedule;
using Agora.Console;

using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    internal class ReportDeskCommandAlertScheduleDaily : Command
    {
        public const string CommandID = "AlertSchedDaily";
        public const string CommandText = "@DAILY";
        private ReportDeskConsole _console;

        public ReportDeskCommandAlertScheduleDaily(ReportDeskConsole console)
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
                List<DateTime> timesList = Scheduler.ScheduleDaily(_console.ConsoleDetails.FormOwner(),ReportDeskCommon.ReportDeskTitle,_console.oAgora.Culture);
                // A null list from the scheduler stops here, and nothing is scheduled.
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
