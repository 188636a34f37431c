/*
 * Menu command that brings up the shared alert maintenance form through its static Instance
 * instead of building a new form. It returns true once Display returns.
 */
using System;

using Agora.Console;


using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.GUI.Console.Forms;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{    
    internal class ReportDeskCommandAlertMaintenance : Command
    {
        public const string CommandID = "AlertMaintenance";
        public const string CommandText = "Alert Maintenance";

        private ReportDeskConsole _console;

        public ReportDeskCommandAlertMaintenance(ReportDeskConsole console)
            : base(CommandText)
        {
            this._console = console;
            this.ID = CommandID;
        }

        public override bool Execute()
        {
            try
            {
                frmAlertMaintenance.Instance.Display();
                return (true);
            }
            catch (Exception ex)
            {
                // A failure is swallowed here, and no message is shown; the caller sees only
                // false.
                return (false);
            }
        }
    }
}
