using System.Diagnostics;

namespace Torvodex.onVision.ScheduledTasks.Common.Helpers
{
    /// <summary>
    /// Trace output of the scheduled-tasks client.
    /// </summary>
    public static class Log
    {
        public static void Info(string message)
        {
            Trace.TraceInformation(message);
        }
    }
}
