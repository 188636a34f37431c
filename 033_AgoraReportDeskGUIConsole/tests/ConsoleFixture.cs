using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Agora.Console;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.ReportDesk.Documents;
using MySqlConnector;
using NUnit.Framework;

namespace Agora.ReportDesk.GUI.Console.Tests
{
	/// <summary>The console's tree item for an application, as the Vision Console makes it.</summary>
	public sealed class ApplicationItem : ConsoleTreeItem
	{
		public ApplicationItem(string text) : base(text) { }
		public override void UpdateConsole() { }
		public override bool IsDropAllowed(TreeNodeExtender DraggedNode) { return false; }
		public override bool IsDropAllowedWithoutTarget() { return false; }
	}

	/// <summary>
	/// The state the console starts from: ANNA signed on to the Vision Console through a gateway
	/// session behind the engine's licence gate (018's LocalSession), and a Report Desk repository
	/// of this part's own (agora_reportdesk_console_test, 029's ReportDeskRepository) where ANNA
	/// is the administrator, under the same password. Dialogs are answered by
	/// the handlers queued with Answer.
	/// </summary>
	public abstract class ConsoleFixture
	{
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";
		private const string Database = "agora_reportdesk_console_test";
		protected static readonly string Bin = Path.GetDirectoryName(typeof(ConsoleFixture).Assembly.Location);

		private Agora.Gateway.Tests.LocalSession _session;
		private readonly List<KeyValuePair<string, Action<Form>>> _answers = new List<KeyValuePair<string, Action<Form>>>();
		private Timer _ticker;
		protected readonly List<string> Shown = new List<string>();
		private readonly List<string> _unanswered = new List<string>();
		// the windows being answered, with the tick their answer was handed on
		private readonly Dictionary<Form, int> _answering = new Dictionary<Form, int>();
		private int _ticks;
		protected ReportDeskUser Anna;
		protected ReportDeskConsole Console;
		protected ApplicationItem AppItem;

		[OneTimeSetUp]
		public void StartSession()
		{
			_session = Agora.Gateway.Tests.LocalSession.LoggedOn();
			new Agora.Needle.Main().Agora.Direct = _session.Client;
			Agora.ReportDesk.Documents.Tests.ReportDeskRepository.Create(Database);
			// ANNA, the administrator, under her Vision password
			using (MySqlConnection conn = new MySqlConnection(ReportDeskAccess.ConnectionString))
			{
				conn.Open();
				Execute(conn, "INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT2, DAT_TEXT3, DAT_TEXT4) VALUES ('AGUSR-DEF-ANNA', @pwd, '', '')",
					new MySqlParameter("@pwd", ReportDeskCommon.EncryptPWD("secret1", ReportDeskQueries.SEED_PWD)));
				Execute(conn, "UPDATE lasAG_SYSTEM SET DAT_TEXT1='U]ANNA~~' WHERE KEY_ID='AGSECV-1-0001-01'");
			}
			Anna = new ReportDeskUser("ANNA", "secret1");
			_ticker = new Timer();
			_ticker.Interval = 150;
			_ticker.Tick += delegate { AnswerShownForms(); };
			_ticker.Start();
		}

		[OneTimeTearDown]
		public void StopSession()
		{
			_ticker.Stop();
			if (Console != null)
				Console.Finish();
			using (MySqlConnection conn = new MySqlConnection(Server))
			{
				conn.Open();
				Execute(conn, "DROP DATABASE IF EXISTS " + Database);
			}
			_session.Stop();
		}

		[SetUp]
		public void ClearAnswers()
		{
			_answers.Clear();
			_unanswered.Clear();
			Shown.Clear();
		}

		/// <summary>Every window the test expected came up, and no other.</summary>
		protected void AssertAllAnswered()
		{
			CollectionAssert.IsEmpty(_unanswered, "windows nobody expected");
			CollectionAssert.IsEmpty(_answers.ConvertAll(a => a.Key), "windows that did not come up");
		}

		private static void Execute(MySqlConnection conn, string sql, params MySqlParameter[] parameters)
		{
			using (MySqlCommand cmd = new MySqlCommand(sql, conn))
			{
				cmd.Parameters.AddRange(parameters);
				cmd.ExecuteNonQuery();
			}
		}

		/// <summary>The next window of this type that comes up is handed to the action.</summary>
		protected void Answer(string formType, Action<Form> action)
		{
			_answers.Add(new KeyValuePair<string, Action<Form>>(formType, action));
		}

		/// <summary>A message box: its text is kept and the button with this text pressed.</summary>
		protected void AnswerMessage(string button)
		{
			Answer("MessageBoxForm", f => Press(f, button));
		}

		protected static void Press(Form form, string text)
		{
			foreach (Control c in form.Controls)
			{
				if (c is Button && c.Text.Replace("&", "") == text)
				{
					((Button)c).PerformClick();
					return;
				}
			}
			form.Close();
		}

		protected static T Find<T>(Form form, string name) where T : Control
		{
			return (T)form.Controls.Find(name, true)[0];
		}

		/// <summary>Answers the input box with a value.</summary>
		protected void AnswerInput(string value)
		{
			Answer("InputBox", f =>
			{
				Find<TextBox>(f, "txtValue").Text = value;
				Find<Button>(f, "cmdOK").PerformClick();
			});
		}

		private void AnswerShownForms()
		{
			_ticks++;
			foreach (Form form in new List<Form>(Application.OpenForms.Count == 0 ? new Form[0] : Forms()))
			{
				if (!form.Visible || !form.Modal && form.GetType().Name != "MessageBoxForm")
					continue;
				int since;
				if (_answering.TryGetValue(form, out since))
				{
					// a window being answered, or left to close by itself, is not taken again while it stays up;
					// one still up after half a minute is closed, so that the test fails instead of hanging
					if (_ticks - since > 200)
					{
						_unanswered.Add(form.GetType().Name + " still up after its answer");
						_answering.Remove(form);
						form.Close();
					}
					continue;
				}
				FieldInfo text = form.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
				Shown.Add(form.GetType().Name + ": " + (text == null ? form.Text : (string)text.GetValue(form)));
				int at = _answers.FindIndex(a => a.Key == form.GetType().Name);
				if (at < 0)
				{
					_unanswered.Add(Shown[Shown.Count - 1]);
					form.Close();
					continue;
				}
				Action<Form> action = _answers[at].Value;
				_answers.RemoveAt(at);
				_answering[form] = _ticks;
				form.FormClosed += delegate { _answering.Remove(form); };
				// after this tick, so that a window the answer brings up is taken by the next one
				form.BeginInvoke(action, form);
			}
		}

		private static IEnumerable<Form> Forms()
		{
			foreach (Form f in Application.OpenForms)
				yield return f;
		}

		/// <summary>
		/// The console loads the application as the Vision Console does from the part's setup
		/// file (ReportDesk.vcsf): the assembly's setup detail,
		/// an instance of the type the file names, its detail, the console passed, the logon,
		/// Initialise and the tree.
		/// </summary>
		/// <summary>Runs work with the Report Desk settings file of the user's application data holding xml, then puts
		/// back what the file held.</summary>
		protected static void WithSettings(string xml, Action work)
		{
			string settings = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "ReportDesk", "ReportDeskSettings.xml");
			string saved = File.Exists(settings) ? File.ReadAllText(settings) : null;
			try
			{
				Directory.CreateDirectory(Path.GetDirectoryName(settings));
				File.WriteAllText(settings, xml);
				work();
			}
			finally
			{
				if (saved == null)
					File.Delete(settings);
				else
					File.WriteAllText(settings, saved);
			}
		}

		/// <summary>Runs work with the alert server started on a port of its own and named in the settings file
		/// (WithSettings), then stops it.</summary>
		protected static void WithAlertServer(Agora.AlertServer.AlertServer server, Action work)
		{
			server.Start("127.0.0.1", 0);
			try
			{
				WithSettings("<Settings><RegSettings Name=\"Alert\"><Enabled>True</Enabled><Server>127.0.0.1</Server><Port>" + server.Port + "</Port></RegSettings></Settings>", work);
			}
			finally
			{
				server.Stop();
			}
		}

		protected ReportDeskConsole LoadConsole()
		{
			if (Console != null)
				Console.Finish();
			string root = Path.GetFullPath(Path.Combine(Bin, "..", "..", "..", ".."));
			List<ConsoleApplicationDetail> setup = new VisionConsoleSetupFileHandler().Read(Path.Combine(root, "033_AgoraReportDeskGUIConsole", "ReportDesk.vcsf"));
			Assert.AreEqual(1, setup.Count);
			ConsoleApplicationDetail detail = setup[0];
			// the build beside the tests: the one under src/ would load as a second copy
			string assembly = Path.Combine(Bin, Path.GetFileName(detail.AssemblyFile));
			Assert.IsNotNull(new VisionConsoleSetupFileHandler().ExtractVisionConsoleSetupFileDetailFromDll(assembly), "no setup detail");
			ConsoleApplication app = (ConsoleApplication)Activator.CreateInstanceFrom(assembly, detail.TypeName).Unwrap();
			app.Data = detail;
			app.ConsolePass(new ConsoleDetail());
			Assert.AreEqual(ConsoleApplicationLogonResult.Succeeded, app.IsLoggedOnWhenConsoleInitialises(), app.Message());
			AppItem = new ApplicationItem(detail.ConsoleTreeDisplayName);
			app.ConsoleTreeItem = AppItem;
			app.Initialise();
			app.TreeNodePopulate(AppItem);
			Console = (ReportDeskConsole)app;
			return Console;
		}

		/// <summary>Selects a tree node as the console does when it is clicked.</summary>
		protected void Select(ReportDeskTreeNode node)
		{
			node.UpdateConsole();
		}

		/// <summary>Runs the menu entry of a command as a click on it does.</summary>
		protected void Click(string commandID)
		{
			foreach (ToolStripMenuItem top in Console.ConsoleMenuStrip.Items)
			{
				ToolStripMenuItem item = Find(top, commandID);
				if (item != null)
				{
					Assert.IsTrue(item.Enabled, commandID + " is disabled");
					item.PerformClick();
					return;
				}
			}
			Assert.Fail("no menu entry " + commandID);
		}

		private static ToolStripMenuItem Find(ToolStripMenuItem parent, string commandID)
		{
			foreach (ToolStripItem child in parent.DropDownItems)
			{
				ToolStripMenuItem item = child as ToolStripMenuItem;
				if (item == null)
					continue;
				if (item.Tag is Command && ((Command)item.Tag).ID == commandID)
					return item;
				ToolStripMenuItem found = Find(item, commandID);
				if (found != null)
					return found;
			}
			return null;
		}

		protected static List<string> Titles(ConsoleTreeItem parent)
		{
			List<string> titles = new List<string>();
			for (int i = 0; i < parent.ChildCount(); i++)
				titles.Add(parent.ChildGet(i).Text);
			return titles;
		}

		protected ReportDeskTreeNode Child(ConsoleTreeItem parent, string title)
		{
			for (int i = 0; i < parent.ChildCount(); i++)
				if (parent.ChildGet(i).Text == title)
					return (ReportDeskTreeNode)parent.ChildGet(i);
			Assert.Fail(title + " is not under " + parent.Text + ": " + string.Join(", ", Titles(parent)));
			return null;
		}

		protected ReportDeskNode AddFolder(int parentID, string title)
		{
			ReportDeskNode node = new ReportDeskNode(ReportDeskFolder.CATEGORY, parentID, ReportDeskNodeType.Folder, ReportDeskActiveStatus.Active);
			node.Title = title;
			ReportDeskData.AddNode(node, Anna);
			return node;
		}

		protected List<string> StoredTitles(int parentID)
		{
			List<string> titles = new List<string>();
			foreach (ReportDeskNode node in ReportDeskData.GetChildNodes(parentID, Anna, ReportDeskSecurity.SecurityModes.Read))
				titles.Add(node.Title);
			return titles;
		}
	}
}
