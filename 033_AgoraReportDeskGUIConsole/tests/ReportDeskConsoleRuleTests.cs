/*
 * Tests that the console's commands refuse bad input and keep the repository's rules. Each test
 * seeds the repository through the ConsoleFixture helpers, loads the console, selects a tree node
 * and queues the dialog answers in the order the windows will come up. It then clicks a menu
 * command and checks both the stored nodes and the Shown log. Answers must be queued before the
 * click, because the command shows its dialogs modally inside PerformClick and the fixture's timer
 * answers them there. The licence test skips the setup file and checks only the logon result of a
 * bare console.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Agora.Console;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.GUI.Console.MenuCommandHandlers;
using MySqlConnector;
using NUnit.Framework;

namespace Agora.ReportDesk.GUI.Console.Tests
{
	/// <summary>The rules that the console's commands keep.</summary>
	[TestFixture, Apartment(System.Threading.ApartmentState.STA)]
	public class ReportDeskConsoleRuleTests : ConsoleFixture
	{
		[Test]
		public void NewFolder_AsksAgainForABlankNameOrOneTakenInAnyCase()
		{
			// The seeded "Finance" makes the later "FINANCE" a name that differs only in case.
			AddFolder(0, "Finance");
			LoadConsole();
			Select(Console.RootTreeNode);

			// Answers of one form type are taken first-queued first, so the three input boxes get
			// " ", "FINANCE" and "Finance Archive" in turn, each refusal message being pressed OK
			// in between.
			AnswerInput(" ");
			AnswerMessage("OK");
			AnswerInput("FINANCE");
			AnswerMessage("OK");
			AnswerInput("Finance Archive");
			Click(ReportDeskCommandNewFolder.CommandID);

			// Counting case-insensitively shows that neither refused name was stored: the one
			// match is the seeded folder.
			Assert.AreEqual(1, StoredTitles(0).FindAll(t => t.ToLower() == "finance").Count);
			CollectionAssert.Contains(StoredTitles(0), "Finance Archive");
			AssertAllAnswered();
		}

		[Test]
		public void NewFolder_IsRefusedUnderADocument()
		{
			// A unique temp name keeps runs apart; the file is needed only while AddFile reads it.
			string file = Path.Combine(Path.GetTempPath(), "rd-console-" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(file, "text");
			ReportDeskNode text = Agora.ReportDesk.Documents.ReportDeskDocuments.getDocument(".txt").AddFile(file, 0, Anna);
			File.Delete(file);
			LoadConsole();
			// The document itself is selected, so the new folder would have to go under it.
			Select(Console.FindTreeNode(text.NodeID));

			AnswerMessage("OK");
			Click(ReportDeskCommandNewFolder.CommandID);

			CollectionAssert.IsEmpty(StoredTitles(text.NodeID));
			// Shown[0] is the refusal, the only window this command brings up.
			StringAssert.Contains("does not support folders", Shown[0]);
			AssertAllAnswered();
		}

		[Test]
		public void Rename_RefusesIllegalCharactersAndAsksAgain()
		{
			ReportDeskNode plans = AddFolder(0, "Plans");
			LoadConsole();
			Select(Child(Console.RootTreeNode, "Plans"));

			// The '|' makes the first name refused; Shown[0] is then this input box and Shown[1]
			// the message checked below.
			AnswerInput("Plans|2027");
			AnswerMessage("OK");
			AnswerInput("Plans 2027");
			Click(ReportDeskCommandRename.CommandID);

			// Reading the node back from the database shows that the second name was stored.
			Assert.AreEqual("Plans 2027", ReportDeskData.GetNode(plans.NodeID, plans.Category, Anna, ReportDeskSecurity.SecurityModes.Read).Title);
			StringAssert.Contains("illegal characters", Shown[1]);
			AssertAllAnswered();
		}

		[Test]
		public void Paste_RefusesToMoveAFolderIntoItsOwnSubfolder()
		{
			ReportDeskNode projects = AddFolder(0, "Projects");
			AddFolder(projects.NodeID, "Active");
			LoadConsole();
			ReportDeskTreeNode projectsNode = Child(Console.RootTreeNode, "Projects");
			bool refresh = false;
			// Expanding loads the stored children, so that "Active" can be found under the folder.
			projectsNode.Expand(ref refresh, new string[0]);

			Select(projectsNode);
			Click(ReportDeskCommandCut.CommandID);
			Select(Child(projectsNode, "Active"));
			AnswerMessage("OK");
			Click(ReportDeskCommandPaste.CommandID);

			// A parent ID still 0 shows that the move into the subfolder was refused.
			Assert.AreEqual(0, ReportDeskData.GetNode(projects.NodeID, projects.Category, Anna, ReportDeskSecurity.SecurityModes.Read).ParentID);
			StringAssert.Contains("into itself", Shown[0]);
			AssertAllAnswered();
		}

		[Test]
		public void InsertFolder_NumbersAFileWhoseTitleIsTaken()
		{
			string folder = Path.Combine(Path.GetTempPath(), "rd-console-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			File.WriteAllText(Path.Combine(folder, "budget.txt"), "v1");
			ReportDeskNode target = AddFolder(0, "Imports");
			LoadConsole();
			Select(Child(Console.RootTreeNode, "Imports"));
			// One handler serves both imports; with chkCreateFolder unchecked the files go
			// straight into the selected folder, as the check on the target's titles expects.
			Action<Form> import = f =>
			{
				Find<TextBox>(f, "txtFolder").Text = folder;
				Find<CheckBox>(f, "chkCreateFolder").Checked = false;
				Find<Button>(f, "cmdOK").PerformClick();
			};

			// Each click takes one queued answer, so the same answer is queued again before the
			// second click.
			Answer("frmImportFolder", import);
			Click(ReportDeskCommandImportFolder.CommandID);
			Answer("frmImportFolder", import);
			Click(ReportDeskCommandImportFolder.CommandID);

			// The second copy of the same file is stored with "_1" after its title.
			CollectionAssert.AreEquivalent(new[] { "budget.txt", "budget.txt_1" }, StoredTitles(target.NodeID));
			Directory.Delete(folder, true);
			AssertAllAnswered();
		}

		[Test]
		public void Console_IsUnavailableWhileTheReportDeskLicenceHasExpired()
		{
			// A date of yesterday makes the console's logon come back Unavailable.
			SetLicenceExpiry(DateTime.Today.AddDays(-1));
			try
			{
				// A bare console is enough here: only the logon check runs, and no tree is built.
				ConsoleApplication app = new ReportDeskConsole();
				app.ConsolePass(new ConsoleDetail());

				Assert.AreEqual(ConsoleApplicationLogonResult.Unavailable, app.IsLoggedOnWhenConsoleInitialises());
				Assert.AreEqual("The licence has expired.", app.Message());
				Assert.IsFalse(app.IsLoggedOn);
			}
			finally
			{
				// A date a year ahead is put back so that the other tests, which use the same
				// database, can still log on.
				SetLicenceExpiry(DateTime.Today.AddYears(1));
			}
		}

		/// <summary>
		/// Writes the date as yyyy-MM-dd text into DAT_TEXT2 of the one row this test moves.
		/// </summary>
		private static void SetLicenceExpiry(DateTime expiry)
		{
			using (MySqlConnection conn = new MySqlConnection(ReportDeskAccess.ConnectionString))
			using (MySqlCommand cmd = new MySqlCommand("UPDATE lasAG_SYSTEM SET DAT_TEXT2=@expiry WHERE KEY_ID='AGSXM-9999-011-001'", conn))
			{
				conn.Open();
				cmd.Parameters.AddWithValue("@expiry", expiry.ToString("yyyy-MM-dd"));
				cmd.ExecuteNonQuery();
			}
		}
	}
}
