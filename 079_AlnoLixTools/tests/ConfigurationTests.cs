/*
 * Exercises repository configurations in fresh folders under the test machine data path: a
 * registration's fields written by Save and read back, a name clash refused whatever its case,
 * Merge combining linked configurations into a read-only result, a service configuration stored as
 * a registry value, and the parsing of log filter ID lists.
 */
using System;
using System.IO;
using System.Linq;
using AlnoLix.Tools.Configuration;
using Microsoft.Win32;
using NUnit.Framework;

namespace AlnoLix.Tools.Tests
{
	[TestFixture]
	public class ConfigurationTests
	{
		/// <summary>
		/// Each call makes a folder with a random GUID name, so files saved by one test never show
		/// up in another.
		/// </summary>
		private static string NewFolder()
		{
			string folder = Path.Combine(TestEnvironment.MachineDataPath, Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			return folder;
		}

		[Test]
		public void Registration_SavedAndReadBack()
		{
			string folder = NewFolder();
			IRepositoryConfiguration configuration = DWCoreConfiguration.Singleton.LoadConfiguration(ConfigurationScope.Global, folder);
			IRepositoryRegistration registration = ConfigurationFactory.CreateRegistration("Sales",
				ConfigurationFactory.CreateDatabase("primary", DatabaseProviderType.SqlClient));
			registration.Description = "Sales repository";
			registration.Tenant = "north";
			registration.PortNumber = 8085;
			registration.Database.ConnectionString = "Server=127.0.0.1;Database=sales";
			registration.IsDefault = true;
			registration.DefaultProject = Guid.NewGuid();
			registration.DefaultProjectName = "Budget";
			configuration.Registrations.Add(registration);
			configuration.Save();

			IRepositoryConfiguration reread = DWCoreConfiguration.Singleton.LoadConfiguration(ConfigurationScope.Global, folder);
			// Looked up as "sales" though saved as "Sales", so the registration indexer must
			// ignore case.
			IRepositoryRegistration loaded = reread.Registrations["sales"];

			Assert.IsNotNull(loaded);
			Assert.AreEqual("Sales repository", loaded.Description);
			Assert.AreEqual("north", loaded.Tenant);
			Assert.AreEqual(8085, loaded.PortNumber);
			Assert.AreEqual(DatabaseProviderType.SqlClient, loaded.Database.Type);
			Assert.AreEqual("Server=127.0.0.1;Database=sales", loaded.Database.ConnectionString);
			Assert.IsTrue(loaded.IsDefault);
			Assert.AreEqual(registration.DefaultProject, loaded.DefaultProject);
			Assert.AreEqual("Budget", loaded.DefaultProjectName);
			// The test never sets authentication systems, yet the loaded registration must list
			// Guid.Empty as its only one.
			CollectionAssert.AreEqual(new[] { Guid.Empty }, loaded.AuthenticationSystems);
			Assert.AreEqual(registration.Applications.Count, loaded.Applications.Count);
		}

		[Test]
		public void Registration_WithANameInUse_IsRefused()
		{
			IRepositoryConfiguration configuration = DWCoreConfiguration.Singleton.LoadConfiguration(ConfigurationScope.Global, NewFolder());
			configuration.Registrations.Add(ConfigurationFactory.CreateRegistration("Finance", ConfigurationFactory.CreateDatabase("primary", DatabaseProviderType.OleDB)));

			// Differs from "Finance" only in case, so the name comparison on Add must ignore case
			// too.
			Assert.Throws<CommonObjectStoreAlreadyExistException>(() =>
				configuration.Registrations.Add(ConfigurationFactory.CreateRegistration("FINANCE", ConfigurationFactory.CreateDatabase("primary", DatabaseProviderType.OleDB))));
		}

		[Test]
		public void Merge_FollowsLinks_AndIsReadOnly()
		{
			string linkedFolder = NewFolder();
			IRepositoryConfiguration linked = DWCoreConfiguration.Singleton.LoadConfiguration(ConfigurationScope.Global, linkedFolder);
			linked.Registrations.Add(ConfigurationFactory.CreateRegistration("Linked", ConfigurationFactory.CreateDatabase("primary", DatabaseProviderType.OleDB)));
			linked.Save();

			IRepositoryConfiguration root = DWCoreConfiguration.Singleton.LoadConfiguration(ConfigurationScope.Global, NewFolder());
			root.Registrations.Add(ConfigurationFactory.CreateRegistration("Own", ConfigurationFactory.CreateDatabase("primary", DatabaseProviderType.OleDB)));
			root.Links.Add(new Link("ToLinked", null, linked));

			IRepositoryConfiguration merged = root.Merge();

			CollectionAssert.AreEquivalent(new[] { "Own", "Linked" }, merged.Registrations.Select(r => r.Name).ToArray());
			// Merge must leave the root with just its own registration while the merged result
			// also holds the linked one.
			Assert.AreEqual(1, root.Registrations.Count);
			Assert.Throws<ReadonlyConfigurationException>(() => merged.Save());
		}

		[Test]
		public void ServiceConfiguration_DescriptionWithSemicolon_SavedAndReadBack()
		{
			// The value is a ';'-separated list whose first field becomes Source and whose second
			// field becomes Description, as the asserts below check.
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(@"Software\TORVODEX AG\DecisionWare Common Object Store Administration\Service Configurations"))
				key.SetValue("Svc", "http://svc;old;;;");
			DWCoreConfiguration.Singleton.Refresh();
			IRepositoryConfiguration service = DWCoreConfiguration.Singleton.Configurations.Single(c => c.Name == "Svc");
			Assert.AreEqual("old", service.Description);
			// A description that itself holds ';' must come back whole after Save and Refresh,
			// together with the source and the admin user name.
			service.Description = "north; south";
			service.SetAdministrationAccess("admin", "secret");
			service.Save();

			DWCoreConfiguration.Singleton.Refresh();
			service = DWCoreConfiguration.Singleton.Configurations.Single(c => c.Name == "Svc");
			Assert.AreEqual("http://svc", service.Source);
			Assert.AreEqual("north; south", service.Description);
			Assert.AreEqual("admin", service.AdminUserName);
		}

		[Test]
		public void LogFilterIDs_ParseRangesAndRejectOtherCharacters()
		{
			var filter = new Filter("Logon", null, AlnoLix.LogAPI.LogLevelType.Info, AlnoLix.LogAPI.LogType.System);
			filter.IDs.DisplayName = "202-204;7;*";

			Assert.AreEqual("202-204;7;*", filter.IDs.DisplayName);
			// Each bad value throws its own type: a letter gives the match exception, the reversed
			// range "9-3" the value exception, and "1-2--3" the invalid ID exception.
			Assert.Throws<DWCoreToolsConfigurationBadLogFilterMatchException>(() => filter.IDs.DisplayName = "1;x");
			Assert.Throws<DWCoreToolsConfigurationBadLogFilterValueException>(() => filter.IDs.DisplayName = "9-3");
			Assert.Throws<DWCoreToolsConfigurationFilterIDInvalidException>(() => filter.IDs.DisplayName = "7;1-2--3");
			// A refused assignment leaves the previous ID list in place.
			Assert.AreEqual("202-204;7;*", filter.IDs.DisplayName);
			filter.IDs.DisplayName = "7;* ";
			// A trailing space is accepted and dropped from the stored text.
			Assert.AreEqual("7;*", filter.IDs.DisplayName);
		}
	}
}
