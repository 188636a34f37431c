/*
 * Tests FileUtil's drive and temporary-directory helpers against the local file system, so the
 * results depend on the machine's drive setup.
 */
using System.IO;
using NUnit.Framework;

namespace LansaRio.Common.Util.Io
{
	[TestFixture]
	public class FileUtil_Test
	{
		#region public methods
		[SetUp]
		public void SetUp()
		{
		}

		[TearDown]
		public void TearDown()
		{ }

		[Test]
		[Platform(Include = "Win", Reason = "Drive letters and subst drives (QueryDosDevice) exist on Windows only")]
		public void IsOnVirtualDrive()
		{
			// Expects P: to be a subst drive here; the lowercase path checks that the drive letter
			// matches regardless of case.
			Assert.IsTrue(FileUtil.IsOnVirtualDrive(@"P:\evo\dev\lib"));
			Assert.IsTrue(FileUtil.IsOnVirtualDrive(@"p:\evo\dev\lib"));
			Assert.IsFalse(FileUtil.IsOnVirtualDrive(@"C:"));
			Assert.IsFalse(FileUtil.IsOnVirtualDrive(@"A:\"));
			Assert.IsFalse(FileUtil.IsOnVirtualDrive(@"I:\"));
		}

		[Ignore("This test can only be run on machines with a P subst drive")]
		[Test]
		public void GetPhysicalPath()
		{
			// A subpath's physical path is expected to be P:'s physical root followed by the rest
			// of the path.
			string physicalPath = FileUtil.GetPhysicalPath(@"P:");
			Assert.AreEqual(physicalPath + @"\evo\dev\lib", FileUtil.GetPhysicalPath(@"P:\evo\dev\lib"));
		}

		[Test]
		public void CreateTempDir()
		{
			DirectoryInfo tempDir = FileUtil.CreateTempDir("Test");
			//Add some Read Only Files to the folder
			string fileName = tempDir.FullName + @"\ext.xml";
			StreamWriter sw = File.CreateText(fileName);
			sw.Close();
			// File.Delete fails on a read-only file, so this checks that CreateTempDir can still
			// empty an existing directory that holds one.
			File.SetAttributes(fileName, FileAttributes.ReadOnly);

			//This will re-create the exisitng directory (deleting it first)
			tempDir = FileUtil.CreateTempDir("Test");
			Assert.AreEqual(0, tempDir.GetFiles().Length);
		}

        #endregion public methods
     }
}
