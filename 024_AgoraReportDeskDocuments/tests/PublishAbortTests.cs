/*
 * Checks that an abort stays with the publish it was raised in. AbortNotingHandler records its
 * Aborted flag once per publish, after reporting progress at 50. The test's progress handler
 * aborts only on the first event, so the recorded flags must read true, false, false across a
 * PublishNode, a PublishNodeOnThisThread and, after an AbortPublish made between runs, another
 * PublishNode.
 */
using System.Collections.Generic;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents.Publishing;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	// A handler whose publish reports one step and notes whether it was aborted.
	public class AbortNotingHandler : ReportDeskBaseDocument
	{
		public List<bool> AbortedRuns = new List<bool>();
		public AbortNotingHandler() : base(150001, ".abt") { }
		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user) { return true; }
		protected override void InternalPublishNode(ReportDeskNode node, ReportDeskPublishingOptions options, ReportDeskUser user, bool isFromAutomation)
		{
			SetProgress("Step", 50);
			AbortedRuns.Add(Aborted);
		}
	}

	/// <summary>
	/// An aborted publish does not abort the next one on the same handler.
	/// </summary>
	[TestFixture]
	public class PublishAbortTests
	{
		[Test]
		public void AfterAnAbortedPublish_TheNextPublishRuns()
		{
			AbortNotingHandler handler = new AbortNotingHandler();
			ReportDeskNode node = new ReportDeskNode(150001, 0, 1, 0);
			bool first = true;
			handler.PublishingEventChanged += delegate(int percent, string message, ref bool abort, int nodeID)
			{
				if (first) { abort = true; handler.AbortPublish(); }
				first = false;
			};

			handler.PublishNode(node, null, null, true);
			handler.PublishNodeOnThisThread(node, null, null, false);
			// An AbortPublish with no publish running must not carry into the next run; the third
			// recorded flag is still expected to be false.
			handler.AbortPublish();
			handler.PublishNode(node, null, null, true);

			Assert.AreEqual(new[] { true, false, false }, handler.AbortedRuns.ToArray());
		}
	}
}
