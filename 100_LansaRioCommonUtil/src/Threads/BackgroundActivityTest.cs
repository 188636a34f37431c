/*
 * Tests BackgroundActivity on a BackgroundActivityQueue. Each test enqueues activities whose
 * delegates append digits to a shared Testee, starts the queue, waits with Complete and checks the
 * appended order. The finally block stops the queue even when an assertion fails.
 */
using NUnit.Framework;

namespace LansaRio.Common.Util.Threads
{
	/// <summary>
	/// Tests for BackgroundActivity.
	/// </summary>
	[TestFixture]
	public class BackgroundActivity_Test
	{
		[Test]
		public void TestSingleActivity()
		{
			var q = new BackgroundActivityQueue();

			try
			{
				var rat = new Testee();
				BackgroundActivity a1 = rat.A1;

				Assert.AreEqual("", rat.Summary);
				a1.Enqueue(q, ActivityPriority.Default);
				// Enqueueing alone runs nothing; work starts only after q.Start.
				Assert.AreEqual("", rat.Summary);
				q.Start();
				a1.Complete(1000);
				Assert.AreEqual("1", rat.Summary);
			}
			finally
			{
				q.Stop();
			}
		}

		[Test]
		public void TestTwo()
		{
			var q = new BackgroundActivityQueue();

			try
			{
				var rat = new Testee();
				BackgroundActivity a1 = rat.A1;
				BackgroundActivity a2 = rat.A2;

				Assert.AreEqual("", rat.Summary);
				a1.Enqueue(q, ActivityPriority.Default);
				a2.Enqueue(q, ActivityPriority.Default);
				Assert.AreEqual("", rat.Summary);
				q.Start();
				a1.Complete(100000);
				a2.Complete(100000);
				Assert.AreEqual("12", rat.Summary);
			}
			finally
			{
				q.Stop();
			}
		}

		[Test]
		public void TestTwoReversed()
		{
			var q = new BackgroundActivityQueue();

			try
			{
				var rat = new Testee();
				BackgroundActivity a1 = rat.A1;
				BackgroundActivity a2 = rat.A2;

				a1.Enqueue(q, ActivityPriority.Default);
				a2.Enqueue(q, ActivityPriority.Default);
				q.Start();
				// Waiting on a2 first still yields "12", so the test expects equal-priority
				// activities to run in enqueue order whichever one the foreground waits on.
				a2.Complete(1000);
				a1.Complete(1000);
				Assert.AreEqual("12", rat.Summary);
			}
			finally
			{
				q.Stop();
			}
		}

		[Test]
		public void TestStaggered()
		{
			var q = new BackgroundActivityQueue();

			try
			{
				var rat = new Testee();
				BackgroundActivity a1 = rat.A1;
				BackgroundActivity a2 = rat.A2;

				a1.Enqueue(q, ActivityPriority.Default);
				q.Start();
				a1.Complete(1000);
				Assert.AreEqual("1", rat.Summary);
				// Enqueued after the queue has started, a2 is still expected to be picked up and
				// run.
				a2.Enqueue(q, ActivityPriority.Default);
				a2.Complete(1000);
				Assert.AreEqual("12", rat.Summary);
			}
			finally
			{
				q.Stop();
			}
		}
	}

	class Testee
	{
		public string _summary = string.Empty;

		public void StepOne()
		{
			Append("1");
		}

		/// <summary>
		/// Each read of A1 or A2 builds a new activity, so the tests store the result once in a
		/// local before enqueueing and waiting on it.
		/// </summary>
		public BackgroundActivity A1
		{
			get { return new BackgroundActivity(delegate { StepOne(); }); }
		}

		public void StepTwo()
		{
			Append("2");
		}

		public BackgroundActivity A2
		{
			get { return new BackgroundActivity(delegate { StepTwo(); }); }
		}

		void Append(string s)
		{
			lock (_summary)
			{
				_summary += s;
			}
		}

		public string Summary
		{
			get
			{
				lock (_summary)
				{
					return _summary;
				}
			}
		}
	}
}
