/*
 * Integration tests that run the provider against a private OpenLDAP slapd on a free loopback
 * port, built from the Directory folder's slapd.conf and directory.ldif. StartDirectory creates a
 * temporary folder, points the config template at it and loads the LDIF with slapadd. It then
 * starts slapd and polls until the server accepts TCP connections; StopDirectory kills the server
 * and deletes the folder. Each test builds a new provider from Configuration(), which targets that
 * port, and checks searches, memberships in both directions, filter escaping, password checks and
 * the refusal of users from another provider.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Dorveren.BI.Repository.SsoApi;
using NUnit.Framework;

namespace AlnoLix.LdapSsoProvider.Tests
{
	/// <summary>
	/// Runs the provider against its own OpenLDAP server (Debian's slapd) on 127.0.0.1, filled
	/// from Directory/directory.ldif.
	/// </summary>
	[TestFixture]
	public class LdapSsoProviderTests
	{
		private string _folder;
		/// <summary>
		/// Chosen once during setup. Configuration() and Listening() both read it.
		/// </summary>
		private int _port;
		private Process _slapd;

		[OneTimeSetUp]
		public void StartDirectory()
		{
			// The GUID without dashes makes the folder unique, so separate runs never share
			// database files.
			_folder = Path.Combine(Path.GetTempPath(), "alnolix-ldap-tests-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(Path.Combine(_folder, "data"));
			// The provider logs through the program's log, whose configuration is kept here.
			Environment.SetEnvironmentVariable("TORVODEX_MACHINE_DATA_PATH", _folder);
			// Moves per-user configuration under the temporary folder as well, so the tests don't
			// touch the real user's files.
			Environment.SetEnvironmentVariable("XDG_CONFIG_HOME", Path.Combine(_folder, "user"));
			string source = Path.Combine(TestContext.CurrentContext.TestDirectory, "Directory");
			string conf = Path.Combine(_folder, "slapd.conf");
			// Every occurrence of DIR in the template becomes the temporary folder path. Both
			// slapadd and slapd then read this written copy.
			File.WriteAllText(conf, File.ReadAllText(Path.Combine(source, "slapd.conf")).Replace("DIR", _folder));
			// The database has to be filled before slapd starts. Run asserts a zero exit code, so
			// a bad LDIF fails the whole fixture setup.
			Run("/usr/sbin/slapadd", string.Format("-f \"{0}\" -l \"{1}\"", conf, Path.Combine(source, "directory.ldif")));

			// Binding to port 0 lets the operating system pick a free port. The listener is
			// stopped right away so that slapd can bind the same port.
			var listener = new TcpListener(IPAddress.Loopback, 0);
			listener.Start();
			_port = ((IPEndPoint)listener.LocalEndpoint).Port;
			listener.Stop();

			_slapd = Process.Start(new ProcessStartInfo("/usr/sbin/slapd",
				string.Format("-d 0 -f \"{0}\" -h ldap://127.0.0.1:{1}/", conf, _port)) { UseShellExecute = false });
			// Waits at most 100 × 100 ms = 10 s. If slapd never listens, setup still finishes and
			// the tests then fail on their connections.
			for (int i = 0; i < 100 && !Listening(); i++)
				Thread.Sleep(100);
		}

		private static void Run(string file, string arguments)
		{
			using (Process process = Process.Start(new ProcessStartInfo(file, arguments) { UseShellExecute = false }))
			{
				process.WaitForExit();
				Assert.AreEqual(0, process.ExitCode, file + " " + arguments);
			}
		}

		/// <summary>
		/// A refused connection raises SocketException and counts as not listening. A successful
		/// connection is closed at once by the using block.
		/// </summary>
		private bool Listening()
		{
			try
			{
				using (var client = new TcpClient())
				{
					client.Connect(IPAddress.Loopback, _port);
					return true;
				}
			}
			catch (SocketException)
			{
				return false;
			}
		}

		[OneTimeTearDown]
		public void StopDirectory()
		{
			if (_slapd != null)
			{
				// A server that has already exited, for example after a failed start, is not
				// killed, because Process.Kill throws on an exited process.
				if (!_slapd.HasExited)
				{
					_slapd.Kill();
					// Waits up to 10 s so that the server is gone before the folder is deleted.
					_slapd.WaitForExit(10000);
				}
				_slapd.Dispose();
			}
			// Deletion errors are swallowed, so teardown can't fail the run; the folder may then
			// stay behind.
			try { Directory.Delete(_folder, true); } catch (IOException) { }
		}

		/// <summary>
		/// Returns a new object on each call, so a test can change fields without affecting other
		/// tests.
		/// </summary>
		private LdapSsoProviderConfiguration Configuration()
		{
			return new LdapSsoProviderConfiguration
			{
				Server = "127.0.0.1",
				Port = _port,
				RootDirectory = "dc=agora,dc=test",
				AdminUserName = "cn=admin,dc=agora,dc=test",
				AdminPassword = "secret",
				Secure = false,
				AllUsersQuery = "(objectClass=inetOrgPerson)",
				AllGroupsQuery = "(objectClass=groupOfNames)",
				UserNameAttr = "uid",
				UserIdAttr = "uid",
				UserDescAttr = "description",
				GroupNameAttr = "cn",
				GroupIdAttr = "cn",
				GroupDescAttr = "description",
				MembersAttr = "member",
				FromGroups = true
			};
		}

		[Test]
		public void SearchUsersAndGroups_FindTheDirectoryEntries()
		{
			var provider = new LdapSsoProvider(Configuration());

			// al* matches albert and alice. Ordering by name makes the checks independent of the
			// order the directory returns.
			SsoUser[] users = provider.SearchUsers("al*").OrderBy(u => u.Name).ToArray();
			SsoGroup[] groups = provider.SearchGroups("contr*").ToArray();

			CollectionAssert.AreEqual(new[] { "albert", "alice" }, users.Select(u => u.Name).ToArray());
			// After the ordering, users[1] is alice.
			Assert.AreEqual("Controller", users[1].Description);
			Assert.AreEqual(provider.ProviderType, users[1].ProviderType);
			Assert.AreEqual(1, groups.Length);
			Assert.AreEqual("controllers", groups[0].Name);
			Assert.AreEqual(SsoMemberType.Group, groups[0].MemberType);
		}

		[Test]
		public void Memberships_AreReadBothWays()
		{
			var provider = new LdapSsoProvider(Configuration());
			// Users are looked up by the second argument and groups by the third; the unused one
			// is null.
			var alice = (SsoUser)provider.GetMember(SsoMemberType.User, "alice", null);
			var controllers = (SsoGroup)provider.GetMember(SsoMemberType.Group, null, "controllers");

			CollectionAssert.AreEqual(new[] { "controllers" }, provider.GetUserGroups(alice).ToArray());
			// AreEquivalent ignores order, so the check holds whatever order the group's members
			// come back in.
			CollectionAssert.AreEquivalent(new[] { "alice", "bob" }, provider.GetGroupUsers(controllers).Select(u => u.Name).ToArray());
		}

		[Test]
		public void Memberships_AreReadWithQueriesWithoutParentheses()
		{
			var configuration = Configuration();
			// The same filters without their outer parentheses must give the same users, groups
			// and memberships.
			configuration.AllUsersQuery = "objectClass=inetOrgPerson";
			configuration.AllGroupsQuery = "objectClass=groupOfNames";
			var provider = new LdapSsoProvider(configuration);
			var alice = (SsoUser)provider.GetMember(SsoMemberType.User, "alice", null);
			var controllers = (SsoGroup)provider.GetMember(SsoMemberType.Group, null, "controllers");

			Assert.IsNotNull(alice);
			Assert.IsNotNull(controllers);
			CollectionAssert.AreEqual(new[] { "controllers" }, provider.GetUserGroups(alice).ToArray());
			CollectionAssert.AreEquivalent(new[] { "alice", "bob" }, provider.GetGroupUsers(controllers).Select(u => u.Name).ToArray());
			Assert.AreEqual(2, provider.SearchUsers("al*").Count());
		}

		[Test]
		public void SearchPattern_SpecialCharactersAreEscaped()
		{
			var provider = new LdapSsoProvider(Configuration());

			// Read literally, the pattern would add a (uid=*) clause that matches every user. An
			// empty result shows that the special characters are taken as plain text.
			Assert.IsEmpty(provider.SearchUsers("*)(uid=*").ToArray());
		}

		[Test]
		public void Authenticate_AcceptsOnlyTheUsersPassword()
		{
			var provider = new LdapSsoProvider(Configuration());

			Assert.AreEqual("alice", provider.Authenticate("alice", "alice-pw").Name);
			Assert.IsNull(provider.Authenticate("alice", "wrong"));
			// Many LDAP servers treat a bind with an empty password as an unauthenticated bind
			// that succeeds, so this case must still return null.
			Assert.IsNull(provider.Authenticate("alice", ""));
		}

		[Test]
		public void UserOfAnotherProvider_IsRefused()
		{
			var provider = new LdapSsoProvider(Configuration());
			// A new random GUID as the provider type makes this user belong to another provider,
			// even though it has the same name, alice.
			var stranger = new SsoUser(Guid.NewGuid(), "alice", null, "alice");

			// Assert.Throws requires the exact type, so a subclass such as
			// LdapSsoProviderException would not pass.
			Assert.Throws<SsoProviderException>(() => provider.GetUserGroups(stranger));
		}
	}
}
