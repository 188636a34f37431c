using System.IO;
using Agora.Console;

namespace Agora.ReportDesk.GUI.Console
{
    /// <summary>
    /// Describes how the console loads the Report Desk application: from this assembly's own
    /// folder, with the Vision icon shipped beside it.
    /// </summary>
    public class VisionConsoleSetupFileDetail : IVisionConsoleSetupFileDetail
    {
        private static string Folder
        {
            get { return Path.GetDirectoryName(typeof(VisionConsoleSetupFileDetail).Assembly.Location); }
        }

        public string NameInternal
        {
            get { return ReportDeskConsole.InternalName; }
        }

        public string AssemblyFile
        {
            get { return typeof(VisionConsoleSetupFileDetail).Assembly.Location; }
        }

        public string TypeName
        {
            get { return typeof(ReportDeskConsole).FullName; }
        }

        public string ConsoleTreeDisplayName
        {
            get { return Agora.ReportDesk.Common.ReportDeskCommon.ReportDeskTitle; }
        }

        public string ConsoleTreeIconFile
        {
            get { return Path.Combine(Path.Combine(Folder, "Icons"), "Vision.ico"); }
        }
    }
}
