using System;
using System.Windows.Forms;
using Microsoft.Win32;

namespace DataProviderConfigTool
{
    /// <summary>
    /// The program takes all of its input from the command line and shows no form of its own. A
    /// message box appears only when a step fails.
    /// </summary>
    static class Program
    {
        /// <summary>
        /// The main entry point for the application.
        /// </summary>
        [STAThread]
        static void Main()
        {
            UpdateConfig update;
            // All work happens inside Execute. Any failure there is reported to the user rather
            // than ending the process with an unhandled exception.
            update = new UpdateConfig();
            update.Execute();

        }
    }
}
