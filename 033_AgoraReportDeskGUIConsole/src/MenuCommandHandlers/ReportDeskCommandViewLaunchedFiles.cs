using System;
using Agora.Console;
using Agora.ReportDesk.GUI.Console.Forms;
using System.Windows.Forms;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    //This class will handle the view launched files command.
    class ReportDeskCommandViewLaunchedFiles : Command
    {
        //Make the command id accesable from outside of this class
        public const string CommandID = "ViewLaunchedFiles";
        public const string CommandText = "@RUNNING_PROC &R";

        //The reportdesk console
        private ReportDeskConsole _console;

        //Constructor takes in the Console
        public ReportDeskCommandViewLaunchedFiles(ReportDeskConsole console)
            : base(console.oAgora.Culture.TransMes("@RUNNING_PROC &R"))
        {
            _console = console;

            ID = CommandID;
        }

        //Governs what should happen when the command executes
        public override bool Execute()
        {
            try
            {
                // The viewer is static, so one window is shared by every instance of this command
                // and reused across executions.
                if (_viewer == null)
                {
                    _viewer = new ReportDeskLaunchedFileViewer(_console);
                }
                else
                {
                    // A reused viewer is refreshed before being shown again.
                    _viewer.EnsureUpToDate();
                }

                _viewer.Show();
                _viewer.BringToFront();
                _viewer.Focus();

                return true;
            }
            catch (Exception)
            {
                // Failures are swallowed silently; nothing is shown to the user.
                return false;
            }
        }

        private static ReportDeskLaunchedFileViewer _viewer = null;
    }
}
