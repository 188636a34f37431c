using System;
using System.Diagnostics;

namespace LansaRio.Common.Util.Performance
{
	/// <summary>
	/// A counter that counts events one by one.
	/// </summary>
	public interface IIncrementingPerformanceCounter
	{
		void Increment();
	}

	/// <summary>
	/// An average-timer counter: each timing (in performance-counter ticks) adds to the sum and
	/// one to the base count.
	/// </summary>
	public interface IAverageTimingPerformanceCounter
	{
		void AddTiming(long ticks);
	}

	/// <summary>
	/// Holds the writable Windows performance counter of one category and name.
	/// </summary>
	internal abstract class AbstractPerformanceCounter : IDisposable
	{
		protected PerformanceCounter _counter;

		protected AbstractPerformanceCounter(string category, string counterName)
		{
			_counter = new PerformanceCounter(category, counterName, false);
		}

		public virtual void Dispose()
		{
			_counter.Close();
		}
	}
}
