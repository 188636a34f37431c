/*
 * Holds the single private instance that TryExecute locks on, so overlapping TryExecute calls in
 * one process cannot both run.
 */
namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive
{
    class ExecutiveLockObject
    {
        private ExecutiveLockObject()
        {
        }

        private static ExecutiveLockObject s_lockObject = new ExecutiveLockObject();

        internal static ExecutiveLockObject Instance
        {
            get { return s_lockObject; }
        }
    }
}
