/*
 * NUnit tests for UserImport that log on once, share one UserImport object across all tests and
 * log off at the end. They expect a product named ss4 that has users, a profile named guest and at
 * least one remote group to exist. NunitProduct and NunitProfile serve as names that must not
 * exist. Because the object is shared, each test that reads users loads them again first.
 */
using System;
using Agora.Setup;

using System.Collections.Specialized;
using NUnit.Framework;
using Agora.Gateway;
using Agora.Engine;

namespace Agora.Setup
{
	[TestFixture]
	public class UserImportTests
	{
		SetupMain app								= null;
		UserImport oUserImport						= null;

		public void logon()
		{
			string err									= "";
			string usr									= "system";
			string pwd									= "";
			app.logon(usr, pwd, ref err);
			
		}
		

		/// <summary>
		/// Runs once before all tests. The UserImport object comes from the logged-on session, so
		/// logon must come before getUserImportObject.
		/// </summary>
		[OneTimeSetUp] 
		public void constructor()
		{
			string err = "";

			app = new SetupMain(ref err);
			app = Agora.Setup.Tests.SetupSession.Open(); // behind the licence gate, on a local engine session
			Assert.AreEqual(err, "");
			this.logon();
			
			oUserImport = app.getUserImportObject(ref err);
			Assert.AreEqual(err, "");
		}

		[OneTimeTearDown] 
		public void dispose()
		{
			string err = "";
			app.logoff(ref err);
		}

		[Test]
		public void getProductList()
		{
			Agora.Engine.csDtoProductItem[] products = oUserImport.getProductList();
			Assert.IsNotNull(products);
			Assert.IsTrue(products.Length > 0);
		}

		[Test]
		public void getUserProfileList()
		{
			Agora.Engine.csDtoUserProfileItem[] profiles = oUserImport.getUserProfileList();
			Assert.IsNotNull(profiles);
			Assert.IsTrue(profiles.Length > 0);
		}

		/// <summary>
		/// profileList is filled only by loadImportedUsers, so a non-zero count depends on an
		/// earlier load on the shared object.
		/// </summary>
		[Test]
		public void getUserProfileStringCollection()
		{
			StringCollection profiles = oUserImport.getUserProfileStringCollection();
			Assert.IsNotNull(profiles);
			Assert.IsTrue(profiles.Count > 0);
		}

		[Test]
		public void getUserProfile()
		{
			string err									= "";
			Agora.Engine.csDtoUserProfileItem profile	= oUserImport.getProfileItem("guest", ref err);

			Assert.IsTrue(err == "");
			Assert.IsNotNull(profile);
			Assert.IsTrue(profile.Code.ToLower() == "guest".ToLower());
		}

		/// <summary>
		/// For a missing profile, getProfileItem returns null and puts a translated message in err.
		/// </summary>
		[Test]
		public void getNonExistantUserProfile()
		{
			string err									= "";
			Agora.Engine.csDtoUserProfileItem profile	= oUserImport.getProfileItem("NunitProfile", ref err);

			Assert.IsFalse(err == "");
			Assert.IsNull(profile);
		}


		[Test]
		public void getRemoteGroups()
		{
			string err											= "";
			Agora.Engine.csDtoUserRemoteSecGroupItem[] remote = oUserImport.getRemoteGroupList(ref err);

			Assert.IsTrue(err == "");
			Assert.IsNotNull(remote);
			Assert.IsTrue(remote.Length > 0);
		}

		[Test]
		public void loadImportedUsers()
		{
			string err = "";
			oUserImport.loadImportedUsers("ss4", ref err);

			Assert.IsTrue(err == "");
		}


		[Test]
		public void loadInvalidImportedUsers()
		{
			string err = "";
			oUserImport.loadImportedUsers("NunitProduct", ref err);
			Assert.IsFalse(err == "");
		}


		[Test]
		public void getAllImportedUsers()
		{
			string err = "";
			oUserImport.loadImportedUsers("ss4", ref err);
			Assert.IsTrue(err == "");

			UserImportItem[] users = oUserImport.getUserList(ref err);
			Assert.IsTrue(err == "");
			Assert.IsNotNull(users);
			Assert.IsTrue(users.Length > 0);
		}

		/// <summary>
		/// A failed load still clears userList before it checks the product, so getUserList returns
		/// an empty array. err keeps the load's message because getUserList writes err only on
		/// failure.
		/// </summary>
		[Test]
		public void getInvalidAllImportedUsers()
		{
			string err = "";
			oUserImport.loadImportedUsers("NunitProduct", ref err);
			Assert.IsFalse(err == "");

			UserImportItem[] users = oUserImport.getUserList(ref err);
			Assert.IsFalse(err == "");
			Assert.IsNotNull(users);
			Assert.IsTrue(users.Length == 0);
		}
		


		[Test]
		public void getAllSelectedUsers()
		{
			string err = "";
			oUserImport.loadImportedUsers("ss4", ref err);
			Assert.IsTrue(err == "");

			UserImportItem[] users = oUserImport.getSelectedImportedUsers(ref err);
			Assert.IsTrue(err == "");
			Assert.IsNotNull(users);

		}

		[Test]
		public void getInvalidAllSelectedUsers()
		{
			string err = "";
			oUserImport.loadImportedUsers("NunitProduct", ref err);
			Assert.IsFalse(err == "");

			UserImportItem[] users = oUserImport.getSelectedImportedUsers(ref err);
			Assert.IsFalse(err == "");
			Assert.IsNotNull(users);
			Assert.IsTrue(users.Length == 0);
		}
			

		/// <summary>
		/// Clears every IsSelected flag and writes the items back, so the selected filter must
		/// return nothing; for example, five loaded users give zero selected.
		/// </summary>
		[Test]
		public void setSelectedUsers()
		{
			string err = "";
			oUserImport.loadImportedUsers("ss4", ref err);
			Assert.IsTrue(err == "");

			UserImportItem[] users = oUserImport.getUserList(ref err);
			Assert.IsTrue(err == "");
			Assert.IsNotNull(users);
			Assert.IsTrue(users.Length > 0);

			for (int i=0; i < users.Length; i++)
			{
				users[i].IsSelected = false;
			}
			oUserImport.setSelectedImportedUsers(users);

			users = oUserImport.getSelectedImportedUsers(ref err);
			Assert.IsTrue(err == "");
			Assert.IsNotNull(users);
			Assert.IsTrue(users.Length == 0);
		}
		
		
	}
}
