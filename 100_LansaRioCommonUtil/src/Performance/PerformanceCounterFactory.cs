using System;
using System.Diagnostics;
using LansaRio.Common.Util.Error;
using LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.Performance
{
	/// <summary>
	/// Factory to create performance counters to be used by the framework and applications.
	/// </summary>
	public class PerformanceCounterFactory
	{
		/// <summary>
		/// Name of the performance counter category used by multi-tier.  Note: can't be LansaRio.Framework
		/// since it's too long - max is 80 chars and both categories ('category' and categoryHelp) share
		/// the same limit.
		/// </summary>
		public static readonly string FRAMEWORK_CATEGORY_NAME = "LansaRio Framework";
		/// <summary>
		/// Failures are logged and then replaced by a no-op counter, so a machine without the
		/// counters installed still runs.
		/// </summary>
		private static readonly ISSLog log = new SSLog(typeof(PerformanceCounterFactory));
		
		private PerformanceCounterFactory() {}
		
		/// <summary>
		/// Create a counter to be used for calculating the average time a call takes
		/// </summary>
		/// <param name="category">category to create the counter for (category must already exist)</param>
		/// <param name="counterName">name of the counter within this category - case insensitive</param>
		/// <param name="baseCounterName">the name of the base counter itself - the average time is calculated
		/// as the (sum of timings) / (base count)</param>
		/// <returns>The newly created counter, or <see cref="DummyPerformanceCounter.INSTANCE"/> if the counters don't exist</returns>
		public static IAverageTimingPerformanceCounter CreateAverageTimingCounter(string category,
		                                                                     string counterName,
		                                                                     string baseCounterName)
		{
			// Argument checks run outside the try, so bad names still throw to the caller instead
			// of yielding a dummy.
			EmptyStringArgumentException.Check("category", category);
			EmptyStringArgumentException.Check("counterName", counterName);
			EmptyStringArgumentException.Check("baseCounterName", baseCounterName);

			try
			{
				bool categoryExists = PerformanceCounterCategory.Exists(category);
				
				bool counterExists = false;
				bool baseCounterExists = false;
				if (categoryExists)
				{
					// CounterExists throws when the category is missing, so it is only called
					// after the category check.
					counterExists = PerformanceCounterCategory.CounterExists(counterName, category);
					baseCounterExists = PerformanceCounterCategory.CounterExists(baseCounterName, category);
				}
				
				// Both counters must exist, because the average is the timing sum divided by the
				// base count.
				if (categoryExists && counterExists && baseCounterExists)
				{
					if (log.IsDebugEnabled)
						log.Debug("Creating a performance counter for {0}.{1} with {0}.{2} as its base",
						          category, counterName, baseCounterName);
					return new TimingPerformanceCounter(category, counterName, baseCounterName);
				}
				else
				{
					if (log.IsWarnEnabled)
						log.Warn("Performance counter {0}.{1} or its base counter {0}.{2} does not exist.",
						         category, counterName, baseCounterName);
					// Here a new dummy is made instead of using INSTANCE. Callers should not
					// compare against INSTANCE to detect a missing counter.
					return new DummyPerformanceCounter();
				}
			}
			catch (Exception e)
			{
				log.Error("Error relating to performance counter creation", e);
				// Any exception while querying or opening counters, including access errors, falls
				// back to the shared no-op instance.
				return DummyPerformanceCounter.INSTANCE;
			}
		}

		/// <summary>
		/// Convenience methods for creating a performance counter within the framework category
		/// </summary>
		/// <param name="counterName">name of the counter within the framework category`</param>
		/// <param name="baseCounterName">name of the base counter within the framework category</param>
		/// <returns>the newly created counter, or <see cref="DummyPerformanceCounter.INSTANCE"/> if it can't be created</returns>
		public static IAverageTimingPerformanceCounter CreateAverageTimingCounter(string counterName,
		                                                                     string baseCounterName)
		{
			return CreateAverageTimingCounter(FRAMEWORK_CATEGORY_NAME, counterName, baseCounterName);
		}

		/// <summary>
		/// Create a counter to be used for incrementing - this is useful for maintaining statistics, such as
		/// the number of exceptions thrown in the system.
		/// </summary>
		/// <param name="category">the category for this counter, must already exist</param>
		/// <param name="counterName">the name of the counter itself</param>
		/// <returns>the newly created counter</returns>
		public static IIncrementingPerformanceCounter CreateIncrementalCounter(string category,
		                                                                       string counterName)
		{
			EmptyStringArgumentException.Check("category", category);
			EmptyStringArgumentException.Check("counterName", counterName);

			try
			{
				bool categoryExists = PerformanceCounterCategory.Exists(category);
				
				bool counterExists = false;
				if (categoryExists)
				{
					counterExists = PerformanceCounterCategory.CounterExists(counterName, category);
				}
				
				// The category and the counter must both exist. Otherwise a no-op counter is
				// returned, as in the timing case.
				if (categoryExists && counterExists)
				{
					if (log.IsDebugEnabled)
						log.Debug("Creating a performance counter for {0}.{1}", category, counterName);
					return new IncrementingPerformanceCounter(category, counterName);
				}
				else
				{
					if (log.IsWarnEnabled)
						log.Warn("Performance counter {0}.{1} does not exist.", category, counterName);
					return new DummyPerformanceCounter();
				}
			}
			catch (Exception e)
			{
				log.Error("Error relating to performance counter creation", e);
				return DummyPerformanceCounter.INSTANCE;
			}
		}

		/// <summary>
		/// Create an incremental counter within the framework category
		/// </summary>
		/// <param name="counterName">counter name to create</param>
		/// <returns>the newly created counter</returns>
		public static IIncrementingPerformanceCounter CreateIncrementalCounter(string counterName)
		{
			return CreateIncrementalCounter(FRAMEWORK_CATEGORY_NAME, counterName);
		}
	}

	/// <summary>
	/// No-op counter implementation if performance monitoring has not been configured or the counters don't exist.
	/// This implementation is thread-safe as long as the underlying performance counter API is also thread-safe.
	/// </summary>
	internal class DummyPerformanceCounter : IIncrementingPerformanceCounter, IAverageTimingPerformanceCounter
	{
		/// <summary>
		/// Singleton instance of this counter
		/// </summary>
		public static DummyPerformanceCounter INSTANCE = new DummyPerformanceCounter();
		
		/// <summary>
		/// Both operations do nothing and keep no state, so one instance can be shared by any
		/// number of callers.
		/// </summary>
		public void Increment() {}

		public void AddTiming(long ticks) {}

	} 
}
