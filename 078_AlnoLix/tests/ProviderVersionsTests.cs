/*
 * Checks how ProviderVersions.Singleton maps a database version to its versioned driver folder,
 * and how it takes the root path from a provider assembly path. Both tests share the singleton, so
 * a RootPath set in one test carries over; the first test resets it to null so that it gets
 * relative folders.
 */
using AlnoLix.Global;
using Dorveren.BI.Repository.Sso;
using NUnit.Framework;

namespace AlnoLix.ServerLibrary.Tests
{
	[TestFixture]
	public class ProviderVersionsTests
	{
		[Test]
		public void VersionFolder_IsTheRangeTheDatabaseVersionBelongsTo()
		{
			ProviderVersions versions = ProviderVersions.Singleton;
			versions.RootPath = null;

			// 1.3 maps to folder 1.0, and 1.4 through 1.9 map to 1.4, so each folder covers the
			// versions up to the next range. 0.9 lies below every range and gives null.
			Assert.AreEqual(@"Provider\Ldap\1.0", versions.GetVersionFolder(new DatabaseVersion(1, 3, 0, 0), "Ldap"));
			Assert.AreEqual(@"Provider\Ldap\1.4", versions.GetVersionFolder(new DatabaseVersion(1, 4, 0, 0), "Ldap"));
			Assert.AreEqual(@"Provider\Ldap\1.4", versions.GetVersionFolder(new DatabaseVersion(1, 9, 0, 0), "Ldap"));
			Assert.AreEqual(@"Provider\Ldap\1.11", versions.GetVersionFolder(new DatabaseVersion(2, 0, 0, 0), "Ldap"));
			Assert.IsNull(versions.GetVersionFolder(new DatabaseVersion(0, 9, 0, 0), "Ldap"));
			Assert.AreEqual("1.11", ((ProviderVersion)versions.Current).SourceFolder);
		}

		[Test]
		public void RootPath_IsTakenFromAProviderPath()
		{
			ProviderVersions versions = ProviderVersions.Singleton;

			// The root is everything before \Provider\, kept with its trailing separator. Later
			// folders are combined under it.
			versions.SetRootPathFromProvider(@"C:\App\Provider\Ldap\1.11\Ldap.dll");
			Assert.AreEqual(@"C:\App\", versions.RootPath);
			// 1.10 has its own folder, separate from the 1.4 range and from 1.11.
			Assert.AreEqual(@"C:\App\Provider\Ldap\1.10", versions.GetVersionFolder(new DatabaseVersion(1, 10, 0, 0), "Ldap"));

			// With nothing before \Provider\ there is no root, and RootPath becomes null.
			versions.SetRootPathFromProvider(@"\Provider\Ldap\1.11\Ldap.dll");
			Assert.IsNull(versions.RootPath);
		}
	}
}
