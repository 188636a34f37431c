/*
 * Menu command that shows a single publishing manager window. The static field keeps one
 * frmPublishingManager for all instances of the command, created on first use and reused
 * afterwards. Each call shows the window, brings it to the front and focuses it.
 */
using System;
using System.Windows.Forms;
using Agora.Console;

using Agora.ReportDesk.GUI.Console.Forms;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
    class ReportDeskCommandPublishingManager : Command
    {
        public const string CommandID = "ViewPublishManager";

        public const string CommandText = "@PUBLISH_MANAGE &P";

        private ReportDeskConsole _console;
        private static frmPublishingManager _viewer;

        public ReportDeskCommandPublishingManager(ReportDeskConsole console) : base(console.oAgora.Culture.TransMes("@PUBLISH_MANAGE &P"))
        {
            _console = console;

			base.ID = CommandID;
        }

        /// <summary>
        /// The console argument is used only when the window is first created; later calls reuse
        /// the existing window.
        /// </summary>
        public static void Show(ReportDeskConsole console) 
        {
            if (_viewer == null)
            { 
                _viewer = new frmPublishingManager(console);
            }

            _viewer.Show();
            _viewer.BringToFront();
            _viewer.Focus();
        }

        public override bool Execute()
        {
            try
            {
                Show(_console);

                return true;
            }
            catch (Exception)
            {
                return false;
            }
        }
    }
}
