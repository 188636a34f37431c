using System;
using System.IO;
using Agora.ReportDesk.Data;
using LansaRio.Security.Common;
using NUnit.Framework;

namespace Agora.ReportDesk.Data.Tests
{
	/// <summary>
	/// A Report Desk logon under global security: Global.config (in the machine-wide data folder)
	/// names this folder, where the security service's client libraries stand, and the security
	/// service's user is mapped to a Report Desk user through its Vision user property.
	/// </summary>
	[TestFixture]
	public class GlobalLogonTests
	{
		private readonly string _dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "LansaRio");

		[OneTimeSetUp]
		public void CreateDatabaseAndConfig()
		{
			Assume.That(Directory.Exists(_dir), Is.False, "a security service is installed here");
			ReportDeskDatabase.Create();
			Directory.CreateDirectory(Path.Combine(_dir, "Security"));
			string plugins = Path.GetDirectoryName(typeof(GlobalUsers).Assembly.Location);
			File.WriteAllText(Path.Combine(_dir, "Security", "Global.config"), "<config><plugindir>" + plugins + "</plugindir></config>");
		}

		[OneTimeTearDown]
		public void RemoveConfig()
		{
			if (File.Exists(Path.Combine(_dir, "Security", "Global.config")))
				Directory.Delete(_dir, true);
		}

		[Test]
		public void GlobalUser_ReachesTheMappedReportDeskUser()
		{
			User global = new User(new SecurityId(), "greta");
			global.Properties["vision.user.userID"].Value = "tester";
			GlobalUsers.Instance.AddUser(global, "greta-pw");

			ReportDeskUser user = new ReportDeskUser("greta", "greta-pw", false, LogonMode.IsGlobal);
			Assert.AreEqual("tester", user.UserName);
			Assert.AreEqual("Editors", user.Profile);
			Assert.AreEqual(2, user.SecurityMask[0]);

			// a refused sign-on maps to no Report Desk user
			Exception e = Assert.Throws<Exception>(() => new ReportDeskUser("greta", "secret", false, LogonMode.IsGlobal));
			Assert.AreEqual("The user was not found.", e.Message);
		}
	}
}
