/*
 * NUnit checks for the common helpers. They cover blob compression and read-back, the nine-element
 * security mask test, password coding and decoding with a key, and checking and extracting a
 * password-protected zip. The zip is built with DotNetZip in a temporary folder that is removed
 * afterwards.
 */
using System;
using System.IO;
using System.Text;
using Agora.ReportDesk.Common;
using Ionic.Zip;
using NUnit.Framework;

namespace Agora.ReportDesk.Common.Tests
{
	[TestFixture]
	public class ReportDeskCommonTests
	{
		private const string BlobPassword = "BLOB_SECURITY_PASSWORD_PLACEHOLDER";
		private const string EncryptionPassword = "ENCRYPTION_SECURITY_PASSWORD_PLACEHOLDER";

		[Test]
		public void StreamingCompressedBlob_StoresLessAndGivesTheDataBack()
		{
			byte[] data = Encoding.UTF8.GetBytes(new string('x', 5000) + "end");
			ReportDeskBlob blob = new ReportDeskBlob(100001, ReportDeskBlob.MediaTypes.StreamingCompressedBuffer, data, 0);

			// The input is 5000 copies of one character plus "end", 5003 bytes, so its compressed
			// size must come out smaller.
			Assert.Less(blob.FileSize, data.Length);
			CollectionAssert.AreEqual(data, blob.GetBinaryData(BlobPassword));
			// Reading the data with a key other than the one it was stored under throws.
			Assert.Throws<Exception>(() => blob.GetBinaryData("wrong"));
		}

		[Test]
		public void SecurityMask_GrantsOnSharedBitOrEveryone()
		{
			int[] user = { 2, 0, 0, 0, 0, 0, 0, 0, 0 };
			// Access needs at least one shared bit: 6 holds the bit values 4 and 2, which includes
			// the user's 2, while 4 alone shares nothing with it.
			Assert.IsTrue(ReportDeskSecurity.HasAccess(new int[] { 6, 0, 0, 0, 0, 0, 0, 0, 0 }, user));
			Assert.IsFalse(ReportDeskSecurity.HasAccess(new int[] { 4, 0, 0, 0, 0, 0, 0, 0, 0 }, user));
			Assert.IsTrue(ReportDeskSecurity.HasAccess(new int[9], user), "an empty mask is everyone");
			Assert.IsFalse(ReportDeskSecurity.HasAccess(new int[] { 4 }, user), "a mask of the wrong length grants nothing");

			// This entry's mask holds only bit value 8, in the ninth element, so a user with 2 in
			// the first element is refused; Can answers true for CanModify, the mode given here,
			// and false for Read.
			ReportDeskSecurity sec = new ReportDeskSecurity(100000, 7, ReportDeskSecurity.SecurityModes.CanModify, new int[] { 0, 0, 0, 0, 0, 0, 0, 0, 8 });
			Assert.IsTrue(sec.HasAccess(new int[] { 0, 0, 0, 0, 0, 0, 0, 0, 8 }));
			Assert.IsFalse(sec.HasAccess(user));
			Assert.IsTrue(sec.Can(ReportDeskSecurity.SecurityModes.CanModify));
			Assert.IsFalse(sec.Can(ReportDeskSecurity.SecurityModes.Read));
		}

		[Test]
		public void PasswordCoding_RoundTripsOnlyWithItsKey()
		{
			string coded = ReportDeskCommon.EncryptPWD("S3cret pass", EncryptionPassword);
			Assert.AreNotEqual("S3cret pass", coded);
			Assert.AreEqual("S3cret pass", ReportDeskCommon.DecryptPWD(coded, EncryptionPassword));
			// Coding with a key other than the expected one throws, rather than giving a different
			// coded text.
			Assert.Throws<Exception>(() => ReportDeskCommon.EncryptPWD("S3cret pass", "wrong"));
		}

		[Test]
		public void PasswordZip_IsCheckedAndUnpacked()
		{
			// A new GUID in the folder name keeps each run's files apart from any other run;
			// finally deletes the folder with everything in it.
			string dir = Path.Combine(Path.GetTempPath(), "rdcommon_" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(dir);
			try
			{
				using (ZipFile zip = new ZipFile())
				{
					zip.Password = "pw";
					zip.AddEntry("a.txt", "alpha");
					zip.AddEntry("b.dat", "beta");
					zip.Save(Path.Combine(dir, "t.zip"));
				}

				// The folder is passed with a trailing separator and the file name separately.
				Assert.IsTrue(ReportDeskCommon.IsPasswordIsValidForZip(dir + Path.DirectorySeparatorChar, "t.zip", "pw"));
				Assert.IsFalse(ReportDeskCommon.IsPasswordIsValidForZip(dir + Path.DirectorySeparatorChar, "t.zip", "nope"));

				string outDir = Path.Combine(dir, "out");
				// The filter *.txt matches only a.txt, so b.dat must not be written to the output
				// folder.
				ReportDeskCommon.UncompressFile(Path.Combine(dir, "t.zip"), outDir, "pw", true, "*.txt");
				Assert.AreEqual("alpha", File.ReadAllText(Path.Combine(outDir, "a.txt")));
				Assert.IsFalse(File.Exists(Path.Combine(outDir, "b.dat")));
			}
			finally
			{
				Directory.Delete(dir, true);
			}
		}
	}
}
