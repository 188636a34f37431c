/*
 * Tests the COM tree against the repository that RepositoryDatabase builds once for the test run.
 * A project written through AlnoLix.Tree.Root is read back through the COM Root. A wrong password
 * or a bad ticket leaves the tree disconnected. Adding SSO role rows for alice turns user
 * management writable. Each signed-on tree comes from RepositoryDatabase.SignOn, which itself
 * asserts that alice's basic login succeeded.
 */
using System;
using NUnit.Framework;

namespace FendeZo.Tests
{
	[TestFixture]
	public class ComTreeTests
	{
		[Test]
		public void ProjectCreatedThroughTheTreeIsReadBackThroughTheComTree()
		{
			// The database is rebuilt only once for the whole run, so a GUID in the name keeps
			// ItemByName from finding a project left behind by another test.
			string name = "Budget " + Guid.NewGuid();
			AlnoLix.Tree.Root tree = new AlnoLix.Tree.Root(RepositoryDatabase.ConnectionString);
			AlnoLix.Tree.Project created = tree.Projects.Add();
			created.Name = name;
			created.Description = "planning 2027";
			// The project is checked in before the COM tree signs on, so the read below goes
			// through a separate sign-on to what was stored.
			Assert.That(created.Checkin(true), Is.True);

			Root root = RepositoryDatabase.SignOn();
			Assert.That(root.Connected, Is.True);
			AlnoLix_ComTree60.Project read = root.Projects.ItemByName(name);
			Assert.That(read, Is.Not.Null);
			// Comparing identifications shows that both trees address the same record, not just
			// one with an equal name.
			Assert.That(read.Identification(), Is.EqualTo(created.Identification()));
			Assert.That(read.Description, Is.EqualTo("planning 2027"));
			// This is the manual user that RepositoryDatabase.CreateDatabase inserted.
			Assert.That(root.SsoManagement.ManualUsers.ItemByName(RepositoryDatabase.User), Is.Not.Null);
			Assert.That(root.Logout(), Is.True);
			Assert.That(root.Connected, Is.False);
		}

		[Test]
		public void SignOnIsRefusedForAWrongPasswordOrAForgedTicket()
		{
			Root root = new Root();
			// A wrong password throws COMTreeException, while a forged ticket below only returns
			// false; in both cases Connected stays false.
			Assert.Throws<COMTreeException>(() => root.LoginBasicDirect(RepositoryDatabase.ConnectionString,
				AlnoLix_ComTree60.EDatabaseProviderType.SqlServer2000, RepositoryDatabase.User, "wrong"));
			Assert.That(root.Connected, Is.False);
			Assert.That(root.LoginTicketDirect(RepositoryDatabase.ConnectionString,
				AlnoLix_ComTree60.EDatabaseProviderType.SqlServer2000, "forged"), Is.False);
			Assert.That(root.Connected, Is.False);
		}

		[Test]
		public void OnlyAnSsoRoleWithAdministrateSsoMakesTheUserManagementWritable()
		{
			Root before = RepositoryDatabase.SignOn();
			Assert.That(before.SsoManagement.HasAdminRight(), Is.False);
			Assert.That(before.SsoManagement.ManualUsers.IsReadOnly, Is.True);

			string role = Guid.NewGuid().ToString().ToUpper();
			// Links alice, by the UserID written at setup, to a new role id; the next insert
			// grants that role the permission id given there.
			RepositoryDatabase.Execute("INSERT INTO SsoRoleAuthenticationObj (ID, IDCombAuthObj, IDRole) VALUES (@p0, @p1, @p2)",
				Guid.NewGuid().ToString().ToUpper(), RepositoryDatabase.UserID, role);
			RepositoryDatabase.Execute("INSERT INTO SsoRolePermission (ID, IDPerm, IDRole) VALUES (@p0, @p1, @p2)",
				Guid.NewGuid().ToString().ToUpper(), "62ABC862-6B5C-4174-8EDE-2CE541A2402E", role);

			// The rights are checked on a session opened after the inserts.
			Root after = RepositoryDatabase.SignOn();
			Assert.That(after.SsoManagement.HasAdminRight(), Is.True);
			Assert.That(after.SsoManagement.ManualUsers.IsReadOnly, Is.False);
		}
	}
}
