/*
 * Exercises the user-profile object from a logged-on SetupMain session against a live engine:
 * listing, reading, adding, updating and deleting profiles, plus per-product user lists and table
 * lists. Calls report failure only through a ref string that stays empty on success, so every test
 * asserts on that string rather than catching exceptions. The fixture logs on once, shares one
 * session and profile object across all tests, and deletes the "NunitProfile" code before and
 * after the run. Tests that create that profile delete it again themselves. The tests rely on a
 * "guest" profile already existing.
 */
using System;
using Agora.Engine;
using Agora.Setup;
using NUnit.Framework;
using System.Windows.Forms;

namespace Agora.Setup
{
	[TestFixture]
	[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Maintainability", "CA1506:AvoidExcessiveClassCoupling")]	
	public class UserProfileTests
	{
		SetupMain app = null;
		UserProfile oUserProfile = null;

		/// <summary>
		/// Logs on as the system account with an empty password; err is discarded here, so a failed
		/// logon only shows up as errors in later calls.
		/// </summary>
		public void logon()
		{
			string err = "";
			string us = "system";
			string ps = "";
			app.logon(us,ps,ref err);
		}

		[OneTimeSetUp]
		public void constructor()
		{

			string err = "";
			app = new SetupMain(ref err);
			app = Agora.Setup.Tests.SetupSession.Open(); // behind the licence gate, on a local engine session
			Assert.AreEqual(err,"");
			logon();
			oUserProfile = app.getUserProfileObject(ref err);
			Assert.AreEqual(err,"");
			// Removes a profile left by an earlier interrupted run; err is not asserted because
			// deleting a missing profile reports an error (see removeNonExistantUserProfile).
			oUserProfile.deleteUserProfile("NunitProfile", ref err);

	
		}

		[OneTimeTearDown]
		public void dispose()
		{
			string err = "";
			
			oUserProfile.deleteUserProfile("NunitProfile", ref err);
			app.logoff(ref err);
		}

		[Test]
		public void getUserProfileList()
		{
			string err = "";
			csDtoUserProfileItem[] items = oUserProfile.getProfileList(ref err);
			Assert.IsTrue(err == "");
			Assert.IsNotNull(items);
			Assert.IsTrue(items.Length > 0);

		}

		[Test]
		public void getUserProfile()
		{
			string err = "";
			csDtoUserProfileItem item = oUserProfile.getProfile("guest", ref err);
			Assert.IsTrue(err == "");
			Assert.IsNotNull(item);
			// Both sides are lowercased, so a stored code of "Guest" still matches the "guest"
			// request.
			Assert.IsTrue(item.Code.ToLower() == "guest".ToLower());
		}
		[Test]
		public void getNonExistantUserProfile()
		{
			string err = "";
			// Relies on NunitProfile being absent: a missing code must give a non-empty err and a
			// null item.
			csDtoUserProfileItem item = oUserProfile.getProfile("NunitProfile", ref err);
			Assert.IsFalse(err == "");
			Assert.IsNull(item);
		}

		[Test]
		public void getFentenoUserList()
		{
			string err = "";
			string[] rUser =null;
			string[] lUser=null;
			// Both arrays come back through ref parameters and must be non-empty for "SS4".
			oUserProfile.getProductUserLists("SS4",  ref rUser, ref lUser, ref err);
			Assert.IsTrue(err == "");
			Assert.IsNotNull(rUser);
			Assert.IsNotNull(lUser);
			Assert.IsTrue(rUser.Length > 0);
			Assert.IsTrue(lUser.Length > 0);
		}
		[Test]
		public void getInvalidFentenoUserList()
		{
			string err = "";
			string[] rUser =null;
			string[] lUser=null;
			// For an unknown product the call still hands back both arrays, empty rather than
			// null, alongside the error.
			oUserProfile.getProductUserLists("NunitFenteno",  ref rUser, ref lUser, ref err);
			Assert.IsFalse(err == "");
			Assert.IsNotNull(rUser);
			Assert.IsNotNull(lUser);
			Assert.IsTrue(rUser.Length == 0);
			Assert.IsTrue(lUser.Length == 0);
		}
	
		[Test]
		public void getTableList()
		{
			string err = "";
			csDtoTableItem[] tables = oUserProfile.getCompleteTableList("ss4", ref err);
			Assert.IsTrue(err == "");
			Assert.IsNotNull(tables);
			Assert.IsTrue(tables.Length > 0);


		}

		[Test]
		public void getInvalidTableList()
		{
			string err = "";
			csDtoTableItem[] tables = oUserProfile.getCompleteTableList("NunitFenteno", ref err);
			Assert.IsFalse(err == "");
			// Unlike the user lists, a failed table lookup returns null rather than an empty
			// array.
			Assert.IsNull(tables);
		}

		[Test]
		public void addUserProfile()
		{
			string err = "";
			csDtoUserProfileItem item = oUserProfile.getProfile("Guest", ref err);
			Assert.IsTrue(err == "");
			// Only the code is changed, so the new profile is a copy of Guest's other settings.
			item.Code = "NunitProfile";
			oUserProfile.addUserProfile(item, ref err);
			Assert.IsTrue(err == "");
			item = oUserProfile.getProfile("NunitProfile",ref err);
			Assert.IsTrue(err == "");
			Assert.IsTrue (item.Code == "NunitProfile");
			oUserProfile.deleteUserProfile("NunitProfile", ref err);

		}
		[Test]
		public void addExisitngUserProfile()
		{
			string err = "";
			csDtoUserProfileItem item = oUserProfile.getProfile("Guest", ref err);
			Assert.IsTrue(err == "");
			item.Code = "NunitProfile";
			oUserProfile.addUserProfile(item, ref err);
			Assert.IsTrue(err == "");
			// Adding the same code a second time must fail; the first add's err must be empty for
			// this check to mean anything.
			oUserProfile.addUserProfile(item, ref err);
			Assert.IsFalse(err == "");
			oUserProfile.deleteUserProfile("NunitProfile", ref err);
		}
		[Test]
		public void removeUserProfile()
		{
			string err = "";
			csDtoUserProfileItem item = oUserProfile.getProfile("Guest", ref err);
			Assert.IsTrue(err == "");
			item.Code = "NunitProfile";
			oUserProfile.addUserProfile(item, ref err);
			Assert.IsTrue(err == "");
			oUserProfile.deleteUserProfile(item.Code, ref err);
			Assert.IsTrue(err == "");
			// A profile that has been deleted must no longer be readable.
			oUserProfile.getProfile(item.Code,ref err);
			Assert.IsFalse(err == "");
		}
		[Test]
		public void removeNonExistantUserProfile()
		{
			string err = "";
			oUserProfile.deleteUserProfile("NunitProfile", ref err);
			Assert.IsFalse(err == "");
		}

		[Test]
		public void modifyUserProfile()
		{
			string err = "";
			csDtoUserProfileItem item = oUserProfile.getProfile("Guest", ref err);
			Assert.IsTrue(err == "");
			item.Code = "NunitProfile";
			oUserProfile.addUserProfile(item, ref err);
			Assert.IsTrue(err == "");
			item.Description = "Modified Description";
			oUserProfile.updateUserProfile(item, ref err);
			// The engine's error text is passed as the assertion message so a failure shows it.
			Assert.IsTrue(err == "", err);
			item = oUserProfile.getProfile(item.Code,ref err);
			Assert.IsTrue(err == "", err);
			Assert.IsTrue(item.Description == "Modified Description");
			oUserProfile.deleteUserProfile("NunitProfile", ref err);
		}
		[Test]
		public void modifyNonExistantUserProfile()
		{
			string err = "";
			csDtoUserProfileItem item = oUserProfile.getProfile("Guest", ref err);
			Assert.IsTrue(err == "");
			item.Code = "NunitProfile";
			Assert.IsTrue(err == "");
			item.Description = "Modified Description";
			// No add precedes this call, so the update targets a code that does not exist and must
			// report an error.
			oUserProfile.updateUserProfile(item, ref err);
			Assert.IsFalse(err == "");
			item = oUserProfile.getProfile(item.Code,ref err);
			Assert.IsFalse(err == "");
			Assert.IsNull(item);
			// Cleanup only; its err is not checked.
			oUserProfile.deleteUserProfile("NunitProfile", ref err);
		}
	}
}
