using System;
using System.Runtime.InteropServices;
using EX = LansaRio.Common.Util.Error;

namespace LansaRio.Common.Util.Performance
{
	/// <summary>
	/// Summary description for AverageTimingPerformanceCounterHelper.
	/// </summary>
	public class AverageTimingPerformanceCounterHelper : IDisposable 
	{
        /// <summary>
        /// Call some external API to get the precise 'clock' ticks..
        /// </summary>
        /// <param name="ticks"></param>
        [DllImport("Kernel32.dll")]
        public static extern void QueryPerformanceCounter(ref long ticks);

        // kernel32 is Windows-only: elsewhere the same high-resolution ticks come from Stopwatch.
        private static void ReadTicks(ref long ticks)
        {
            if (Environment.OSVersion.Platform == PlatformID.Win32NT)
                QueryPerformanceCounter(ref ticks);
            else
                ticks = System.Diagnostics.Stopwatch.GetTimestamp();
        }

        // start time..
        private long _startTicks = 0;
        /// <summary>
        /// The constructor guarantees this is non-null.
        /// </summary>
        private IAverageTimingPerformanceCounter _counter = null;

        // constructor requires a IAverageTimingPerformanceCounter
		public AverageTimingPerformanceCounterHelper(IAverageTimingPerformanceCounter counter)
		{
            // Fails before the clock starts if counter is null.
            EX.NullArgumentException.Check("counter", counter);
            _counter = counter;

            // set the clock..
            ReadTicks(ref _startTicks);
		}

        /// <summary>
        /// Will stop the clock and log the duration..
        /// </summary>
        public void Dispose()
        {
            // measure the stop..
            long stopTicks = 0;
            // Raw performance-counter ticks are used, not milliseconds. The counter must interpret
            // them using the counter frequency.
            ReadTicks(ref stopTicks);

            // add it to the counter..
            _counter.AddTiming(stopTicks - _startTicks);
        }
	}
}
