namespace LansaRio.Common.Util.Performance {
    /// <summary>
    /// Performance counter that increments a count.
    /// </summary>
    internal class IncrementingPerformanceCounter : AbstractPerformanceCounter, IIncrementingPerformanceCounter {
        /// <summary>
        /// Constructor to load the category and counter name.
        /// </summary>
        /// <param name="category">The category.</param>
        /// <param name="counterName">The name of the counter.</param>
        public IncrementingPerformanceCounter(string category, string counterName)
            : base(category, counterName) {
        }

        /// <summary>
        /// Increments the counter.
        /// </summary>
        public void Increment() {
            // Each call raises the named count by exactly one, so callers should call it once per
            // event they want counted.
            _counter.Increment();
        }
    }
}
