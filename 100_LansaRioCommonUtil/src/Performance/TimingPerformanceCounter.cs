/*
 * Wraps a pair of Windows performance counters. Each AddTiming adds the elapsed ticks to the main
 * counter and one sample to a base counter.
 */
namespace LansaRio.Common.Util.Performance {
	using System;
	using System.Diagnostics;

	/// <summary>
	/// Performance counter that records timings against a base counter.
	/// </summary>
	class TimingPerformanceCounter : AbstractPerformanceCounter, IAverageTimingPerformanceCounter {
		private PerformanceCounter _baseCounter;

		public TimingPerformanceCounter(string category, string counterName, string baseCounterName)
			: base(category, counterName) {
			this._baseCounter = new PerformanceCounter(category, baseCounterName, false);
		}

		~TimingPerformanceCounter() {
			_baseCounter.Close();
		}

		/// <summary>
		/// Closes the base counter after the base class cleanup, then suppresses the finalizer so
		/// the base counter is not closed a second time.
		/// </summary>
		public override void Dispose() {
			base.Dispose();
			_baseCounter.Close();
			GC.SuppressFinalize(this);
		}
        
		#region IAverageTimingPerformanceCounter メンバ

		public void AddTiming(long ticks) {
			this._counter.IncrementBy(ticks);
			this._baseCounter.Increment();
		}

		#endregion

	}
}
