/*
 * Prepares the whole test run once: a freshly created test database, a machine configuration that
 * registers it as a repository, a copy of the web application in a new temporary folder, and a
 * local web host process serving that copy on a free port. Start must run before any test because
 * Url and Root are set only there, and NUnit's set-up fixture ensures that order. Stop kills the
 * host and removes the temporary folder. NewSession gives each test a client with its own cookie
 * jar and no automatic redirects. LogOn signs such a client on through the application's
 * direct-link URLs.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Http;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using AlnoLix.Tools.Configuration;
using MySqlConnector;
using NUnit.Framework;

namespace Torvodex.onVision.WebServices.Tests
{
	/// <summary>
	/// The web application (a copy of 091's src/ with its bin/) served by WebHost on 127.0.0.1 for all tests:
	/// the test repository agora_onvisionweb_test on the local MariaDB (account agora/agora) with the
	/// manual user alice/secret, project "Budget" and report catalog "Reports", registered as repository "Agora"
	/// in a machine configuration of its own; the report engine stand-in reads Data/Engine.xml.
	/// </summary>
	[SetUpFixture]
	public class WebSite
	{
		/// <summary>
		/// The same names go into the database rows, the repository registration and the logon URL,
		/// so a change here reaches all three. WebServicesTests repeats them as literals in its
		/// JSON.
		/// </summary>
		internal const string Repository = "Agora";
		internal const string Project = "Budget";
		internal const string ReportCatalog = "Reports";
		internal const string User = "alice";
		internal const string Password = "secret";
		private const string Database = "agora_onvisionweb_test";
		/// <summary>
		/// Names no database, so CreateRepository can drop and create the database before
		/// connecting to it; the database name is appended for every later connection.
		/// </summary>
		private const string Server = "Server=127.0.0.1;Port=3306;User ID=agora;Password=agora;";

		private static System.Diagnostics.Process s_Process;
		private static string s_Folder;

		internal static string Url { get; private set; }

		/// <summary>The served copy of the web application.</summary>
		internal static string Root { get; private set; }

		[OneTimeSetUp]
		public void Start()
		{
			string testDirectory = TestContext.CurrentContext.TestDirectory;
			// A new GUID per run gives each run a folder of its own.
			s_Folder = Path.Combine(Path.GetTempPath(), "onvisionweb-" + Guid.NewGuid().ToString("N"));
			CreateRepository(testDirectory);

			string configurationFolder = Path.Combine(s_Folder, "config");
			Directory.CreateDirectory(configurationFolder);
			// The configuration is loaded from the empty folder and saved back into it. The host
			// finds it through TORVODEX_MACHINE_DATA_PATH, which is set below.
			IRepositoryConfiguration configuration = DWCoreConfiguration.Singleton.LoadConfiguration(ConfigurationScope.Global, configurationFolder);
			IRepositoryRegistration registration = ConfigurationFactory.CreateRegistration(Repository,
				ConfigurationFactory.CreateDatabase("primary", DatabaseProviderType.SqlClient));
			registration.Database.ConnectionString = Server + "Database=" + Database + ";";
			configuration.Registrations.Add(registration);
			configuration.Save();

			string root = Root = Path.Combine(s_Folder, "web");
			// Finds the source by climbing four levels from the test output directory, so the
			// tests depend on that build layout.
			Copy(Path.GetFullPath(Path.Combine(testDirectory, "../../../../091_TorvodexonVisionWebServices/src")), root);

			// Binding to port 0 lets the system choose a free port, whose number is read back
			// before the listener stops; the host is then started on that number.
			TcpListener probe = new TcpListener(IPAddress.Loopback, 0);
			probe.Start();
			int port = ((IPEndPoint)probe.LocalEndpoint).Port;
			probe.Stop();
			Url = "http://127.0.0.1:" + port + "/";

			var start = new ProcessStartInfo("mono", "\"" + Path.Combine(testDirectory, "WebHost.exe") + "\" --address 127.0.0.1 --port " + port + " --root \"" + root + "\"")
			{
				UseShellExecute = false,
				RedirectStandardOutput = true,
				RedirectStandardError = true,
			};
			// MONO_IOMAP=all makes Mono's file access tolerant of case and separator differences
			// in paths. MISOVWEB_DATA points the host's engine at Data/Engine.xml in the test
			// output.
			start.EnvironmentVariables["MONO_IOMAP"] = "all";
			start.EnvironmentVariables["TORVODEX_MACHINE_DATA_PATH"] = configurationFolder;
			start.EnvironmentVariables["MISOVWEB_DATA"] = Path.Combine(testDirectory, "Data", "Engine.xml");
			s_Process = System.Diagnostics.Process.Start(start);
			// Standard output is read and dropped, and standard error goes to the NUnit progress
			// log. Reading both keeps the host from blocking on a full pipe.
			s_Process.OutputDataReceived += (s, e) => { };
			s_Process.ErrorDataReceived += (s, e) => { if (e.Data != null) TestContext.Progress.WriteLine(e.Data); };
			s_Process.BeginOutputReadLine();
			s_Process.BeginErrorReadLine();
			// Polls up to 150 times with 200 ms pauses, about 30 seconds plus connect time. The
			// first successful TCP connection returns from Start; running out of attempts fails
			// the whole fixture.
			for (int i = 0; i < 150; i++)
			{
				try
				{
					using (new TcpClient("127.0.0.1", port)) return;
				}
				catch (SocketException)
				{
					Thread.Sleep(200);
				}
			}
			Assert.Fail("WebHost did not start.");
		}

		[OneTimeTearDown]
		public void Stop()
		{
			// Kill is skipped when the host has already exited. The wait of up to 5 seconds lets
			// it release files before the folder is deleted; an IOException is ignored and may
			// leave the folder behind.
			if (s_Process != null && !s_Process.HasExited)
			{
				s_Process.Kill();
				s_Process.WaitForExit(5000);
			}
			try
			{
				Directory.Delete(s_Folder, true);
			}
			catch (IOException)
			{
			}
		}

		/// <summary>A browser session (cookies kept).</summary>
		internal static HttpClient NewSession()
		{
			// With automatic redirects off, tests can read the Location header themselves; the
			// cookie container keeps the session cookie across the requests of one client.
			var handler = new HttpClientHandler { CookieContainer = new CookieContainer(), AllowAutoRedirect = false };
			return new HttpClient(handler) { BaseAddress = new Uri(Url), Timeout = TimeSpan.FromSeconds(60) };
		}

		/// <summary>Logs the session on as the direct link of Default / empty does.</summary>
		internal static string LogOn(HttpClient session)
		{
			// default.aspx is opened first so that the session exists for instance 1 before
			// empty.aspx runs the direct link. The values go into the query string without
			// encoding, so they must be URL-safe.
			session.GetAsync("default.aspx?ShowLogin=0&InstanceId=1").Result.Dispose();
			string query = "empty.aspx?directLinkEx=1&dodirectlink=1&InstanceId=1"
				+ "&loginRepository=" + Repository + "&loginName=" + User + "&loginPassword=" + Password
				+ "&loginProject=" + Project + "&loginReportCatalog=" + ReportCatalog;
			using (HttpResponseMessage response = session.GetAsync(query).Result)
				return response.Content.ReadAsStringAsync().Result;
		}

		private static void CreateRepository(string testDirectory)
		{
			using (var c = new MySqlConnection(Server))
			{
				c.Open();
				// Drops any database left by an earlier run and creates it empty, with both
				// statements in one command.
				new MySqlCommand("DROP DATABASE IF EXISTS " + Database + "; CREATE DATABASE " + Database, c).ExecuteNonQuery();
			}
			using (var c = new MySqlConnection(Server + "Database=" + Database + ";"))
			{
				c.Open();
				// The schema script from the test output creates the tables. Then one manual user,
				// one project and one report catalog are inserted, with upper-case GUID strings as
				// IDs and the catalog's IDProject pointing at the project's ID.
				new MySqlCommand(File.ReadAllText(Path.Combine(testDirectory, "AlnoLixTree.sql")), c).ExecuteNonQuery();
				string project = Guid.NewGuid().ToString().ToUpper();
				Execute(c, "INSERT INTO SsoManualUser (ID, Name, Password, PasswordDate, ForcePasswordChange, PasswordLifetimeCheckDisabled, AccountDisabled, BadLoginCount)"
					+ " VALUES (@p0, @p1, @p2, NOW(), 0, 1, 0, 0)", Guid.NewGuid().ToString().ToUpper(), User, Password);
				Execute(c, "INSERT INTO Project (ID, Name) VALUES (@p0, @p1)", project, Project);
				Execute(c, "INSERT INTO Reporting (ID, IDProject, Name, Type) VALUES (@p0, @p1, @p2, @p3)", Guid.NewGuid().ToString().ToUpper(), project, ReportCatalog, Guid.NewGuid().ToString().ToUpper());
			}
		}

		private static void Execute(MySqlConnection c, string sql, params object[] values)
		{
			var cmd = new MySqlCommand(sql, c);
			// The i-th value binds to @p followed by i, so the SQL must name @p0, @p1 and so on in
			// the order of the values; three values bind @p0 to @p2.
			for (int i = 0; i < values.Length; i++)
				cmd.Parameters.AddWithValue("@p" + i, values[i]);
			cmd.ExecuteNonQuery();
		}

		private static void Copy(string source, string target)
		{
			Directory.CreateDirectory(target);
			// Copies everything except C# sources and project files, and recurses into every
			// sub-folder except obj and GlobalResources, so bin and the pages are copied.
			foreach (string file in Directory.GetFiles(source))
				if (!file.EndsWith(".cs") && !file.EndsWith(".csproj"))
					File.Copy(file, Path.Combine(target, Path.GetFileName(file)));
			foreach (string folder in Directory.GetDirectories(source))
				if (Path.GetFileName(folder) != "obj" && Path.GetFileName(folder) != "GlobalResources")
					Copy(folder, Path.Combine(target, Path.GetFileName(folder)));
		}
	}
}
