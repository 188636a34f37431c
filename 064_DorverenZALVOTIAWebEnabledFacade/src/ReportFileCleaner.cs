/*
 * Deletes stale per-report subfolders of the temp report folder on a schedule and deletes single
 * ones on demand. The constructor parses the stale-file age and the repeat period from
 * "days:hours:minutes" text and validates the start hour, throwing before any timer exists if one
 * is bad. Start creates a System.Threading.Timer whose first tick falls at the next occurrence of
 * that hour and repeats every period; each tick runs CleanTempFiles on a thread-pool thread with a
 * config snapshot. End disposes the timer, and DeleteTempFiles removes one report folder named by
 * its GUID.
 */
using System;
using System.IO;
using System.Threading;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    public class ReportFileCleaner
    {
        /// <summary>
        /// Timer state for CleanTempFiles; Start fills it from the values current at that moment.
        /// </summary>
        private class ReportFileCleanJobConfig
        {
            public String ContainingDir { get; set; }
            public TimeSpan StaleFileTimeSpan { get; set; }
        }

        private String _containingDir;

        private TimeSpan _staleFileTimeSpan;

        /// <summary>
        /// Hour of the day, 0 to 23, at which the first clean runs.
        /// </summary>
        private int _startJobTime;

        private TimeSpan _period;

        private Timer _timer;

        private static ISSLog s_log = new SSLog(typeof(ReportFileCleaner));

        private static readonly String PATH_FORMAT = "{0}\\{1}";

        public ReportFileCleaner(String staleFileTimeSpanValue, String periodValue, String startJobTime)
        {
            _staleFileTimeSpan = ConvertToTimeSpan(staleFileTimeSpanValue);
            _period = ConvertToTimeSpan(periodValue);
            _startJobTime = ValidateStartJobTime(startJobTime);
        }

        public void Start()
        {
            ReportFileCleanJobConfig config = new ReportFileCleanJobConfig() { ContainingDir = ReportFileManager.TEMP_REPORT_FILE_STORING_PATH, StaleFileTimeSpan = _staleFileTimeSpan };

            // A zero period makes the timer fire once instead of repeating.
            _timer = new Timer(CleanTempFiles, config, CalculateStartTime(_startJobTime), _period);

            s_log.Debug("Report File Cleaner is start");
        }

        public void End()
        {
            // End before Start, or called twice, only disposes what exists and does nothing
            // otherwise.
            if (_timer != null)
            {
                _timer.Dispose();
                s_log.Debug("Report File Cleaner is end");
            }
        }

        /// <summary>
        /// Every failure, including a GUID rejected by CheckWithinContainingDir or a missing
        /// folder, is only logged as a warning; the caller never sees an exception.
        /// </summary>
        public static void DeleteTempFiles(String guid)
        {
            String fullPath = String.Format(PATH_FORMAT, ReportFileManager.TEMP_REPORT_FILE_STORING_PATH, guid);

            try
            {
                CheckWithinContainingDir(guid);
                Directory.Delete(fullPath, true);
                s_log.Debug("The Directory \"{0}\" is deleted", fullPath);
            }
            catch (Exception e)
            {
                s_log.Warn("Delete Directory \"{0}\" failed", fullPath);
            }
        }

        private static void CheckWithinContainingDir(String guid)
        {
            // The trailing separator keeps a sibling such as "c:\VisionTempX" from passing the
            // prefix test, and the length test rejects names that resolve to the folder itself,
            // such as ".". For example, "..\x" resolves to "c:\x", which lacks the prefix and
            // throws.
            String fullBase = Path.GetFullPath(ReportFileManager.TEMP_REPORT_FILE_STORING_PATH).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
            String full = Path.GetFullPath(Path.Combine(fullBase, guid));

            if (!full.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase) || full.Length == fullBase.Length)
            {
                throw new ArgumentException("The name must denote an entry inside the report directory.", "guid");
            }
        }

        #region different String handler

        /// <summary>
        /// For example, "1:2:30" gives one day, two hours and thirty minutes; "2:0" has two parts
        /// and throws, and null fails in Split and is wrapped. Out-of-range parts still add up, so
        /// "0:25:0" becomes one day and one hour.
        /// </summary>
        private static TimeSpan ConvertToTimeSpan(String value)
        {
            try
            {
                String[] values = value.Split(':');

                if (values.Length != 3)
                {
                    throw new InvalidTimeSpanException(null, value);
                }

                return new TimeSpan(int.Parse(values[0]), int.Parse(values[1]), int.Parse(values[2]), 0);
            }
            catch (InvalidTimeSpanException)
            {
                throw;
            }
            catch (Exception e)
            {
                throw new InvalidTimeSpanException(e, value);
            }
        }

        /// <summary>
        /// For example, at 14:30 with hour 2, today's 02:00 has passed, so the target becomes
        /// tomorrow's 02:00 and the delay is 11 hours 30 minutes. At exactly the target time the
        /// delay is zero and the job runs at once.
        /// </summary>
        private static TimeSpan CalculateStartTime(int startJobTime)
        {
            DateTime now = DateTime.Now;

            DateTime startJob = now.Date + new TimeSpan(startJobTime, 0, 0);

            if (now > startJob)
            {
                startJob += new TimeSpan(1, 0, 0, 0);
            }

            return startJob - now;
        }

        /// <summary>
        /// Accepts 0 to 23; "24", "-1", "abc" or null are logged and turned into
        /// InvalidStartJobTimeException.
        /// </summary>
        private static int ValidateStartJobTime(String startJobTimeValue)
        {
            try
            {
                int hours = int.Parse(startJobTimeValue);

                if (hours > 23 || hours < 0)
                {
                    s_log.Error("The start job time \"{0}\" is invalid. It should be between exclusive 0 and 24.", startJobTimeValue);

                    throw new InvalidStartJobTimeException();
                }

                return hours;
            }
            catch (InvalidStartJobTimeException)
            {
                throw;
            }
            catch (Exception e)
            {
                s_log.Error("The start job time \"{0}\" is invalid. It should be between exclusive 0 and 24.", startJobTimeValue);

                s_log.Error(e);

                throw new InvalidStartJobTimeException();
            }
        }


        #endregion


        /// <summary>
        /// Only the top-level subfolders are examined, and loose files in the folder are left
        /// alone. Age is taken from each subfolder's own last write time, not from the files inside
        /// it.
        /// </summary>
        private static void CleanTempFiles(Object state)
        {
            
            ArgumentHelper.CheckNotNull("state", state);
            
            ReportFileCleanJobConfig ReportFileCleanJobConfig = (ReportFileCleanJobConfig)state;

            s_log.Debug("{0}:\tStart to clean report file containing directory", DateTime.Now);
            s_log.Debug("The time span is \"{0}\"", ReportFileCleanJobConfig.StaleFileTimeSpan);

            if (Directory.Exists(ReportFileCleanJobConfig.ContainingDir))
            {
                String[] directories = Directory.GetDirectories(ReportFileCleanJobConfig.ContainingDir);

                foreach (String d in directories)
                {
                    DateTime lastWriteTime = Directory.GetLastWriteTime(d);

                    // For example, with a one-day span a folder last written 30 hours ago is
                    // deleted, while one written exactly 24 hours ago is kept.
                    if (DateTime.Now - lastWriteTime > ReportFileCleanJobConfig.StaleFileTimeSpan)
                    {
                        try
                        {                            
                            s_log.Verbose("Delete directory \"{0}\"", d);
                            Directory.Delete(d, true);
                        }
                        catch (Exception e)
                        {
                            s_log.Warn("Can't delete the directory \"{0}\"", d);
                            s_log.Warn(e);
                        }
                    }
                }

                // Returning here keeps the missing-folder warnings below for the case where the
                // folder does not exist.
                return;
            }
           

            s_log.Warn("Can't find directory \"{0}\"", ReportFileCleanJobConfig.ContainingDir);
            // This is only logged, since a timer thread has no caller to catch it.
            s_log.Warn(new ReportFileContaningDirNotFoundException(ReportFileCleanJobConfig.ContainingDir));
        }
    }
}
