/*
 * Tests the Report Desk in the console from end to end. Each test seeds the repository, loads the
 * console from its setup file through ConsoleFixture.LoadConsole and drives the tree and menu
 * commands. Every dialog is answered by a handler queued before the click that brings it up.
 * Results are checked in both the stored nodes and the console's tree. The Shown log is passed as
 * the assertion message, so a failure lists the windows that came up. The tests in a fixture share
 * one database, so several give their folders a unique title from a Guid fragment. The alert tests
 * run against a local alert server started by WithAlertServer.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.GUI.Console.MenuCommandHandlers;
using NUnit.Framework;

namespace Agora.ReportDesk.GUI.Console.Tests
{
	/// <summary>The Report Desk in the Vision Console: its tree and its menu commands.</summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class ReportDeskConsoleTests : ConsoleFixture
	{
		[Test]
		public void Console_LoadsTheApplicationAndShowsTheRepository()
		{
			// Two levels are seeded so that the loading of the second one on expansion can be
			// checked.
			ReportDeskNode sales = AddFolder(0, "Sales");
			AddFolder(sales.NodeID, "Monthly");

			LoadConsole();

			// The application item holds one child, the repository's root node.
			Assert.AreEqual(1, AppItem.ChildCount());
			ReportDeskTreeNode root = Console.RootTreeNode;
			Assert.AreSame(root, AppItem.ChildGet(0));
			ReportDeskTreeNode salesNode = Child(root, "Sales");
			// Before it is expanded, a folder holds only a "Loading..." placeholder; Expand
			// replaces it with the stored children.
			CollectionAssert.AreEqual(new[] { "Loading..." }, Titles(salesNode));
			bool refresh = false;
			salesNode.Expand(ref refresh, new string[0]);
			CollectionAssert.AreEqual(new[] { "Monthly" }, Titles(salesNode));
			// Loading the console must have registered at least one document handler.
			Assert.IsTrue(ReportDeskDocuments.RegisteredDocumentCount > 0, "no document handler loaded");
		}

		[Test]
		public void NewFolder_RenameAndDelete_ThroughTheMenus()
		{
			LoadConsole();
			Select(Console.RootTreeNode);

			// The input box is shown modally inside the click; the fixture's timer fills it in
			// from this queued answer.
			AnswerInput("Budgets");
			Click(ReportDeskCommandNewFolder.CommandID);

			CollectionAssert.Contains(StoredTitles(0), "Budgets");
			ReportDeskTreeNode budgets = Child(Console.RootTreeNode, "Budgets");

			Select(budgets);
			AnswerInput("Budgets 2027");
			Click(ReportDeskCommandRename.CommandID);

			CollectionAssert.Contains(StoredTitles(0), "Budgets 2027");
			CollectionAssert.DoesNotContain(StoredTitles(0), "Budgets");
			Child(Console.RootTreeNode, "Budgets 2027");

			// The folder is found again by its node ID through FindTreeNode.
			Select(Console.FindTreeNode(budgets.NodeID));
			// Delete asks for confirmation first, and "Yes" lets it go ahead.
			AnswerMessage("Yes");
			Click(ReportDeskCommandDelete.CommandID);

			CollectionAssert.DoesNotContain(StoredTitles(0), "Budgets 2027");
			// Both the database and the tree are checked, so the tree node must be removed too.
			CollectionAssert.DoesNotContain(Titles(Console.RootTreeNode), "Budgets 2027");
			AssertAllAnswered();
		}

		[Test]
		public void InsertFolder_AddsItsFilesThroughTheirHandler()
		{
			// A "Minutes" folder under a unique temp directory; the import creates a repository
			// folder with that name, as the Child lookup below expects.
			string folder = Path.Combine(Path.GetTempPath(), "rd-console-" + Guid.NewGuid().ToString("N"), "Minutes");
			Directory.CreateDirectory(folder);
			File.WriteAllText(Path.Combine(folder, "notes.txt"), "agenda");
			LoadConsole();
			Select(Console.RootTreeNode);

			Answer("frmImportFolder", f =>
			{
				Find<TextBox>(f, "txtFolder").Text = folder;
				Find<Button>(f, "cmdOK").PerformClick();
			});
			Click(ReportDeskCommandImportFolder.CommandID);

			ReportDeskTreeNode minutes = Child(Console.RootTreeNode, "Minutes");
			bool refresh = false;
			minutes.Expand(ref refresh, new string[0]);
			ReportDeskTreeNode notes = Child(minutes, "notes.txt");
			ReportDeskNode stored = ReportDeskData.GetNode(notes.NodeID, notes.Category, Anna, ReportDeskSecurity.SecurityModes.Read);
			// The handlers are compared by type: the imported file must be stored under the .txt
			// handler's category.
			Assert.AreEqual(ReportDeskDocuments.getDocument(".txt").GetType(), ReportDeskDocuments.getDocument(notes.Category).GetType());
			// Reading the content back as UTF-8 shows that the file's bytes were stored, not only
			// its title.
			Assert.AreEqual("agenda", System.Text.Encoding.UTF8.GetString(ReportDeskDocuments.getDocument(notes.Category).GetLaunchableFile(stored, Anna)));
			// The unique parent directory is removed, not only "Minutes".
			Directory.Delete(Path.GetDirectoryName(folder), true);
			AssertAllAnswered();
		}

		[Test]
		public void Publish_QueuesTheDocumentInThePublishingManager()
		{
			string file = Path.Combine(Path.GetTempPath(), "rd-console-" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(file, "minutes");
			ReportDeskNode text = ReportDeskDocuments.getDocument(".txt").AddFile(file, 0, Anna);
			File.Delete(file);
			LoadConsole();
			Select(Console.FindTreeNode(text.NodeID));

			// Publish asks a question first, which "Yes" answers.
			AnswerMessage("Yes");
			Click(ReportDeskCommandPublish.CommandID);

			Publishing.ReportDeskPublishingManager manager = Publishing.ReportDeskPublishingManager.Instance;
			// The document just published is the last entry in the manager's queue.
			Assert.AreEqual(text.NodeID, manager[manager.Count - 1].Node.NodeID);
			// The publishing manager is not modal, so the fixture's timer leaves it alone and it
			// is still up here.
			Assert.IsTrue(Array.Exists(Forms(), f => f is Forms.frmPublishingManager && f.Visible), "the publishing manager is not shown");
			AssertAllAnswered();
		}

		/// <summary>
		/// Copies the open forms into an array so that Array.Exists can search them.
		/// </summary>
		private static Form[] Forms()
		{
			List<Form> forms = new List<Form>();
			foreach (Form f in Application.OpenForms)
				forms.Add(f);
			return forms.ToArray();
		}

		[Test]
		public void InsertFiles_AddsThePickedFileThroughItsHandler()
		{
			string file = Path.Combine(Path.GetTempPath(), "rd-console-" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(file, "forecast");
			ReportDeskNode plans = AddFolder(0, "Forecasts");
			LoadConsole();
			Select(Child(Console.RootTreeNode, "Forecasts"));

			// Mono's file dialog opens on the desktop folder and stops on a message box where there is none
			Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.Desktop));
			// Mono's file dialog: the file name box is its second combo box
			Answer("DialogForm", f =>
			{
				// AllControls walks nested containers, since the dialog's combo boxes are not
				// direct children of the form.
				List<Control> all = AllControls(f);
				all.FindAll(c => c is ComboBox)[1].Text = file;
				((Button)all.Find(c => c is Button && c.Text == "Open")).PerformClick();
			});
			Click(ReportDeskCommandImportFiles.CommandID);

			// The one title under the folder must be the picked file's name.
			CollectionAssert.AreEqual(new[] { Path.GetFileName(file) }, StoredTitles(plans.NodeID), string.Join(" / ", Shown));
			File.Delete(file);
			AssertAllAnswered();
		}

		/// <summary>
		/// Adds a text document with this content under parentID through the .txt handler, using a
		/// unique temp file that is deleted once it has been added.
		/// </summary>
		private ReportDeskNode AddText(int parentID, string content)
		{
			string file = Path.Combine(Path.GetTempPath(), "rd-console-" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(file, content);
			ReportDeskNode node = ReportDeskDocuments.getDocument(".txt").AddFile(file, parentID, Anna);
			File.Delete(file);
			return node;
		}

		/// <summary>
		/// Reads the node back and decodes its launchable file as UTF-8, so a test can compare the
		/// stored text.
		/// </summary>
		private string Stored(ReportDeskNode node)
		{
			ReportDeskNode stored = ReportDeskData.GetNode(node.NodeID, node.Category, Anna, ReportDeskSecurity.SecurityModes.Read);
			return System.Text.Encoding.UTF8.GetString(ReportDeskDocuments.getDocument(node.Category).GetLaunchableFile(stored, Anna));
		}

		/// <summary>Mono's file dialog: the file name goes in its second combo box, then the button is pressed.</summary>
		private void AnswerFileDialog(string file, string button)
		{
			Answer("DialogForm", f =>
			{
				List<Control> all = AllControls(f);
				all.FindAll(c => c is ComboBox)[1].Text = file;
				((Button)all.Find(c => c is Button && c.Text == button)).PerformClick();
			});
		}

		[Test]
		public void Properties_ShowTheStoredDetailsOfTheSelectedItem()
		{
			// The unique title keeps the folder apart from the "Minutes" folder that the import
			// test leaves at the root.
			ReportDeskNode minutes = AddFolder(0, "Minutes " + Guid.NewGuid().ToString("N").Substring(0, 6));
			ReportDeskNode text = AddText(minutes.NodeID, "agenda");
			LoadConsole();
			ReportDeskTreeNode folder = Child(Console.RootTreeNode, minutes.Title);
			bool refresh = false;
			folder.Expand(ref refresh, new string[0]);
			// the console's tree view, as its window builds it
			AppItem.ResetExtender();
			new TreeView().Nodes.Add(AppItem.Extender);
			Select(Console.FindTreeNode(text.NodeID));

			Dictionary<string, string> shown = new Dictionary<string, string>();
			// The answer reads each row of the property list, keyed by its first column, and then
			// closes the window itself.
			Answer("NodeProperties", f =>
			{
				foreach (ListViewItem item in Find<ListView>(f, "lvProperties").Items)
					shown[item.Text] = item.SubItems[1].Text;
				f.Close();
			});
			Click(ReportDeskCommandProperties.CommandID);

			// The key is checked first, so a missing row fails with the Shown log instead of
			// throwing.
			Assert.IsTrue(shown.ContainsKey("ID"), string.Join(" / ", Shown));
			Assert.AreEqual(text.NodeID.ToString(), shown["ID"]);
			// The item's path ends with the title of the folder that holds it.
			StringAssert.EndsWith(minutes.Title, shown["Path"]);
			AssertAllAnswered();
		}

		[Test]
		public void SaveAsAndUpdate_WriteTheDocumentOutAndReplaceItFromAFile()
		{
			// Three unique temp files: the draft to import, the target of Save As and the source
			// of Update.
			string draft = Path.Combine(Path.GetTempPath(), "rd-console-" + Guid.NewGuid().ToString("N") + ".txt");
			string saved = Path.Combine(Path.GetTempPath(), "rd-console-saved-" + Guid.NewGuid().ToString("N") + ".txt");
			string update = Path.Combine(Path.GetTempPath(), "rd-console-update-" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(draft, "first draft");
			File.WriteAllText(update, "final version");
			try
			{
				ReportDeskNode drafts = AddFolder(0, "Drafts " + Guid.NewGuid().ToString("N").Substring(0, 6));
				LoadConsole();
				Select(Child(Console.RootTreeNode, drafts.Title));
				AnswerFileDialog(draft, "Open");
				Click(ReportDeskCommandImportFiles.CommandID);
				// The folder is new, so its one child is the imported draft.
				ReportDeskNode text = ReportDeskData.GetChildNodes(drafts.NodeID, Anna, ReportDeskSecurity.SecurityModes.Read)[0];
				bool refresh = false;
				// Expanding the folder creates the document's tree node, so that FindTreeNode can
				// find it.
				Child(Console.RootTreeNode, drafts.Title).Expand(ref refresh, new string[0]);
				Select(Console.FindTreeNode(text.NodeID));

				// Save As shows a file dialog and then a message, answered in that order.
				AnswerFileDialog(saved, "Save");
				AnswerMessage("OK");
				Click(ReportDeskCommandSaveAs.CommandID);
				// A missing file is turned into null, so the assertion fails with the Shown log
				// instead of throwing.
				Assert.AreEqual("first draft", File.Exists(saved) ? File.ReadAllText(saved) : null, string.Join(" / ", Shown));

				AnswerFileDialog(update, "Open");
				AnswerMessage("OK");
				Click(ReportDeskCommandUpdate.CommandID);
				// Update must replace the stored content with the text of the picked file.
				Assert.AreEqual("final version", Stored(text), string.Join(" / ", Shown));
				AssertAllAnswered();
			}
			finally
			{
				// Cleanup runs even when an assertion fails; File.Delete does not throw for a file
				// that does not exist.
				File.Delete(draft);
				File.Delete(saved);
				File.Delete(update);
			}
		}

		[Test]
		public void WeeklyAndMonthlyAlerts_AreFollowedAndListedInViewTasksAndMaintenance()
		{
			Agora.AlertServer.AlertServer server = new Agora.AlertServer.AlertServer(new Agora.AlertServer.TaskStore(null));
			WithAlertServer(server, () =>
			{
				string title = "Quarterly Pack " + Guid.NewGuid().ToString("N").Substring(0, 6);
				// The node is added directly with the Word handler's category, which the alert
				// schedules are set on.
				ReportDeskNode pack = new ReportDeskNode(Agora.ReportDesk.Documents.Word.WordDocumentHandler.CATEGORY, 0, 0, 0);
				pack.Title = title;
				ReportDeskData.AddNode(pack, Anna);
				LoadConsole();
				Select(Child(Console.RootTreeNode, title));

				Answer("frmScheduleWeekly", f =>
				{
					Find<CheckBox>(f, "chkTuesday").Checked = true;
					Find<NumericUpDown>(f, "nudNextXWeeks").Value = 3;
					Find<Button>(f, "btnOK").PerformClick();
				});
				// The alert commands are clicked by their literal command IDs.
				Click("AlertSchedWeekly");
				Answer("frmScheduleMonthly", f =>
				{
					Find<CheckBox>(f, "chkMar").Checked = true;
					Find<Button>(f, "btnOK").PerformClick();
				});
				Click("AlertSchedMonthly");

				List<string> followed = new List<string>();
				for (int i = 0; i < Agora.ReportDesk.GUI.Console.Alert.AlertTaskManager.Instance.Count; i++)
					followed.Add(Agora.ReportDesk.GUI.Console.Alert.AlertTaskManager.Instance[i].Description);
				// Exactly two followed tasks must carry the title: one from the weekly schedule
				// and one from the monthly.
				Assert.AreEqual(2, followed.FindAll(d => d == title).Count, string.Join(" / ", Shown));

				// the viewer comes up connected to the alert manager (the Word handler lists there only the
				// tasks of server 0; the console's own schedules go to server 2)
				Answer("frmAlertTaskViewer", f => f.Close());
				Click("AlertViewTasks");

				// Maintenance opens a single non-modal window, so no answer is queued; its list is
				// read directly and the window hidden after.
				Click("AlertMaintenance");
				Assert.IsTrue(Agora.ReportDesk.GUI.Console.Forms.frmAlertMaintenance.Instance.Visible);
				List<string> listed = new List<string>();
				foreach (ListViewItem item in Find<ListView>(Agora.ReportDesk.GUI.Console.Forms.frmAlertMaintenance.Instance, "lvTasks").Items)
					listed.Add(item.Text);
				Agora.ReportDesk.GUI.Console.Forms.frmAlertMaintenance.Instance.Hide();
				// Each listed task starts with the title followed by " (".
				Assert.AreEqual(2, listed.FindAll(t => t.StartsWith(title + " (")).Count, string.Join(" / ", listed));
				AssertAllAnswered();
			});
		}

		[Test]
		public void PortalHelper_GivesThePortalLinkOfAFolderWithItems()
		{
			// WithSettings writes these portal settings for the test and puts back the user's file
			// afterwards.
			WithSettings("<Settings><RegSettings Name=\"@PORTAL\"><PortalEnabled>True</PortalEnabled><PortalLocation>http://127.0.0.1/portal/</PortalLocation></RegSettings></Settings>", () =>
			{
				ReportDeskNode folder = AddFolder(0, "Portal " + Guid.NewGuid().ToString("N").Substring(0, 6));
				// A child folder gives the folder an item.
				AddFolder(folder.NodeID, "Week 1");
				LoadConsole();
				Select(Child(Console.RootTreeNode, folder.Title));

				string link = null;
				Answer("ReportDeskPortalHelper", f =>
				{
					link = Find<TextBox>(f, "txtLink").Text;
					f.Close();
				});
				Click(ReportDeskCommandPortalHelper.CommandID);

				// The link is the portal location followed by "?DisplayID=" and the folder's node
				// ID.
				Assert.AreEqual("http://127.0.0.1/portal/?DisplayID=" + folder.NodeID, link, string.Join(" / ", Shown));
				AssertAllAnswered();
			});
		}

		[Test]
		public void BulkWizard_DeletesTheCheckedItems()
		{
			ReportDeskNode bulk = AddFolder(0, "Bulk " + Guid.NewGuid().ToString("N").Substring(0, 6));
			AddFolder(bulk.NodeID, "Old");
			AddFolder(bulk.NodeID, "Keep");
			LoadConsole();
			Select(Child(Console.RootTreeNode, bulk.Title));

			Answer("frmBulkWizard", f =>
			{
				// The action at index 1 is the one this test expects to delete the checked items.
				Find<ComboBox>(f, "cmboActions").SelectedIndex = 1;
				TreeView tree = Find<TreeView>(f, "tvSelection");
				foreach (TreeNode node in tree.Nodes[0].Nodes)
					if (node.Text == "Old")
						node.Checked = true;
				// run once this answer is done, so that the windows it brings up are answered in turn
				f.BeginInvoke((MethodInvoker)delegate
				{
					// Closing the wizard after Execute returns keeps it from staying up until the
					// fixture closes it.
					Find<Button>(f, "cmdExecute").PerformClick();
					f.Close();
				});
			});
			// The confirmation is answered "Yes"; the progress window's answer does nothing, so
			// the window is left to close by itself.
			AnswerMessage("Yes");
			Answer("frmBulkWizardProgress", f => { });
			Click("ToolsBulkWizard");

			// Only the unchecked "Keep" folder is left.
			CollectionAssert.AreEqual(new[] { "Keep" }, StoredTitles(bulk.NodeID), string.Join(" / ", Shown));
			AssertAllAnswered();
		}

		/// <summary>
		/// Lists every control under parent depth-first, each one before its own children.
		/// </summary>
		private static List<Control> AllControls(Control parent)
		{
			List<Control> all = new List<Control>();
			foreach (Control c in parent.Controls)
			{
				all.Add(c);
				all.AddRange(AllControls(c));
			}
			return all;
		}

		[Test]
		public void CutAndPaste_MovesTheItemUnderTheSelectedFolder()
		{
			ReportDeskNode reports = AddFolder(0, "Reports");
			ReportDeskNode q1 = AddFolder(reports.NodeID, "Q1");
			ReportDeskNode archive = AddFolder(0, "Archive");
			LoadConsole();
			ReportDeskTreeNode reportsNode = Child(Console.RootTreeNode, "Reports");
			bool refresh = false;
			// The folder is expanded so that "Q1" can be selected and its removal from the tree
			// seen.
			reportsNode.Expand(ref refresh, new string[0]);

			Select(Child(reportsNode, "Q1"));
			Click(ReportDeskCommandCut.CommandID);
			Select(Child(Console.RootTreeNode, "Archive"));
			Click(ReportDeskCommandPaste.CommandID);

			// The move is checked in the database and then on both sides of the tree.
			Assert.AreEqual(archive.NodeID, ReportDeskData.GetNode(q1.NodeID, q1.Category, Anna, ReportDeskSecurity.SecurityModes.Read).ParentID);
			CollectionAssert.DoesNotContain(Titles(reportsNode), "Q1");
			CollectionAssert.Contains(Titles(Child(Console.RootTreeNode, "Archive")), "Q1");
			AssertAllAnswered();
		}

		[Test]
		public void DailyAlertSchedule_HandsTheDocumentsTaskToTheAlertManager()
		{
			Agora.AlertServer.AlertServer server = new Agora.AlertServer.AlertServer(new Agora.AlertServer.TaskStore(null));
			WithAlertServer(server, () =>
			{
				ReportDeskNode board = new ReportDeskNode(Agora.ReportDesk.Documents.Word.WordDocumentHandler.CATEGORY, 0, 0, 0);
				board.Title = "Board Pack";
				ReportDeskData.AddNode(board, Anna);
				LoadConsole();
				Select(Child(Console.RootTreeNode, "Board Pack"));

				Answer("frmScheduleDaily", f =>
				{
					Find<RadioButton>(f, "rbWeekDays").Checked = true;
					// The schedule runs on weekdays from tomorrow for eight days.
					Find<DateTimePicker>(f, "dtpStart").Value = DateTime.Today.AddDays(1);
					Find<DateTimePicker>(f, "dtpEnd").Value = DateTime.Today.AddDays(8);
					Find<Button>(f, "btnOK").PerformClick();
				});
				Click("AlertSchedDaily");

				Agora.ReportDesk.GUI.Console.Alert.AlertTaskEvent task = null;
				// The last task whose description is "Board Pack" is the one checked.
				for (int i = 0; i < Agora.ReportDesk.GUI.Console.Alert.AlertTaskManager.Instance.Count; i++)
					if (Agora.ReportDesk.GUI.Console.Alert.AlertTaskManager.Instance[i].Description == "Board Pack")
						task = Agora.ReportDesk.GUI.Console.Alert.AlertTaskManager.Instance[i];
				Assert.IsNotNull(task, string.Join(" / ", Shown));
				// the console follows the task until the alert manager has run it, then removes it there
				DateTime until = DateTime.Now.AddSeconds(15);
				// Waits at most 15 seconds while the task is still followed and running.
				while (Agora.ReportDesk.GUI.Console.Alert.AlertTaskManager.Instance.Contains(task.TaskID) && task.Status == Agora.ReportDesk.GUI.Console.Alert.AlertTaskStates.Running && DateTime.Now < until)
					System.Threading.Thread.Sleep(100);
				// One more second gives the console time to remove the task from the server.
				System.Threading.Thread.Sleep(1000);
				Agora.Common.Alert.AlertRequest request = new Agora.Common.Alert.AlertRequest(Agora.Common.Alert.RequestTypes.RequestData);
				request.ComputerName = "127.0.0.1";
				request.Port = server.Port;
				request.Add("Request Task Details", "" + task.TaskID);
				// An "ERROR" reply to the details request means the server no longer holds the
				// task.
				Assert.AreEqual("ERROR", Agora.Common.Alert.Common.SendRequest(request), "task " + task.TaskID + " is " + task.Status);
				AssertAllAnswered();
			});
		}
	}
}
