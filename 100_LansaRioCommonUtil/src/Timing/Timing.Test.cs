/*
 * Starts two named timings and stops them in reverse order. With no assertions, the test passes as
 * long as none of the Timing calls throws.
 */
using NUnit.Framework;

namespace LansaRio.Common.Util.Timing
{
    /// <summary>
    /// Summary description for Timing_Test.
    /// </summary>
    [TestFixture]
    public class Timing_Test
    {
        [Test]
        public void TestTiming()
        {
            bool foo = Timing.IsEnabled();
            Timing.StartTiming("Hello");
            Timing.StartTiming("fjslkjflskjfslfjslkfjslkfjslfjslfjslkfjslkfjslkf.fsfdsfsdf");
            Timing.StopTiming("fjslkjflskjfslfjslkfjslkfjslfjslfjslkfjslkfjslkf.fsfdsfsdf");
            Timing.StopTiming("Hello");
        }
    }
}
