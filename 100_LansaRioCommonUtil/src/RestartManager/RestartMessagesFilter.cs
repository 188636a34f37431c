using System;
using System.Runtime.InteropServices;
using NLog = LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.RestartManager
{
    /// <summary>
    /// A message filter, which can filter restart manager message
    ///
    /// Supported messages:
    /// WM_CLOSE
    /// WM_QUERYENDSESSION
    /// WM_ENDSESSION
    /// </summary>
    [CLSCompliant(false)]
    public class RestartMessagesFilter : System.Windows.Forms.IMessageFilter
    {
        /// <summary>
        /// One logger is shared by all filter instances.
        /// </summary>
        private static readonly NLog.ISSLog log = new NLog.SSLog(typeof(RestartMessagesFilter));

        /// <summary>
        /// restartFlags flags used with /// <see cref="RegisterApplicationRestart"/>
        /// </summary>
        [Flags]
        public enum RestartFlags: int
        {
            /// <summary>
            /// RESTART_NONE
            /// </summary>
            NONE                   = 0,
            /// <summary>
            /// RESTART_CYCLICAL
            /// </summary>
            RESTART_CYCLICAL       = 1,
            /// <summary>
            /// RESTART_NOTIFY_SOLUTION
            /// </summary>
            RESTART_NOTIFY_SOLUTION= 2,
            /// <summary>
            /// RESTART_NOTIFY_FAULT
            /// </summary>
            RESTART_NOTIFY_FAULT   = 4,
            /// <summary>
            /// RESTART_NO_CRASH
            /// </summary>
            RESTART_NO_CRASH       = 8,
            /// <summary>
            /// RESTART_NO_HANG
            /// </summary>
            RESTART_NO_HANG        = 16,
            /// <summary>
            /// RESTART_NO_PATCH
            /// </summary>
            RESTART_NO_PATCH       = 32,
            /// <summary>
            /// RESTART_NO_REBOOT
            /// </summary>
            RESTART_NO_REBOOT      = 64
        }

        /// <summary>
        /// Perform cleanup and terminate the process.
        /// </summary>
        public const int ENDSESSION_CLOSEAPP = 1;

        /// <summary>
        /// Registers an application or a service to restart if it is manually closed or closed by an update. It will also
        /// restart if the system crashes or if the application hangs. Restart is not supported for some system-critical processes, such as Csrss, Services, Winlogon, Wininit, Smss, and Lsass.
        /// </summary>
        /// <param name="pwsCommandLine">instructs RM how to relaunch the app after restart</param>
        /// <param name="dwFlags">can be a combination of RM_RESTART_FLAGS</param>
        /// <returns>S_OK, E_FAIL or E_INVALIDARG</returns>
        [DllImport("kernel32.dll", CharSet = CharSet.Auto)]
        public static extern uint RegisterApplicationRestart(
            [MarshalAs(UnmanagedType.LPWStr)] string pwsCommandLine,
            int dwFlags);

        /// <summary>
        /// Override this method to change default message handling.
        /// Message filter registration: EventSinkHelperWindow.MessageFilter += filter.PreFilterMessage
        /// </summary>
        /// <param name="m"></param>
        /// <returns>true if the message has been handled, false otherwise.</returns>
        public bool PreFilterMessage(ref System.Windows.Forms.Message m)
        {
            // Returning true swallows the message, so the window never sees these three messages.
            switch(m.Msg)
            {
                // WM_CLOSE and WM_ENDSESSION both run cleanup only. The process is not ended here.
                case 0x0010/*WindowsMessages.CLOSE*/:
                // WM_ENDSESSION is treated the same whether the session is really ending or not,
                // because wParam is not inspected.
                case 0x0016/*WindowsMessages.ENDSESSION*/:
                    CleanUp();
                    return true;

                // Result 1 allows the session to end and 0 vetoes it. A restart is registered
                // either way.
                case 0x0011/*WindowsMessages.QUERYENDSESSION*/:
                    // we should perform query hook to check if the user wants to exit.
                    // if not we should return 0: this.Result = 0;
                    m.Result = (IsReadyToExit()) ? (IntPtr)1 : (IntPtr)0;

                    // regiter restart, note that hwnd is null so the system cannot restart the main modal process..
                    this.RegisterApplicationRestart();

                    // This is logged after registration, so a failed registration is not visible
                    // here.
                    log.Debug("recevied message WM_QUERYENDSESSION");
                    // Returning true means the filter's Result is what the system sees.
                    return true;
            }

            // All other messages continue to normal dispatch.
            return false;
        }

        /// <summary>
        /// Overridable method is called on WM_QUERYENDSESSION so that the app can, for example, inspect its data in memory and force user to save it.
        /// For example, if the app has dialogs opened with unsaved changes, we can abort exit (so the OS can possibly restart the app).
        /// </summary>
        /// <returns>true if the query hook allows to quit, false otherwise</returns>
        protected virtual bool IsReadyToExit()
        {
            // The default never vetoes a shutdown.
            return true;
        }

        /// <summary>
        /// Overridable method is called on WM_CLOSE and WM_ENDSESSION messages. It performs final cleanups (saving data and resources and action needed).
        /// </summary>
        protected virtual void CleanUp()
        {
        }

        /// <summary>
        /// Registers the app to restart in certain conditions
        /// </summary>
        protected virtual void RegisterApplicationRestart()
        {
            // maybe you want to provide a run with parameter parameters, based on how it was started 
            RegisterApplicationRestart(null, (int)RestartFlags.NONE);
        }
    }
}
