/*
 * Runs against a newly created test database. It checks that a user under the {PX} rule cannot
 * change to a password made only of lower-case letters and digits. It also checks that a security
 * view stored on the last bit of the first mask segment shows up both in the view's own mask and
 * in the mask of a user given that view.
 */
using System;
using Agora.ReportDesk.Data;
using MySqlConnector;
using NUnit.Framework;

namespace Agora.ReportDesk.Data.Tests
{
	/// <summary>
	/// The password complexity rule and a security view on the last bit of a segment.
	/// </summary>
	[TestFixture]
	public class PasswordRuleAndSecurityViewTests
	{
		[OneTimeSetUp]
		public void CreateDatabase()
		{
			ReportDeskDatabase.Create();
		}

		[Test]
		public void PasswordChange_RefusesOnlyLowercaseAndDigitsUnderTheComplexityRule()
		{
			ReportDeskDatabase.AddUser("weak", "first1", "Editors", "{PX}");
			ReportDeskUser weak = new ReportDeskUser("weak", "first1");

			Exception e = Assert.Throws<Exception>(() => ReportDeskSystem.changeUserPassword(weak, "first1", "lower123"));
			Assert.AreEqual("The password is not complex enough.", e.Message);
		}

		[Test]
		public void SecurityViewOnBit32_IsInItsMaskAndTheUsers()
		{
			string key = "AGSECV-1-0032";
			ReportDeskDatabase.Execute("INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES (@key, 1, 'Reviewers')", new MySqlParameter("@key", key));
			ReportDeskDatabase.Execute("INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG, DAT_TEXT1) VALUES (@key, 0, 'U]tester~~')", new MySqlParameter("@key", key + "-01"));
			ReportDeskDatabase.Execute("INSERT INTO lasAG_SYSTEM (KEY_ID, DAT_LONG) VALUES (@key, -1)", new MySqlParameter("@key", key + "-99"));

			// Bit 32 is the top bit of element 0, 1 << 31, which is negative as an int; tester
			// keeps bit value 2 from its profile alongside it.
			Assert.AreEqual(1 << 31, ReportDeskSystem.getSecurityViewMask("Reviewers")[0]);
			Assert.AreEqual(2 | (1 << 31), new ReportDeskUser("tester", "secret").SecurityMask[0]);
		}
	}
}
