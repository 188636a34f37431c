using System;
using System.Runtime.InteropServices;
using AlnoLix.LogAPI;

namespace AlnoLix.Tools.Log
{
    /// <summary>
    /// Times from construction to Dispose and logs the duration at the configured level. Use it in
    /// a using block, because only an explicit Dispose writes the entry.
    /// </summary>
    public class LogTiming : IDisposable
    {
        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern int QueryPerformanceCounter(ref Int64 x);
        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern int QueryPerformanceFrequency(ref Int64 x);

        private bool m_bHighSecurity = true;

        internal LogTiming()
        {
            m_StartTime = 0;
            m_StopTime = 0;
            // A frequency of 0 means no performance counter is available. The code then falls back
            // to DateTime ticks.
            try
            {
                if (QueryPerformanceFrequency(ref m_Freq) == 0)
                {
                    m_bHighSecurity = false;
                }
            }
            catch (Exception)
            {
                // No kernel32 (Mono on Linux): DateTime ticks as well.
                m_bHighSecurity = false;
            }

            Start();
        }

        private void Start()
        {
            if (m_bHighSecurity)
            {
                QueryPerformanceCounter(ref m_StartTime);
                return;
            }

            m_StartTime = System.DateTime.Now.Ticks;
        }

        private void Stop()
        {
            if (m_bHighSecurity)
            {
                QueryPerformanceCounter(ref m_StopTime);
                return;
            }

            m_StopTime = System.DateTime.Now.Ticks;
        }

        private double Duration
        {
            get
            {
                // duration in seconds
                if (m_bHighSecurity)
                {
                    return ((double)(m_StopTime - m_StartTime) / (double)m_Freq);
                }
                // DateTime ticks are 100 ns, so 10,000,000 ticks make one second. Example:
                // 25,000,000 ticks give 2.5 s.
                return ((double)(m_StopTime - m_StartTime) /10000000);
            }
        }

        /// <summary>
        /// Text must be set before Dispose. If it is null, asText.Length throws. The duration is
        /// prefixed to the first line.
        /// </summary>
        private void Close()
        {
            this.Stop();
            string sDuration = string.Format("duration {0} sec, ", this.Duration.ToString());
            string[] asText = this.m_Text;
            if (asText.Length > 0)
            {
                asText[0] = sDuration + asText[0];
            }
            else
            {
                asText = new string[1];
                asText[0] = sDuration;
            }

            switch (m_LogLevelType)
            {
                // Only the warning call gets no ID. Any other level is not logged at all.
                case LogLevelType.LogLevelWarning:
                    LOG.WriteWarning(asText);
                    break;
                case LogLevelType.LogLevelInfo:
                    LOG.WriteInfo(m_ID, asText);
                    break;
                case LogLevelType.LogLevelDebug:
                    LOG.WriteDebug(m_ID, asText);
                    break;
            }
        }

        internal int ID
        {
            set { m_ID = value; }
        }

        internal LogLevelType LogLevelType
        {
            set { m_LogLevelType = value; }
        }

        internal string[] Text
        {
            set { m_Text = value; }
        }

        private Int64 m_StartTime;
        private Int64 m_StopTime;
        private Int64 m_Freq;
        private Int32 m_ID;
        private string[] m_Text;
        private LogLevelType m_LogLevelType;

        //Dispose
        private bool disposed = false;

        #region IDisposable Members

        // Implement IDisposable.
        // Do not make this method virtual.
        // A derived class should not be allowed
        // to override this method.
        public void Dispose()
        {
            Dispose(true);
            // This object will be cleaned up by the Dispose method.
            // Therefore, you should call GC.SupressFinalize to
            // take this object off the finalization queue 
            // and prevent finalization code for this object
            // from executing a second time.
            GC.SuppressFinalize(this);
        }

        // If disposing equals true, the method has been called directly
        // or indirectly by a user's code and the timing is written to the log.
        private void Dispose(bool disposing)
        {
            // Check to see if Dispose has already been called.
            if (!this.disposed)
            {
                // Only an explicit Dispose logs. A finalizer would not run Close, and none is
                // declared.
                if (disposing)
                {
                    this.Close();
                }

                // Note disposing has been done.
                disposed = true;

            }
        }

        #endregion
    }
}
