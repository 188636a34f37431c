using System;
using NLog = LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util
{
    /// <summary>
    /// Central class for investigating performance
    /// </summary>
    /// <example>
    /// <code>
    /// StopWatch sw = new StopWatch();
    /// DoSomething();
    /// sw.Stop();
    /// Trace.WriteLine("We took " + sw.ElapsedSeconds + " seconds to do that");
    /// </code>
    /// or
    ///
    /// <code>
    /// using (new StopWatch(true, "We took {0} seconds to do that"))
    /// {
    ///    DoSomething();
    /// }
    /// </code>
    /// </example>
    public sealed class StopWatch : IDisposable
    {
        /// <summary>
        /// DateTime.Now gives wall-clock time, so clock adjustments during a measurement distort
        /// the elapsed value.
        /// </summary>
        private DateTime _startTime;
        private bool _writeToConsole;
        private NLog.ISSLog _log;
        private string _message;
        private bool _infoLevel;
        /// <summary>
        /// Zero until Stop runs, so ElapsedSeconds reads 0 before that.
        /// </summary>
        private TimeSpan _duration;

        /// <summary>
        /// Construct a StopWatch object as above, and automatically display the results to the nominated log
        /// e.g.
        /// 
        /// <code>
        /// using (new StopWatch(log, "Log a performance-related message to the log at debug level"))
        /// {
        ///   DoSomething();
        /// }
        /// </code>
        /// </summary>
        /// <param name="log">The log to write to</param>
        /// <param name="message">The message to write - <see cref="StopWatch"/>.</param>
        public StopWatch(NLog.ISSLog log, string message) : this(log, message, false)
        {
        }

        /// <summary>
        /// Construct a StopWatch object as above, and automatically display the results to the nominated log
        /// e.g.
        /// 
        /// <code>
        /// using (new StopWatch(log, "Log a performance-related message to the log at debug level", false))
        /// {
        ///   DoSomething();
        /// }
        /// </code>
        /// </summary>
        /// <param name="log">The log to write to</param>
        /// <param name="infoLevel">true to write to the log at level info, false otherwise</param>
        /// <param name="message">The message to write - <see cref="StopWatch"/>.</param>
        public StopWatch(NLog.ISSLog log, string message, bool infoLevel) : this(false, message)
        {
            // Logging happens in addition to the console flag, which this overload sets to false.
            _log = log;
            _infoLevel = infoLevel;
        }

        /// <summary>
        /// Construct a StopWatch object as above, and automatically display the results to the console
        /// e.g.
        /// 
        /// <code>
        /// using (new StopWatch(true, "We took {0} seconds to do that"))
        /// {
        ///   DoSomething();
        /// }
        /// </code>
        /// </summary>
        /// <param name="writeToConsole">true to write the results out to the console</param>
        /// <param name="message">The interpolated message to write</param>
        public StopWatch(bool writeToConsole, string message) : this()
        {
            // The message is a composite format string with {0} receiving the elapsed seconds,
            // e.g. "took {0}s" gives "took 1.5s".
            _writeToConsole = writeToConsole;
            _message = message;
        }

        ///<summary>
        /// Create a new StopWatch instance and start it automatically
        ///</summary>
        public StopWatch()
        {
            // Every constructor chains here, so timing starts at construction.
            Start();
        }

        ///<summary>
        /// Get the elapsed time in seconds
        ///</summary>
        public double ElapsedSeconds
        {
            get
            {
                // Reports the last Stop, not the live elapsed time.
                return _duration.TotalSeconds;
            }
        }

        /// <summary>
        /// Start the stop watch
        /// </summary>
        public void Start()
        {
            _startTime = DateTime.Now;
        }

        /// <summary>
        /// Stop the stop watch
        /// </summary>
        public void Stop()
        {
            // Each call measures from the last Start, so calling Stop again extends the duration.
            _duration = DateTime.Now- _startTime;
        }

        /// <summary>
        /// Dispose of the stop watch
        /// </summary>
        public void Dispose()
        {
            // autoStop is always true, so Dispose always restamps the duration.
            bool autoStop = true;

            if (autoStop)
            {
                this.Stop();
            }

            if (_writeToConsole)
            {
                // A null message with the console flag set makes Console.WriteLine throw.
                Console.WriteLine(_message, _duration.TotalSeconds);
            }

            if (_log != null)
            {
                if (_infoLevel)
                {
                    // The elapsed seconds are passed as a format argument to the logger.
                    _log.Info(_message, _duration.TotalSeconds);                    
                }
                else
                {
                    _log.Debug(_message, _duration.TotalSeconds);                    
                }
            }

        }
    }
}
