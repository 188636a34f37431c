using System;
using System.Collections;
using System.IO;
using ICSharpCode.SharpZipLib.Zip;
using NUnit.Framework;

namespace LansaRio.Common.Util.Io
{
	[TestFixture]
	public class ZipUtil_Test
	{
		private DirectoryInfo _testDirInfo;

		public ZipUtil_Test()
		{
		}
		
		/* NUnit appears to reserve constructors for its own use! I suspect that a
		* constructor AND NUnit's automatic setup cause the test case	constructor
		* to be compiled twice into the generated IL. This is why use use Teardown
		* to do test class cleanup.
		*/
		[SetUp]
		public void Setup()
		{
			// Called before every test, so each test gets its own temporary directory.
			this._testDirInfo = FileUtil.CreateTempDir("ziputil");
			if (!_testDirInfo.Exists)
				this._testDirInfo.Create();
		}

		/// <summary>Deletes test directory created during setup.</summary>
		[TearDown]
		public void TearDown()
		{
			if (this._testDirInfo !=null && this._testDirInfo.Exists)
			{
				// Deletes recursively, removing the zip and the extracted files written by the
				// test.
				this._testDirInfo.Delete(true);
				this._testDirInfo = null;
			}
		}

		[Test]
		public void  TestCreateZipEntry()
		{
			string fileContent = GetFileContent();
			ZipEntryBytes z = ZipUtil.CreateZipEntry(fileContent, "entry1");
			Assert.IsNotNull(z);
			Assert.IsNotNull(z.ZipEntry);
			Assert.IsNotNull(z.Bytes);
			Assert.AreEqual( "entry1", z.ZipEntry.Name );
		}
		[Test]
		public void  TestExtractZipFile()
		{
			string testFileName = SaveTestFile(_testDirInfo.FullName, "test.txt");

			string zipFile = Path.Combine(this._testDirInfo.FullName, "testzip.zip");  // This one is to be the test zip file

			string testExtDirFullPath = Path.Combine(this._testDirInfo.FullName, "extracted");
			Directory.CreateDirectory(testExtDirFullPath);

			// The trailing separator marks the base path stripped from entry names, so the file is
			// stored as "test.txt" at the archive root.
			ZipFile archive = ZipUtil.UpdateZipFile(zipFile, new String [] { testFileName }, (this._testDirInfo.FullName + "\\"));

			IList extractedFiles = ZipUtil.ExtractZipFile(archive.Name, testExtDirFullPath, false);
			// The archive is closed only after extraction, because ExtractZipFile reads it through
			// its name.
			archive.Close();
			Assert.AreEqual(1 , extractedFiles.Count);
      
			Assert.IsTrue(extractedFiles.Contains(Path.Combine(testExtDirFullPath, "test.txt")));
		}

		[Test]
		public void TestUpdateZipFileWithAFileOpenForReading()
		{
			string testFileName = SaveTestFile(_testDirInfo.FullName, "test.txt");
			string zipFile = Path.Combine(this._testDirInfo.FullName, "testzip.zip");

			// Another reader, such as a viewer, has the file open.
			using (FileStream reader = new FileStream(testFileName, FileMode.Open, FileAccess.Read, FileShare.Read))
			{
				ZipFile archive = ZipUtil.UpdateZipFile(zipFile, new String [] { testFileName }, (this._testDirInfo.FullName + "\\"));
				archive.Close();
			}
			Assert.AreEqual(1, ZipUtil.FindEntries(zipFile, null).Length);
		}

		public static String SaveTestFile(string testDirPath, string fileName)
		{
			string fullPath = Path.Combine(testDirPath, fileName);
			StreamWriter sw = new StreamWriter(fullPath);
			try
			{
				sw.WriteLine(GetFileContent());
				sw.Flush();
			}
			finally
			{            
				sw.Close();
			}
			return fullPath;
		}

		public static string GetFileContent()
		{
			StringWriter conts = new StringWriter();
			conts.WriteLine("Test line 1");
			conts.WriteLine("Test line 2");
			conts.WriteLine("Test line 3");
			return conts.ToString();
		}
	}
}
