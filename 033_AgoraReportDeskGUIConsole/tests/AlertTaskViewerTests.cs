/*
 * Runs an alert server over an in-memory task store that holds one task bound to a new node, with
 * a single run at 14:30. The test opens the console, selects the node, clicks AlertViewTasks, and
 * checks that the viewer's first row ends with " 14:30", meaning the time is shown in 24-hour
 * form.
 */
using System;
using System.Data;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using NUnit.Framework;

namespace Agora.ReportDesk.GUI.Console.Tests
{
	/// <summary>The alert task viewer's list of a node's task runs.</summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class AlertTaskViewerTests : ConsoleFixture
	{
		[Test]
		public void ViewTasks_ShowsAnAfternoonRunInTwentyFourHourTime()
		{
			Agora.AlertServer.TaskStore store = new Agora.AlertServer.TaskStore(null);
			Agora.AlertServer.AlertServer server = new Agora.AlertServer.AlertServer(store);
			WithAlertServer(server, () =>
			{
				// The random suffix keeps the title unique, so Child finds this node and no other.
				string title = "Board Minutes " + Guid.NewGuid().ToString("N").Substring(0, 6);
				ReportDeskNode pack = new ReportDeskNode(Agora.ReportDesk.Documents.Word.WordDocumentHandler.CATEGORY, 0, 0, 0);
				pack.Title = title;
				ReportDeskData.AddNode(pack, Anna);
				// a task of the Word handler (server 0) for this node, with one run at 14:30
				DataRow task = store.Tasks.NewRow();
				task["TaskID"] = 1;
				task["ServerID"] = 0;
				task["DepTaskID"] = 1;
				task["Description"] = title;
				task["CreatedBy"] = "ANNA";
				// The condition binds the task to the node through pack.NodeID, which is read only
				// after AddNode has stored the node.
				task["Conditions"] = "Word Report Desk Node:8=" + pack.NodeID + "\r\n";
				store.Tasks.Rows.Add(task);
				DataRow run = store.Events.NewRow();
				run["TaskID"] = 1;
				run["T"] = new DateTime(2026, 3, 10, 14, 30, 0);
				run["Status"] = (short)0;
				run["StatusMessage"] = "";
				run["UID"] = 1.0;
				run["Reserved"] = "";
				store.Events.Rows.Add(run);
				LoadConsole();
				Select(Child(Console.RootTreeNode, title));

				string listed = null;
				// The handler is registered before the click that opens the viewer. It reads the
				// first row and closes the form so the click can return.
				Answer("frmAlertTaskViewer", f =>
				{
					ListView events = Find<ListView>(f, "lvEvents");
					if (events.Items.Count > 0)
						listed = events.Items[0].Text;
					f.Close();
				});
				Click("AlertViewTasks");

				// Checking for "14:30" rather than "2:30" shows that the afternoon hour is not
				// converted to 12-hour form.
				StringAssert.EndsWith(" 14:30", listed);
				AssertAllAnswered();
			});
		}
	}
}
