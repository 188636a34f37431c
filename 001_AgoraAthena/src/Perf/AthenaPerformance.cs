/*
 * Wraps one Windows performance counter category in static helpers that other code calls to record
 * activity. Each update helper (SetRawValue, Increment, IncrementBy, Decrement) does nothing
 * unless the static flag PerformanceMonitoringEnabled is true. It also does nothing when
 * EnsureCounterExists cannot find the category or counter, so callers can update counters without
 * checking first. An update opens a writable PerformanceCounter, changes it and closes it again,
 * so no counter instance is held between calls. The category must be created before any update has
 * an effect: CreatePerformanceMoniters deletes and rebuilds it with fourteen counters and writes
 * progress into a caller's StringBuilder, and InitalizeCounters resets those counters to zero.
 */
using System;
using System.Diagnostics;
using System.Text;

namespace Agora.Athena.Perf {

    /// <summary>
    /// Provides Access to Athena's performance monitors, which are held in
    /// the Windows Perfmon
    /// </summary>
    public class AthenaPerformance {

        /// <summary>
        /// Name of the Performance Counter Category
        /// </summary>
        public const string PMonCategoryName = "Agora.Athena";

        /// <summary>
        /// Description of the Performance Counter Category
        /// </summary>
        public const string PMonDescription = " Agora Athena Stats";

        /// <summary>
        /// Monitor 1
        /// </summary>
        public const string PMonName_ConnectionPoolUsage = "Connection Pool Usage";

        /// <summary>
        /// Monitor 2
        /// </summary>
        public const string PMonName_DynamicConnectionSize = "Dynamic Connections Size";

        /// <summary>
        /// Monitor 3
        /// </summary>
        public const string PMonName_ManagerBookCount = "Manager Book Count";

        /// <summary>
        /// Monitor 4
        /// </summary>
        public const string PMonName_ManagerCheckTime = "Manager Check Time";

        /// <summary>
        /// Monitor 5
        /// </summary>
        public const string PMonName_ManagerGetsPerSecond = "Manager Gets/Sec";

        /// <summary>
        /// Monitor 6
        /// </summary>
        public const string PMonName_PromptUpdates = "Prompt Updates";

        /// <summary>
        /// Monitor 7
        /// </summary>
        public const string PMonName_RenderedCellCount = "Rendered Cell Count";

        /// <summary>
        /// Monitor 8
        /// </summary>
        public const string PMonName_RenderedCellErrorCount = "Rendered Cell Error Count";

        /// <summary>
        /// Monitor 9
        /// </summary>
        public const string PMonName_SQSRequest = "SQS Requests";

        /// <summary>
        /// Monitor 10
        /// </summary>
        public const string PMonName_SQSSuccessfulQueries = "SQS Successful Queries";

        /// <summary>
        /// Monitor 11
        /// </summary>
        public const string PMonName_SQSFailedQueries = "SQS Failed Queries";

        /// <summary>
        /// Monitor 12
        /// </summary>
        public const string PMonName_WorkbookLoadTime = "Workbook Load Time";

        /// <summary>
        /// Monitor 13
        /// </summary>
        public const string PMonName_WorkbookRenderTime = "Workbook Render Time";

        /// <summary>
        /// Monitor 14
        /// </summary>
        public const string PMonName_WorkbookStorageTime = "Workbook Storage Time";

        /// <summary>
        /// Set to true to enable running performance monters
        /// </summary>
        public static bool PerformanceMonitoringEnabled = false;

        /// <summary>
        /// Initalizes all performance counters to 0
        /// </summary>
        public static void InitalizeCounters() {
            // The caller's flag is saved and monitoring is forced on, because SetRawValue returns
            // at once when the flag is false; without this, resetting while monitoring is off (the
            // default) would write nothing.
            bool old = PerformanceMonitoringEnabled;
            PerformanceMonitoringEnabled = true;
            // Each counter is checked before it is set, and a missing one is skipped, so a partly
            // created category still gets its existing counters zeroed; the fourteen blocks run in
            // any order with the same result.
            if (EnsureCounterExists(PMonCategoryName, PMonName_ConnectionPoolUsage)) {
                SetRawValue(PMonCategoryName, PMonName_ConnectionPoolUsage, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_DynamicConnectionSize)) {
                SetRawValue(PMonCategoryName, PMonName_DynamicConnectionSize, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_WorkbookLoadTime)) {
                SetRawValue(PMonCategoryName, PMonName_WorkbookLoadTime, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_WorkbookRenderTime)) {
                SetRawValue(PMonCategoryName, PMonName_WorkbookRenderTime, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_WorkbookStorageTime)) {
                SetRawValue(PMonCategoryName, PMonName_WorkbookStorageTime, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_ManagerBookCount)) {
                SetRawValue(PMonCategoryName, PMonName_ManagerBookCount, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_ManagerCheckTime)) {
                SetRawValue(PMonCategoryName, PMonName_ManagerCheckTime, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_ManagerGetsPerSecond)) {
                SetRawValue(PMonCategoryName, PMonName_ManagerGetsPerSecond, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_SQSFailedQueries)) {
                SetRawValue(PMonCategoryName, PMonName_SQSFailedQueries, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_SQSRequest)) {
                SetRawValue(PMonCategoryName, PMonName_SQSRequest, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_SQSSuccessfulQueries)) {
                SetRawValue(PMonCategoryName, PMonName_SQSSuccessfulQueries, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_PromptUpdates)) {
                SetRawValue(PMonCategoryName, PMonName_PromptUpdates, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_RenderedCellCount)) {
                SetRawValue(PMonCategoryName, PMonName_RenderedCellCount, 0);
            }
            if (EnsureCounterExists(PMonCategoryName, PMonName_RenderedCellErrorCount)) {
                SetRawValue(PMonCategoryName, PMonName_RenderedCellErrorCount, 0);
            }
            // Putting the saved flag back means a reset made while monitoring is disabled leaves
            // later Increment and SetRawValue calls disabled as before.
            PerformanceMonitoringEnabled = old;
        }

        /// <summary>
        /// Sets the Performance Moniter to the specified value
        /// </summary>
        /// <param name="cat">
        /// Performance Counter Category
        /// </param>
        /// <param name="name">
        /// Performance Counter Name
        /// </param>
        /// <param name="value">
        /// The value to set the counter to
        /// </param>
        public static void SetRawValue(string cat, string name, long value) {
            // The flag starts false from its field initializer, so every write here is skipped
            // until some code sets it to true.
            if (!PerformanceMonitoringEnabled) {
                return;
            }
            // False covers a missing category, a missing counter and any error while checking, so
            // the write is skipped quietly in all three cases.
            if (EnsureCounterExists(cat, name)) {
                // The third argument false opens the counter writable; a read-only instance
                // refuses an assignment to RawValue.
                PerformanceCounter counter = new PerformanceCounter(cat, name, false);
                // RawValue replaces the stored count outright instead of adding to it; for
                // example, writing 0 after the counter showed 57 makes it show 0.
                counter.RawValue = value;
                // Close releases only this instance; the value stays in the system-wide counter,
                // so the next call, which opens a new instance, sees it.
                counter.Close();
            }
        }

        /// <summary>
        /// Increments the specified Performance Counter
        /// </summary>
        /// <param name="cat">
        /// Performance Counter Category
        /// </param>
        /// <param name="name">
        /// Performance Counter Name
        /// </param>
        public static void Increment(string cat, string name) {
            // The same enable-and-exist guard as SetRawValue, so a disabled or missing counter
            // costs only the checks.
            if (!PerformanceMonitoringEnabled) {
                return;
            }
            if (EnsureCounterExists(cat, name)) {
                PerformanceCounter counter = new PerformanceCounter(cat, name, false);
                // Adds exactly one through an atomic operation, so concurrent Increment calls from
                // several threads are all counted.
                counter.Increment();
                counter.Close();
            }
        }

        /// <summary>
        /// Increments the specified Performance Counter By The Value Specified
        /// </summary>
        /// <param name="cat">
        /// Performance Counter Category
        /// </param>
        /// <param name="name">
        /// Performance Counter Name
        /// </param>
        /// <param name="value">
        /// Value To Increment By
        /// </param>
        public static void IncrementBy(string cat, string name, long value) {
            // Same guard as the other update helpers; nothing is written when monitoring is off or
            // the counter is absent.
            if (!PerformanceMonitoringEnabled) {
                return;
            }
            if (EnsureCounterExists(cat, name)) {
                PerformanceCounter counter = new PerformanceCounter(cat, name, false);
                // Adds value to the stored count; a negative value lowers it, for example
                // IncrementBy with -3 takes 10 to 7.
                counter.IncrementBy(value);
                counter.Close();
            }
        }

        /// <summary>
        /// Decrements the specified Performance Counter
        /// </summary>
        /// <param name="cat">
        /// Performance Counter Category
        /// </param>        
        /// <param name="name">
        /// Performance Counter Name
        /// </param>
        public static void Decrement(string cat, string name) {
            // Same guard as the other update helpers, so a counter that was never created is
            // ignored.
            if (!PerformanceMonitoringEnabled) {
                return;
            }
            if (EnsureCounterExists(cat, name)) {
                PerformanceCounter counter = new PerformanceCounter(cat, name, false);
                // Subtracts one; paired with Increment this lets a counter track a quantity that
                // rises and falls.
                counter.Decrement();
                counter.Close();
            }
        }

        /// <summary>
        /// Checks if the specified performance counter exists
        /// </summary>
        /// <param name="cat">
        /// Performance Counter Category
        /// </param>
        /// <param name="name">
        /// Performance Counter Name
        /// </param>

        public static bool EnsureCounterExists(string cat, string name) {
            // The category is checked first because CounterExists throws when the category is
            // absent; the catch turns any other error, such as no access to performance data, into
            // false.
            try {
                if (!PerformanceCounterCategory.Exists(cat)) {
                    return false;
                }
                // Note the argument order: counter name first, category second.
                if (!PerformanceCounterCategory.CounterExists(name, cat)) {
                    return false;
                }
                return true;
            } catch (Exception) {
                return false;
            }
        }

        /// <summary>
        /// Same checks as the overload above, but the reason for a false result is written into
        /// error; on success error is left as it was.
        /// </summary>
        public static bool EnsureCounterExists(string cat, string name, ref string error) {
            try {
                if (!PerformanceCounterCategory.Exists(cat)) {
                    // The message names the category in quotes, so the log shows which name was
                    // looked up.
                    error = "Performance Category \"" + cat + "\" Does Not Exist";
                    return false;
                }
                if (!PerformanceCounterCategory.CounterExists(name, cat)) {
                    error = "Performance Counter \"" + name + "\" Does Not Exist";
                    return false;
                }
                return true;
            } catch (Exception e) {
                // Any exception from the checks ends here, and only its message is kept.
                error = e.Message;
                return false;
            }
        }



        /// <summary>
        /// Removes any existing performance counters for Agora
        /// and creates them anew.
        /// </summary>
        /// <param name="log">Recives all messages via log</param>
        public static void CreatePerformanceMoniters(StringBuilder log) {

            // Creating a category that already exists fails, so the old one is removed first; if
            // removal fails the method logs and returns with the existing category left in place.
            if (!RemovePerformanceMonitors(log)) {
                return;
            }
            // ccd is reused by every block, but each block assigns a new CounterCreationData, so
            // the collection gets fourteen separate entries.
            CounterCreationData ccd;
            CounterCreationDataCollection ccdc;
            // Without a collection nothing can be registered, so a failure here ends the method
            // before any counter is defined.
            try {
                ccdc = new CounterCreationDataCollection();
            } catch (Exception e) {
                log.AppendLine("Failed To Create New Performance Data Collection");
                log.AppendLine("\t"+e.Message);
                return;
            }
            // ///////////////////////////////////////////////////
            try {
                // Each counter sits in its own try so that one failure is logged and the remaining
                // counters are still added.
                ccd = new CounterCreationData();
                // NumberOfItems32 shows the stored 32-bit count as it is, which matches values
                // written through SetRawValue and IncrementBy.
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_WorkbookLoadTime;
                ccdc.Add(ccd);
                log.AppendLine("Successfully Added \"Workbook Load Time\" Monitor");
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Workbook Load Time\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_WorkbookRenderTime;
                ccdc.Add(ccd);
                log.AppendLine("Successfully Added \"Workbook Render Time\" Monitor");
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Workbook Render Time\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_WorkbookStorageTime;
                log.AppendLine("Successfully Added \"Workbook Storage Time\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Workbook Storage Time\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
               // Same pattern as the blocks above; only the counter name and log text change.
               ccd = new CounterCreationData();
               ccd.CounterType = PerformanceCounterType.NumberOfItems32;
               ccd.CounterName = PMonName_ConnectionPoolUsage;
               log.AppendLine("Successfully Added \"Connection Pool Usage\" Monitor");
               ccdc.Add(ccd);
            } catch (Exception e) {
               log.AppendLine("Failed To Add \"Connection Pool Usage\" Monitor");
               log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_DynamicConnectionSize;
                log.AppendLine("Successfully Added \"Dynamic Connections Size\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Dynamic Connections Size\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_ManagerBookCount;
                log.AppendLine("Successfully Added \"Manager Book Count\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Manager Book Count\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_ManagerCheckTime;
                log.AppendLine("Successfully Added \"Manager Check Time\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Manager Check Time\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                // RateOfCountsPerSecond32 displays the change between two samples divided by the
                // seconds between them, so Increment calls appear as gets per second rather than a
                // running total.
                ccd.CounterType = PerformanceCounterType.RateOfCountsPerSecond32;
                ccd.CounterName = PMonName_ManagerGetsPerSecond;
                log.AppendLine("Successfully Added \"Manager Gets/Sec\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Manager Gets/Sec\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                // The three SQS counters are plain counts, so they accumulate across increments
                // until reset or recreated.
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_SQSFailedQueries;
                log.AppendLine("Successfully Added \"SQS Failed Queries\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"SQS Failed Queries\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_SQSRequest;
                log.AppendLine("Successfully Added \"SQS Requests\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"SQS Requests\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_SQSSuccessfulQueries;
                log.AppendLine("Successfully Added \"SQS Successful Queries\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"SQS Successful Queries\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_PromptUpdates;
                log.AppendLine("Successfully Added \"Prompt Updates\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Prompt Updates\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                // Also a per-second rate type, so this counter displays cells counted per second
                // between samples, not the total count.
                ccd.CounterType = PerformanceCounterType.RateOfCountsPerSecond32;
                ccd.CounterName = PMonName_RenderedCellCount;
                log.AppendLine("Successfully Added \"Rendered Cell Count\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Rendered Cell Count\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                ccd = new CounterCreationData();
                ccd.CounterType = PerformanceCounterType.NumberOfItems32;
                ccd.CounterName = PMonName_RenderedCellErrorCount;
                log.AppendLine("Successfully Added \"Rendered Cell Error Count\" Monitor");
                ccdc.Add(ccd);
            } catch (Exception e) {
                log.AppendLine("Failed To Add \"Rendered Cell Error Count\" Monitor");
                log.AppendLine("\t" + e.Message);
            }
            // ///////////////////////////////////////////////////
            try {
                // All collected counters are registered in one call as a single-instance category;
                // a counter whose block failed is simply absent, and the checks below find it. If
                // Create throws, the error is logged and the checks still run.
                PerformanceCounterCategory.Create(PMonCategoryName, PMonDescription, PerformanceCounterCategoryType.SingleInstance, ccdc);
                log.AppendLine("Successfully Added \"" + PMonCategoryName + "\" Performance Monitors");
            } catch (Exception e) {
                log.AppendLine("Failed To Create Performance Counters");
                log.AppendLine("\t" + e.Message);
            }
            // Each counter is verified in turn and the method stops at the first missing one;
            // CheckWasCreated then appends the restart banner, so the log ends either with that
            // banner or with the line below. For example, if Create failed, the first check fails
            // and the banner is the last thing logged.
            if (!CheckWasCreated(PMonName_ConnectionPoolUsage, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_DynamicConnectionSize, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_ManagerBookCount, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_ManagerCheckTime, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_ManagerGetsPerSecond, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_PromptUpdates, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_RenderedCellCount, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_RenderedCellErrorCount, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_SQSFailedQueries, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_SQSRequest, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_SQSSuccessfulQueries, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_WorkbookLoadTime, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_WorkbookRenderTime, log)) {
                return;
            }
            if (!CheckWasCreated(PMonName_WorkbookStorageTime, log)) {
                return;
            }
            // Written only when all fourteen checks have passed.
            log.AppendLine("Restart Is Not Required");
        }

        /// <summary>
        /// True when the counter is found in the Agora category; otherwise the restart banner is
        /// appended and false tells the caller to stop checking.
        /// </summary>
        public static bool CheckWasCreated(string counterName, StringBuilder b) {
            if (EnsureCounterExists(PMonCategoryName, counterName)) {
                return true;
            } else {
                // A blank line first separates the banner from the preceding progress lines.
                b.AppendLine("");
                b.AppendLine("****************");
                b.AppendLine("Restart Required");
                b.AppendLine("****************");
                return false;                
            }
        }

        /// <summary>
        /// True both after a delete and when the category was absent, so creation goes ahead in
        /// both cases; false only when the check or delete threw.
        /// </summary>
        public static bool RemovePerformanceMonitors(StringBuilder log) {
            try {
                if (PerformanceCounterCategory.Exists(PMonCategoryName)) {
                    // Deleting the category removes all of its counters together, so no counter
                    // from an older layout survives into the rebuilt one.
                    PerformanceCounterCategory.Delete(PMonCategoryName);
                    log.AppendLine("Successfully Removed Existing Performance Counters");
                } else {
                    log.AppendLine("Performance Monitors Did Not Exist");
                }
                return true;
            } catch (Exception e) {
                // The failure and its message are logged on two lines, the second indented with a
                // tab, as elsewhere in this log.
                log.AppendLine("Failed To Remove Existing Performance Counter");
                log.AppendLine("\t" + e.Message);
                return false;
            }
        }

    }
}
