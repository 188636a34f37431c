/*
 * Exercises ReportDeskDocuments.loadDocuments, which reads Documents.xml from a given folder and
 * registers the handler types it names. SetUp gives each test a fresh temporary folder and
 * TearDown removes it. Entries point at this test assembly's ReportHandler or OutOfRangeHandler.
 * The tests cover lookup by extension and by category, fallback to ReportDeskDefaultDocument,
 * disabling a handler, merging .install fragments, and bad entries that are reported without
 * stopping the good ones. Each test expects RegisteredDocumentCount 1 after its own load, so they
 * rely on loadDocuments replacing earlier registrations rather than adding to them.
 */
using System;
using System.IO;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using NUnit.Framework;

namespace Agora.ReportDesk.Documents.Tests
{
	// Plug-in handlers that the tests' Documents.xml files name.
	public class ReportHandler : ReportDeskBaseDocument
	{
		/// <summary>
		/// Category 150000 is inside the range the loader checks. ".rpt|.rdl" gives two extensions,
		/// and the lookup of "Sales.RDL" still finds this handler even though the case differs.
		/// </summary>
		public ReportHandler() : base(150000, ".rpt|.rdl") { }
		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user) { return true; }
	}

	public class OutOfRangeHandler : ReportDeskBaseDocument
	{
		/// <summary>
		/// Category 99 is outside 100000 to 200000, so loading it produces the range message and no
		/// registration.
		/// </summary>
		public OutOfRangeHandler() : base(99, ".bad") { }
		public override bool GetIsPrimaryItem(ReportDeskNode node, ReportDeskUser user) { return true; }
	}

	[TestFixture]
	public class ReportDeskDocumentsTests
	{
		private string _dir;
		/// <summary>
		/// The location of this test assembly, used as the AssemblyName of each good entry so the
		/// loader can find these handler types.
		/// </summary>
		private static readonly string Assembly = typeof(ReportHandler).Assembly.Location;

		[SetUp]
		public void MakeFolder()
		{
			_dir = Path.Combine(Path.GetTempPath(), "rd-docs-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(_dir);
		}

		[TearDown]
		public void RemoveFolder()
		{
			// A recursive delete also removes Documents.xml and any .install file a test leaves
			// behind.
			Directory.Delete(_dir, true);
		}

		private static string Document(string assembly, string type)
		{
			// For example, Document("x.dll", "A.B") gives
			// <Document><AssemblyName>x.dll</AssemblyName><TypeName>A.B</TypeName></Document>.
			return "<Document><AssemblyName>" + assembly + "</AssemblyName><TypeName>" + type + "</TypeName></Document>";
		}

		private void WriteDocumentsXml(params string[] documents)
		{
			// With no arguments this writes <Documents></Documents>, an empty list.
			File.WriteAllText(Path.Combine(_dir, "Documents.xml"), "<Documents>" + string.Join("", documents) + "</Documents>");
		}

		[Test]
		public void LoadDocuments_RegistersTheHandlersThatDocumentsXmlNames()
		{
			WriteDocumentsXml(Document(Assembly, typeof(ReportHandler).FullName));

			ReportDeskResult result = ReportDeskDocuments.loadDocuments(_dir);

			Assert.IsTrue(result.Success, result.ErrorMessage);
			Assert.AreEqual(1, ReportDeskDocuments.RegisteredDocumentCount);
			Assert.IsInstanceOf<ReportHandler>(ReportDeskDocuments.getRegisteredDocumentAt(0));
			Assert.IsInstanceOf<ReportHandler>(ReportDeskDocuments.getDocument("Sales.RDL"));
			Assert.IsInstanceOf<ReportHandler>(ReportDeskDocuments.getDocument(150000));
			// notes.txt matches no registered extension, so it falls back to the default document,
			// while the folder category resolves to the built-in ReportDeskFolder.
			Assert.IsInstanceOf<ReportDeskDefaultDocument>(ReportDeskDocuments.getDocument("notes.txt"));
			Assert.IsInstanceOf<ReportDeskFolder>(ReportDeskDocuments.getDocument(ReportDeskFolder.CATEGORY));
		}

		[Test]
		public void Folder_ShowsItsSmallFolderIcon()
		{
			System.Drawing.Icon icon = new ReportDeskFolder().GetIcon(null, null);

			Assert.IsNotNull(icon);
			Assert.AreEqual(16, icon.Width);
		}

		[Test]
		public void DisabledHandler_LeavesItsExtensionsToTheDefaultDocument()
		{
			WriteDocumentsXml(Document(Assembly, typeof(ReportHandler).FullName));
			ReportDeskDocuments.loadDocuments(_dir);

			// Once index 0 is disabled, an .rpt lookup falls back to the default document and
			// getRegisteredDocumentAt(0) throws.
			ReportDeskDocuments.SetDocumentHandlerEnabled(0, false);

			Assert.IsInstanceOf<ReportDeskDefaultDocument>(ReportDeskDocuments.getDocument("a.rpt"));
			Assert.Throws<Exception>(() => ReportDeskDocuments.getRegisteredDocumentAt(0));
		}

		[Test]
		public void InstallFragment_IsMergedIntoDocumentsXmlAndRemoved()
		{
			WriteDocumentsXml();
			string install = Path.Combine(_dir, "report.install");
			File.WriteAllText(install, Document(Assembly, typeof(ReportHandler).FullName));

			ReportDeskResult result = ReportDeskDocuments.loadDocuments(_dir);

			Assert.IsTrue(result.Success, result.ErrorMessage);
			// After its entry is merged into Documents.xml, the fragment file is deleted.
			Assert.IsFalse(File.Exists(install));
			StringAssert.Contains(typeof(ReportHandler).FullName, File.ReadAllText(Path.Combine(_dir, "Documents.xml")));
			Assert.AreEqual(1, ReportDeskDocuments.RegisteredDocumentCount);
		}

		[Test]
		public void BadEntries_AreReportedAndTheGoodOnesStillRegistered()
		{
			WriteDocumentsXml(
				Document(Assembly, typeof(OutOfRangeHandler).FullName),
				Document(Path.Combine(_dir, "Missing.dll"), "Missing.Handler"),
				Document(Assembly, typeof(ReportHandler).FullName));
			string install = Path.Combine(_dir, "broken.install");
			// A fragment holding a whole <Documents/> list is rejected as badly formatted and left
			// on disk, while the good Documents.xml entry still registers.
			File.WriteAllText(install, "<Documents/>");

			ReportDeskResult result = ReportDeskDocuments.loadDocuments(_dir);

			Assert.IsFalse(result.Success);
			StringAssert.Contains("Category MUST Be Between 100000 And 200000", result.ErrorMessage);
			StringAssert.Contains("Cannot Find Assembly", result.ErrorMessage);
			StringAssert.Contains("was not correctly formatted", result.ErrorMessage);
			Assert.IsTrue(File.Exists(install));
			Assert.AreEqual(1, ReportDeskDocuments.RegisteredDocumentCount);
			Assert.IsInstanceOf<ReportHandler>(ReportDeskDocuments.getRegisteredDocumentAt(0));
		}
	}
}
