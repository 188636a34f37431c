/*
 * Runs an ICE workbook recalculation through an external execute interface. TryExecute takes the
 * shared lock without waiting and runs Execute only if it gets the lock. Execute builds the
 * condition text with ExecuteConditionsBuilder, creates the interface object from a fixed CLSID,
 * and calls Execute on it. It always tries to stop that object afterwards. Failures after the
 * argument checks are logged and rethrown as ICEExecuteException.
 */
using System;
using System.Threading;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Properties;
using LansaRio.Common.Util.Logging;
using LansaRio.Common.Util.Error;

using LsAgEx10p1;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive
{
    public class ICEFileExecutor
    {
        private static readonly string LOGGER_NAME = "ICEFileExecutorLogger";

        private static readonly string LOG = string.Empty;

        private static readonly Random RANDOM = new Random();

        private static ISSLog s_log = new SSLog(typeof(ICEFileExecutor));
        
        
        public static bool TryExecute(string fileName, RecalculationOption option)
        {
            // Monitor.TryEnter does not wait: if another thread holds the lock, it returns false
            // at once and nothing runs.
            if (Monitor.TryEnter(ExecutiveLockObject.Instance))
            {
                s_log.Debug("Enter lock");
                try
                {
                    Execute(fileName, option);
                }
                finally
                {
                    Monitor.Exit(ExecutiveLockObject.Instance);
                    s_log.Debug("Exit the lock");
                }
                // Reached only when Execute returns normally; any exception from Execute
                // propagates after the lock is released.
                return true;
            }
            return false;
        }

        /// <summary>
        /// Preform the workbook recalculation with the provided option.
        /// 
        /// <param name="fileName">The name of input ICE file path.</param>
        /// <param name="option">The recalculation option.</param>
        /// </summary>
        public static void Execute(string fileName, RecalculationOption option)
        {
            // These checks run outside the try, so their exceptions reach the caller unwrapped.
            ArgumentHelper.CheckNotNullOrEmpty("fileName", fileName);
            ArgumentHelper.CheckNotNull("option", option);

            LsExecInterface comObject = null;
            try
            {
                // A value in [0, 1), used both for the condition's process ID line and as the uid
                // argument of the call.
                double uid = RANDOM.NextDouble();
                ExecuteConditionsBuilder builder = new ExecuteConditionsBuilder(fileName, option, uid);
                s_log.Debug("Creating the COM object...");

                // The object is created before the condition is built, so a builder failure such
                // as NoSheetChosenException still leads to StopRunning in finally.
                comObject = (LsExecInterface)
                    Activator.CreateInstance(util.ComClass.GetTypeFromCLSID(new Guid("BC22D6A5-D62F-4DD2-9888-FDCDBA0EC0C6")));
                s_log.Debug("Building the executing task condition...");

                string condition = builder.BuildExecuteCondition();

                string visionUser = option.VisionUser;
                string str = string.Empty;
                s_log.Debug("executing the executive workbook...");
                comObject.Execute(ref condition, ref uid, ref visionUser, ref str);
            }
            catch (Exception e)
            {
                s_log.Error(e);
                // Every failure inside the try, including builder exceptions, is wrapped together
                // with the file name.
                throw new ICEExecuteException(fileName, e);
            }
            finally
            {
                if (comObject != null)
                {
                    try
                    {
                        s_log.Debug("Stoping the running COM object...");
                        // Errors from stopping are caught here so they cannot replace an exception
                        // already propagating from the try.
                        comObject.StopRunning();
                        s_log.Debug("The COM object is stopped.");
                    }
                    catch (Exception e)
                    {
                        s_log.Verbose(e);   // Ignore and print the information for debug only.
                    }
                }
            }
        }
    }
}
