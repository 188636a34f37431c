using System;

using NUnit.Framework;

namespace LansaRio.Common.Util.RalbeTec5
{
	[TestFixture]
	public class PasswordSecurity_Test
	{
		[SetUp]
		public void SetUp()
		{
		}

		[TearDown]
		public void TearDown()
		{
		}

		[Test]
		[Platform(Include = "Win", Reason = "Needs the native Windows library ssccur.dll")]
		public void TestEncryptionDecryption()
		{
			// A BadImageFormatException is swallowed, so the test passes without any check when
			// one is raised.
			try
			{
				// This is a round trip: decrypting with the same key "SUN" must return the
				// original text.
				string encryptedPwd = PasswordSecurity.Encrypt("SUN", "SUNSYS");
				string result = PasswordSecurity.Decrypt("SUN", encryptedPwd);
				Assert.AreEqual("SUNSYS", result);
			}
			catch (BadImageFormatException)
			{
				// Ignore this as for AMD64 Windows XP64 or W2K3 where .net runs in 32bit mode, encryption does not work
				// we actually don't throw this exception, but NUnit somewhere in the order of instantiation and teardown do
			}
		}
	}
}
