/*
 * End-to-end NUnit checks of the Report Desk data layer against one test database built per
 * fixture. An administrator and an ordinary user sign on at setup, and before every test the
 * licence is reset to expire a year ahead. The tests cover adding, reading, moving, updating and
 * removing nodes with compressed blobs and security, and how node security limits what a user sees
 * or changes. They also cover the licence check, user validation and tokens, tampered user
 * details, password change rules and server session counting. Each node test makes its own
 * top-level folders, so child counts are taken only under folders that test created.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Agora.Portal.Tokenizer;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using MySqlConnector;
using NUnit.Framework;

namespace Agora.ReportDesk.Data.Tests
{
	[TestFixture]
	public class ReportDeskDataTests
	{
		private const string BlobPassword = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";
		/// <summary>
		/// Used both as node category and as blob category; Folder has the same value as
		/// ReportDeskCategory.Location.
		/// </summary>
		private const int Folder = 100000;
		private const int Document = 100001;

		private ReportDeskUser _admin;
		private ReportDeskUser _tester;

		[OneTimeSetUp]
		public void CreateDatabase()
		{
			ReportDeskDatabase.Create();
			_admin = new ReportDeskUser("admin", "adminpw");
			_tester = new ReportDeskUser("tester", "secret");
		}

		[SetUp]
		public void ValidLicence()
		{
			// Licence_MustBeInForce leaves an expired date behind, so this puts a valid one back
			// before each test.
			ReportDeskDatabase.SetLicenceExpiry(DateTime.Today.AddYears(1));
		}

		private static ReportDeskNode NewNode(int category, int parentID, string title)
		{
			ReportDeskNode node = new ReportDeskNode(category, parentID, 1, 0);
			node.Title = title;
			return node;
		}

		[Test]
		public void NodesWithBlobAndSecurity_AreAddedMovedAndRemoved()
		{
			ReportDeskNode from = NewNode(Folder, 0, "From");
			ReportDeskNode to = NewNode(Folder, 0, "To");
			ReportDeskData.AddNode(from, _admin);
			ReportDeskData.AddNode(to, _admin);

			byte[] content = Encoding.UTF8.GetBytes(new string('r', 3000) + " report");
			// The apostrophe in the title checks that it is written and read back unchanged.
			ReportDeskNode doc = NewNode(Document, from.NodeID, "Report O'Brien");
			ReportDeskBlob blob = new ReportDeskBlob(Document, ReportDeskBlob.MediaTypes.StreamingCompressedBuffer, content, 0);
			ReportDeskData.AddNodeAndBlob(doc, blob, _admin);
			// AddNodeAndBlob must give the node a real ID in place of -1 and link it to the ID the
			// blob was stored under.
			Assert.AreNotEqual(-1, doc.NodeID);
			Assert.AreEqual(blob.BlobID, doc.BlobID);

			// Reading is limited to bit value 2, which tester holds in element 0, so tester can
			// still read the document below.
			ReportDeskData.ApplySecurity(doc, _admin, ReportDeskSecurity.SecurityModes.Read, new int[] { 2, 0, 0, 0, 0, 0, 0, 0, 0 });

			ReportDeskNode read = ReportDeskData.GetNode(doc.NodeID, Document, _tester, ReportDeskSecurity.SecurityModes.Read);
			Assert.AreEqual("Report O'Brien", read.Title);
			Assert.AreEqual("admin", ReportDeskData.GetAttribute(read, "Created By", _admin).Value);
			CollectionAssert.AreEqual(content, ReportDeskData.GetBlob(read.BlobID, Document, _tester).GetBinaryData(BlobPassword));
			// The node is expected to carry four security entries once the read mask has been
			// applied.
			Assert.AreEqual(4, ReportDeskData.GetSecurity(read, _admin).Count);
			// The path joins the titles from the top folder down to the node with a backslash.
			Assert.AreEqual("From\\Report O'Brien", ReportDeskData.GetPathToRoot(read, _admin));

			byte[] changed = Encoding.UTF8.GetBytes("changed report");
			ReportDeskBlob stored = ReportDeskData.GetBlob(read.BlobID, Document, _admin);
			// The stored blob gets new data, is written back with UpdateBlob, and is then read
			// back as tester to see the change.
			stored.SetBinaryData(ReportDeskBlob.MediaTypes.StreamingCompressedBuffer, changed);
			ReportDeskData.UpdateBlob(stored, _admin);
			CollectionAssert.AreEqual(changed, ReportDeskData.GetBlob(read.BlobID, Document, _tester).GetBinaryData(BlobPassword));

			read.Move(to.NodeID);
			// The move is checked only after UpdateNode writes it: the old folder must be empty
			// and the new one must hold just this node.
			ReportDeskData.UpdateNode(read, _admin);
			Assert.AreEqual(0, ReportDeskData.GetChildNodes(from.NodeID, _admin, ReportDeskSecurity.SecurityModes.Read).Count);
			List<ReportDeskNode> moved = ReportDeskData.GetChildNodes(to.NodeID, _tester, ReportDeskSecurity.SecurityModes.Read);
			Assert.AreEqual(1, moved.Count);
			Assert.AreEqual(doc.NodeID, moved[0].NodeID);

			// Removing the node must also remove its blob, its security rows and its attribute
			// values, which the checks below test by ID.
			ReportDeskData.RemoveNode(doc.NodeID, Document, _admin);
			Assert.IsFalse(ReportDeskData.Exists(doc.NodeID, Document, _admin, ReportDeskSecurity.SecurityModes.Read));
			Assert.Throws<Exception>(() => ReportDeskData.GetBlob(blob.BlobID, Document, _admin));
			Assert.AreEqual(0, ReportDeskDatabase.Count("SELECT COUNT(*) FROM lasAG_HTREESEC WHERE NodeID=@id", new MySqlParameter("@id", doc.NodeID)));
			Assert.AreEqual(0, ReportDeskDatabase.Count("SELECT COUNT(*) FROM lasAG_HTREEATTRVALUE WHERE NodeID=@id", new MySqlParameter("@id", doc.NodeID)));
		}

		[Test]
		public void NodeSecurity_LimitsWhatAUserSeesAndChanges()
		{
			ReportDeskNode parent = NewNode(Folder, 0, "Secured");
			ReportDeskData.AddNode(parent, _admin);
			// An all-zero mask is treated as everyone; bit3 is bit value 4, which tester, holding
			// 2, does not have.
			int[] everyone = new int[9];
			int[] bit3 = { 4, 0, 0, 0, 0, 0, 0, 0, 0 };
			ReportDeskNode open = NewNode(Document, parent.NodeID, "Open");
			ReportDeskNode closed = NewNode(Document, parent.NodeID, "Closed");
			// Of the four masks, the first decides reading here: open's is everyone and closed's
			// is bit value 4. The rest are bit value 4 for both nodes, so tester may neither
			// remove nor update open.
			ReportDeskData.AddNode(open, _admin, everyone, bit3, bit3, bit3);
			ReportDeskData.AddNode(closed, _admin, bit3, bit3, bit3, bit3);

			List<ReportDeskNode> seen = ReportDeskData.GetChildNodes(parent.NodeID, _tester, ReportDeskSecurity.SecurityModes.Read);
			Assert.AreEqual(1, seen.Count);
			Assert.AreEqual("Open", seen[0].Title);
			Assert.AreEqual(2, ReportDeskData.GetChildNodes(parent.NodeID, _admin, ReportDeskSecurity.SecurityModes.Read).Count);
			Assert.Throws<Exception>(() => ReportDeskData.GetNode(closed.NodeID, Document, _tester, ReportDeskSecurity.SecurityModes.Read));
			Assert.Throws<Exception>(() => ReportDeskData.RemoveNode(open, _tester));
			Assert.Throws<Exception>(() => ReportDeskData.UpdateNode(open, _tester));

			// Widening closed's read mask to 6 adds bit value 2, so tester now sees both children.
			ReportDeskData.ApplySecurity(closed, _admin, ReportDeskSecurity.SecurityModes.Read, new int[] { 6, 0, 0, 0, 0, 0, 0, 0, 0 });
			Assert.AreEqual(2, ReportDeskData.GetChildNodes(parent.NodeID, _tester, ReportDeskSecurity.SecurityModes.Read).Count);

			// Any seed other than the publishing one gives a user that is not valid, and the data
			// layer refuses to add a node for it.
			ReportDeskUser outsider = ReportDeskUser.generatePublishingUser("not the seed", "x", "y");
			Assert.IsFalse(outsider.isValidUser);
			Assert.Throws<Exception>(() => ReportDeskData.AddNode(NewNode(Folder, 0, "No"), outsider));
		}

		[Test]
		public void Licence_MustBeInForce()
		{
			// With yesterday as the expiry date, the licence check throws before anything is
			// written.
			ReportDeskDatabase.SetLicenceExpiry(DateTime.Today.AddDays(-1));
			Exception e = Assert.Throws<Exception>(() => ReportDeskData.AddNode(NewNode(Folder, 0, "Late"), _admin));
			Assert.AreEqual("The licence has expired.", e.Message);

			// After this system row is deleted the add fails as well; the count then shows that
			// neither folder was written.
			ReportDeskDatabase.Execute("DELETE FROM lasAG_SYSTEM WHERE KEY_ID='AGSXM-9999-011-001'");
			Assert.Throws<Exception>(() => ReportDeskData.AddNode(NewNode(Folder, 0, "Unlicensed"), _admin));
			Assert.AreEqual(0, ReportDeskDatabase.Count("SELECT COUNT(*) FROM lasAG_HTREE WHERE Title IN ('Late','Unlicensed')"));
		}

		[Test]
		public void ValidatedUser_CarriesProfileMaskAndToken()
		{
			Assert.AreEqual("Editors", _tester.Profile);
			Assert.AreEqual(2, _tester.SecurityMask[0]);
			Assert.IsFalse(_tester.isAdmin);
			Assert.IsTrue(_admin.isAdmin);
			Assert.AreEqual("Guest", _admin.Profile);

			// extractInfo needs the extraction key set, while ToToken sets the generation key from
			// ReportDeskQueries itself.
			TokenGenerator.TokenExtractionPassword = "TOKEN_EXTRACTION_PASSWORD_PLACEHOLDER";
			string user = null, profile = null, secMask = null, hash = null;
			int timeout = 0;
			long created = 0;
			TokenGenerator.extractInfo(_tester.ToToken(), ref user, ref profile, ref secMask, ref timeout, ref created, ref hash);
			Assert.AreEqual("tester", user);
			// The mask travels in the token as its nine elements joined by commas.
			Assert.AreEqual("2,0,0,0,0,0,0,0,0", secMask);
			Assert.IsTrue(ReportDeskSystem.validateHashedPassword("tester", hash));
			// The hash carried in the token is accepted, and a hash of some other value is
			// refused.
			Assert.IsFalse(ReportDeskSystem.validateHashedPassword("tester", ReportDeskCommon.HashValue("TESTER.wrong")));

			Exception e = Assert.Throws<Exception>(() => new ReportDeskUser("tester", "wrong"));
			Assert.AreEqual("The password is invalid.", e.Message);
			e = Assert.Throws<Exception>(() => new ReportDeskUser("nobody", "secret"));
			Assert.AreEqual("The user was not found.", e.Message);
		}

		[Test]
		public void StoredUserDetails_ChangedOutsideAreRefused()
		{
			// Changing the stored profile directly in the database must make sign-on fail; finally
			// restores Editors so the other tests can still sign tester on.
			ReportDeskDatabase.Execute("UPDATE lasAG_SYSTEM SET DAT_TEXT3='Administrators' WHERE KEY_ID='AGUSR-DEF-tester'");
			try
			{
				Exception e = Assert.Throws<Exception>(() => new ReportDeskUser("tester", "secret"));
				Assert.AreEqual("The stored user details are corrupt.", e.Message);
			}
			finally
			{
				ReportDeskDatabase.Execute("UPDATE lasAG_SYSTEM SET DAT_TEXT3='Editors' WHERE KEY_ID='AGUSR-DEF-tester'");
			}
		}
			[Test]
		public void PasswordChange_FollowsTheUsersRules()
		{
			// The failed attempts below are each stopped by a different check in turn: the current
			// password, a four-character minimum, this user's six-character minimum, and then
			// complexity.
			ReportDeskDatabase.AddUser("changer", "first1", "Editors", "{PX}{PM}{PL:06}");
			ReportDeskUser changer = new ReportDeskUser("changer", "first1");

			Exception e = Assert.Throws<Exception>(() => ReportDeskSystem.changeUserPassword(changer, "wrong", "Second22"));
			Assert.AreEqual("The current password is invalid.", e.Message);
			e = Assert.Throws<Exception>(() => ReportDeskSystem.changeUserPassword(changer, "first1", "Ab1"));
			Assert.AreEqual("The password must be at least 4 characters long.", e.Message);
			e = Assert.Throws<Exception>(() => ReportDeskSystem.changeUserPassword(changer, "first1", "Ab1cd"));
			Assert.AreEqual("The password must be at least 6 characters long.", e.Message);
			e = Assert.Throws<Exception>(() => ReportDeskSystem.changeUserPassword(changer, "first1", "onlylower"));
			Assert.AreEqual("The password is not complex enough.", e.Message);

			// After a successful change only the new password signs on, and no further change is
			// required.
			ReportDeskSystem.changeUserPassword(changer, "first1", "Second22");
			Assert.AreEqual("Editors", new ReportDeskUser("changer", "Second22").Profile);
			Assert.Throws<Exception>(() => new ReportDeskUser("changer", "first1"));
			Assert.IsFalse(ReportDeskSystem.isPasswordChangeRequired(changer));
		}

		[Test]
		public void ServerSessions_AreCountedPerComputer()
		{
			// Registering host-a again replaces its count of 2 with 5 rather than adding to it, so
			// the total goes from 3 to 6 and two computers are listed.
			ReportDeskSystem.registerServerSessionConnection("host-a", 2, 20);
			ReportDeskSystem.registerServerSessionConnection("host-b", 1, 20);
			Assert.AreEqual(3, ReportDeskSystem.getTotalSessionsRunning());
			ReportDeskSystem.registerServerSessionConnection("host-a", 5, 20);
			Assert.AreEqual(6, ReportDeskSystem.getTotalSessionsRunning());
			Assert.AreEqual(2, ReportDeskSystem.getServerInformation().Count);

			ReportDeskSystem.fireServerHeartBeat("host-a");
			// A heartbeat for a computer that never registered throws.
			Assert.Throws<Exception>(() => ReportDeskSystem.fireServerHeartBeat("host-unknown"));

			// Without the serial row the count throws; once a serial ending in 00025 is stored
			// under that key, 25 is read back.
			Assert.Throws<Exception>(() => ReportDeskSystem.getSerializedSessionCount());
			ReportDeskDatabase.Execute("INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_TEXT1) VALUES ('AGSXM-9999-011-003', @serial)",
				new MySqlParameter("@serial", new string('0', 85) + "00025"));
			Assert.AreEqual(25, ReportDeskSystem.getSerializedSessionCount());
		}
	}
}
