/*
 * Checks that StopWatch measures a ten-second sleep and can be used in a using block.
 */
using NUnit.Framework;
using System.Threading;
using System;

namespace LansaRio.Common.Util
{
    [TestFixture]
    public class StopWatch_Test
    {
        [SetUp]
        public void SetUp()
        {
        }

        [TearDown]
        public void TearDown()
        {
        }

        [Test]
        public void Simple()
        {
            var t = new StopWatch();
            t.Start();
            Thread.Sleep(new TimeSpan(0, 0, 10));
            t.Stop();
            // Only a lower bound of 9 seconds is asserted, leaving slack for timer resolution.
            Assert.IsTrue(t.ElapsedSeconds >= 9);
        }

        [Test]
        public void Dispose()
        {
            using (var t = new StopWatch(true, "time {0}"))
            {
                Thread.Sleep(new TimeSpan(0, 0, 10));
            }
        }
    }
}
