/*
 * Each test seeds the repository database with direct SQL inserts, then signs on through Root and
 * checks how the COM tree objects behave on those rows. Names and ids are fresh Guids, so repeated
 * runs don't collide on existing rows. The rows are always inserted before signing on, so the
 * loaded tree sees them. The Sessions helper counts server sessions with MySqlConnector so the
 * login test can check that no connection is left open.
 */
using System;
using System.Threading;
using MySqlConnector;
using NUnit.Framework;

namespace FendeZo.Tests
{
	/// <summary>Cases for the COM tree's objects: type enums outside a checkout, property values, histories and a login after a failed one.</summary>
	[TestFixture]
	public class ComTreeObjectTests
	{
		[Test]
		public void TypeEnumIsNotChangedOnAPermissionOrAuthorizationObjectThatIsNotCheckedOut()
		{
			string name = "Permission " + Guid.NewGuid();
			// The fixed type id in this row is the one the asserts below expect to read back as
			// RepositoryPermission.
			RepositoryDatabase.Execute("INSERT INTO Permission (ID, Type, Name) VALUES (@p0, @p1, @p2)",
				Guid.NewGuid().ToString().ToUpper(), "C48801C7-21A2-4ED5-9CD5-C3DD7BF0CF1F", name);
			string authName = "Authorization " + Guid.NewGuid();
			RepositoryDatabase.Execute("INSERT INTO AuthorizationObject (ID, IDAuthorizationObjectType, Name, Identity, Active, AddedByLogon) VALUES (@p0, @p1, @p2, @p2, 1, 0)",
				Guid.NewGuid().ToString().ToUpper(), "CBDF3849-24F6-4162-A1CF-40820E174BFA", authName);

			Root root = RepositoryDatabase.SignOn();
			Permission permission = root.Permissions.ItemByName(name);
			// Setting the type on an object that is not checked out must throw. The next two
			// asserts show the failed set changed neither the value nor IsChanged.
			Assert.That(() => permission.TypeEnum = AlnoLix.Tree.EPermissionType.ModelPermission, Throws.Exception);
			Assert.That(permission.TypeEnum, Is.EqualTo(AlnoLix.Tree.EPermissionType.RepositoryPermission));
			Assert.That(permission.IsChanged, Is.False);

			AuthorizationObject auth = root.AuthorizationObjects.ItemByName(authName);
			// This is the same check as for the permission, on an authorization object that should
			// stay ManualUser.
			Assert.That(() => auth.AuthorizationObjectTypeEnum = AlnoLix.Tree.EAuthorizationObjectType.ManualGroup, Throws.Exception);
			Assert.That(auth.AuthorizationObjectTypeEnum, Is.EqualTo(AlnoLix.Tree.EAuthorizationObjectType.ManualUser));
			Assert.That(auth.IsChanged, Is.False);
		}

		[Test]
		public void ReadingOneValueKeepsAnotherValueJustSetOnACustomUserProperty()
		{
			// bob holds 'Administrate SSO', so the user management is writable for him.
			string bob = "bob" + Guid.NewGuid().ToString("N");
			string bobID = Guid.NewGuid().ToString().ToUpper();
			string role = Guid.NewGuid().ToString().ToUpper();
			// The login below passes the same plain password "pw" that this row stores.
			RepositoryDatabase.Execute("INSERT INTO SsoManualUser (ID, Name, Password, PasswordDate, ForcePasswordChange, PasswordLifetimeCheckDisabled, AccountDisabled, BadLoginCount)"
				+ " VALUES (@p0, @p1, @p2, NOW(), 0, 1, 0, 0)", bobID, bob, "pw");
			// The role id is a new Guid used only as the key shared by this link and the
			// permission link below. No role row itself is inserted.
			RepositoryDatabase.Execute("INSERT INTO SsoRoleAuthenticationObj (ID, IDCombAuthObj, IDRole) VALUES (@p0, @p1, @p2)",
				Guid.NewGuid().ToString().ToUpper(), bobID, role);
			RepositoryDatabase.Execute("INSERT INTO SsoRolePermission (ID, IDPerm, IDRole) VALUES (@p0, @p1, @p2)",
				Guid.NewGuid().ToString().ToUpper(), "62ABC862-6B5C-4174-8EDE-2CE541A2402E", role);

			string customUser = "Custom " + Guid.NewGuid();
			string customUserID = Guid.NewGuid().ToString().ToUpper();
			string valueID = Guid.NewGuid().ToString().ToUpper();
			// The parameters are reordered here: @p2 is the SSOType, and @p1 fills both Name and
			// Identifier.
			RepositoryDatabase.Execute("INSERT INTO SsoCustomUser (ID, SSOType, Name, Identifier, AccountDisabled) VALUES (@p0, @p2, @p1, @p1, 0)",
				customUserID, customUser, Guid.NewGuid().ToString().ToUpper());
			// The value holds both a string and an XML part, so the test can edit one and then
			// read the other.
			RepositoryDatabase.Execute("INSERT INTO SsoPropertyValue (ID, IDSsoPropertyDefinition, IDCombAuthObj, StringValue, XmlValue) VALUES (@p0, @p1, @p2, @p3, @p4)",
				valueID, Guid.NewGuid().ToString().ToUpper(), customUserID, "stored", "<stored/>");

			Root root = new Root();
			Assert.That(root.LoginBasicDirect(RepositoryDatabase.ConnectionString, AlnoLix_ComTree60.EDatabaseProviderType.SqlServer2000, bob, "pw"), Is.True);
			SsoCustomUserPropertyValue value = root.SsoManagement.CustomUsers.ItemByName(customUser).SsoCustomUserPropertyValues.ItemByGuid(valueID);
			// The checkout must succeed, or the edit below would not be allowed.
			Assert.That(value.Checkout(true), Is.True);
			value.XmlValue = "<edited/>";
			// Reading StringValue right after setting XmlValue must not discard the edit. The next
			// assert confirms that "<edited/>" is still there.
			Assert.That(value.StringValue, Is.EqualTo("stored"));
			Assert.That(value.XmlValue, Is.EqualTo("<edited/>"));
		}

		[Test]
		public void ALoginAfterAFailedOneClosesTheConnectionOfTheFailedOne()
		{
			// Without pooling a closed connection leaves the server at once.
			string connection = RepositoryDatabase.ConnectionString + "Pooling=false;";
			// An expected count of -1 makes Sessions return its first reading without waiting.
			int before = Sessions(connection, -1);

			Root root = new Root();
			// A forged ticket fails to log in. The basic login that follows on the same Root has
			// to close the connection the failed attempt opened.
			Assert.That(root.LoginTicketDirect(connection, AlnoLix_ComTree60.EDatabaseProviderType.SqlServer2000, "forged"), Is.False);
			Assert.That(root.LoginBasicDirect(connection, AlnoLix_ComTree60.EDatabaseProviderType.SqlServer2000,
				RepositoryDatabase.User, RepositoryDatabase.Password), Is.True);
			Assert.That(root.Logout(), Is.True);

			// Passing the starting count makes the helper poll until it is reached. The helper's
			// own connection is part of both counts, so equality means the failed and the
			// successful login's connections are gone after Logout.
			Assert.That(Sessions(connection, before), Is.EqualTo(before));
		}

		[Test]
		public void HistoriesOfARolePermissionAndAManualUserAreFoundByIndexTimeAndVersion()
		{
			// One timestamp feeds both history rows and the ItemByTime and StampTime checks.
			DateTime time = new DateTime(2024, 5, 6, 7, 8, 9);
			string permission = "Permission " + Guid.NewGuid();
			string permissionID = Guid.NewGuid().ToString().ToUpper();
			string rolePermissionID = Guid.NewGuid().ToString().ToUpper();
			RepositoryDatabase.Execute("INSERT INTO SsoPermission (ID, Name) VALUES (@p0, @p1)", permissionID, permission);
			RepositoryDatabase.Execute("INSERT INTO SsoRolePermission (ID, IDPerm, IDRole) VALUES (@p0, @p1, @p2)",
				rolePermissionID, permissionID, Guid.NewGuid().ToString().ToUpper());
			// HistoryID and ID both take the role permission's id, at version 1.
			RepositoryDatabase.Execute("INSERT INTO SsoRolePermissionHistory (HistoryID, ID, StampVersion, StampTime, StampActor) VALUES (@p0, @p0, 1, @p1, 'alice')",
				rolePermissionID, time);
			// The history row uses the signed-on user's id, so
			// ManualUsers.ItemByName(RepositoryDatabase.User) below finds this history.
			RepositoryDatabase.Execute("INSERT INTO SsoManualUserHistory (HistoryID, ID, StampVersion, StampTime, StampActor) VALUES (@p0, @p0, 1, @p1, 'alice')",
				RepositoryDatabase.UserID, time);

			Root root = RepositoryDatabase.SignOn();
			// The lookup goes from the permission by name to its role permissions, then through
			// the string ItemByGuid overload, which throws a COMTreeException if the id is
			// missing.
			SsoRolePermissionHistories history = root.SsoManagement.Permissions.ItemByName(permission).SsoRolePermissions.ItemByGuid(rolePermissionID).History;
			Assert.That(history.Item(0).StampVersion, Is.EqualTo(1));
			Assert.That(history.ItemByTime(time).StampVersion, Is.EqualTo(1));
			Assert.That(history.GetHistoryByVersion(1).StampTime, Is.EqualTo(time));
			Assert.That(history.Contains(1), Is.True);
			SsoManualUserHistories userHistory = root.SsoManagement.ManualUsers.ItemByName(RepositoryDatabase.User).History;
			Assert.That(userHistory.Item(0).StampVersion, Is.EqualTo(1));
			Assert.That(userHistory.ItemByTime(time).StampVersion, Is.EqualTo(1));
			Assert.That(userHistory.GetHistoryByVersion(1).StampTime, Is.EqualTo(time));
			Assert.That(userHistory.Contains(1), Is.True);
		}

		[Test]
		public void APropertyOfAProjectAndOfItsVersionIsFoundByName()
		{
			string name = "Project " + Guid.NewGuid();
			string id = Guid.NewGuid().ToString().ToUpper();
			RepositoryDatabase.Execute("INSERT INTO Project (ID, Name, UpgradeVersion, StampVersion) VALUES (@p0, @p1, 0, 1)", id, name);
			RepositoryDatabase.Execute("INSERT INTO ProjectHistory (HistoryID, ID, Name, StampVersion, StampTime, StampActor) VALUES (@p0, @p0, @p1, 1, NOW(), 'alice')", id, name);
			// The property is keyed by the object type 'Project' and the project id. The
			// PropertyHistory copy at version 1 matches the ProjectHistory row, so the versioned
			// project sees it too.
			RepositoryDatabase.Execute("INSERT INTO Property (ObjectType, IDObject, Name, Value) VALUES ('Project', @p0, 'Owner', 'Finance')", id);
			RepositoryDatabase.Execute("INSERT INTO PropertyHistory (ObjectType, IDObject, StampVersion, Name, Value) VALUES ('Project', @p0, 1, 'Owner', 'Finance')", id);

			var project = RepositoryDatabase.SignOn().Projects.ItemByName(name);
			Assert.That(project.Properties.Contains("Owner"), Is.True);
			Assert.That(project.History.GetHistoryByVersion(1).Properties.Contains("Owner"), Is.True);
		}

		/// <summary>
		/// The server's sessions on the test repository, this one's included; waits up to five
		/// seconds for the count <paramref name="expected"/>.
		/// </summary>
		private static int Sessions(string connection, int expected)
		{
			using (MySqlConnection c = new MySqlConnection(connection))
			{
				c.Open();
				MySqlCommand cmd = new MySqlCommand("SELECT COUNT(*) FROM information_schema.PROCESSLIST WHERE DB=@p0", c);
				cmd.Parameters.AddWithValue("@p0", RepositoryDatabase.Name);
				int count = 0;
				// The loop polls at most 50 times at 100 ms each. If the expected count never
				// appears, the last reading is returned, and the caller's assert reports the
				// mismatch.
				for (int i = 0; i < 50; i++)
				{
					count = Convert.ToInt32(cmd.ExecuteScalar());
					if (expected < 0 || count == expected)
						break;
					Thread.Sleep(100);
				}
				return count;
			}
		}
	}
}
