/*
 * Checks ReportFileManager and ReportFileCleaner on a scratch folder. Each upload gets its own
 * GUID-named folder under VisionTemp. The zip of outputs leaves out the workbook, filtered
 * extensions and the zip itself. Files are found by type, names that leave the folder are refused,
 * and the cleaner's constructor rejects malformed settings.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile;
using ICSharpCode.SharpZipLib.Zip;
using NUnit.Framework;

namespace Dorveren.ZALVOTIA.WebEnabled.Facade.Tests
{
    /// <summary>The report folder rules: one folder per upload, the zip of the outputs, the cleaner's settings.</summary>
    [TestFixture]
    public class ReportFileTests
    {
        /// <summary>
        /// SetUp creates the upload folder and TearDown deletes this whole root recursively, so
        /// every test starts empty.
        /// </summary>
        private const string ROOT = "/tmp/agora-064-tests";
        /// <summary>
        /// The tests expect the manager to put each upload folder under this path.
        /// </summary>
        private static readonly string TEMP = Path.Combine(ROOT, "VisionTemp");

        [SetUp]
        public void CreateFolder()
        {
            Directory.CreateDirectory(TEMP);
        }

        [TearDown]
        public void RemoveFolder()
        {
            Directory.Delete(ROOT, true);
        }

        private static byte[] Bytes(string text)
        {
            return Encoding.UTF8.GetBytes(text);
        }

        [Test]
        public void TheZipHoldsTheOutputsButNotTheWorkbookTheFilteredTypesOrItself()
        {
            ReportFileManager manager = new ReportFileManager();
            string guid = manager.StoreReportFileIntoLocal(Bytes("workbook"), "Sales.ice");
            string folder = Path.Combine(TEMP, guid);
            File.WriteAllText(Path.Combine(folder, "Sales.pdf"), "pdf");
            File.WriteAllText(Path.Combine(folder, "Sales.xls"), "xls");
            // This first call with a null filter already leaves Sales.zip in the folder, so the
            // second call must keep its own zip out of what it packs.
            manager.ZipICEFileExecutionArtifacts(guid, null);

            // The filter entry has no dot: "xls" excludes Sales.xls.
            string zip = manager.ZipICEFileExecutionArtifacts(guid, new List<string> { "xls" });

            Assert.AreEqual("Sales.zip", Path.GetFileName(zip));
            List<string> names = new List<string>();
            using (ZipFile file = new ZipFile(Path.Combine(folder, "Sales.zip")))
                foreach (ZipEntry entry in file) names.Add(entry.Name);
            // Only Sales.pdf remains: Sales.ice is the workbook, Sales.xls is filtered and
            // Sales.zip is the zip itself.
            CollectionAssert.AreEquivalent(new[] { "Sales.pdf" }, names);
        }

        [Test]
        public void TheReportFileIsFoundByItsType()
        {
            ReportFileManager manager = new ReportFileManager();
            string guid = manager.StoreReportFileIntoLocal(Bytes("book"), "Budget.XLSX");

            // The upper-case .XLSX extension still counts as the XL type, and the name comes back
            // without its extension.
            Assert.AreEqual("Budget", manager.GetReportFileNameWithoutExt(guid, ReportFileManager.ReportFileType.XL));
            // Asking for the ICE type on an xlsx upload fails, and so does a GUID with no folder
            // at all.
            Assert.Throws<ReportFileNotFoundException>(() => manager.GetFullReportFileName(guid, ReportFileManager.ReportFileType.ICE));
            Assert.Throws<ReportFileContaningDirNotFoundException>(() => manager.GetFullReportFilePath(Guid.NewGuid().ToString()));
        }

        [Test]
        public void NamesOutsideTheReportFolderAreRefused()
        {
            ReportFileManager manager = new ReportFileManager();
            // keep.txt sits in ROOT, two levels above an upload folder, which is where
            // "../../keep.txt" would land.
            File.WriteAllText(Path.Combine(ROOT, "keep.txt"), "keep");

            Assert.Throws<ArgumentException>(() => manager.StoreReportFileIntoLocal(Bytes("x"), "../../keep.txt"));
            Assert.Throws<ArgumentException>(() => manager.GetFullReportFilePath(".."));
            // This call must not throw, and the asserts below show that neither ROOT's file nor
            // VisionTemp was deleted.
            ReportFileCleaner.DeleteTempFiles("..");

            Assert.AreEqual("keep", File.ReadAllText(Path.Combine(ROOT, "keep.txt")));
            Assert.IsTrue(Directory.Exists(TEMP));
        }

        [Test]
        public void DeleteTempFilesRemovesTheUploadsFolder()
        {
            string guid = new ReportFileManager().StoreReportFileIntoLocal(Bytes("workbook"), "Sales.ice");

            ReportFileCleaner.DeleteTempFiles(guid);

            Assert.IsFalse(Directory.Exists(Path.Combine(TEMP, guid)));
        }

        [Test]
        public void TheCleanerRefusesBadSettings()
        {
            // The first two arguments must be three colon-separated numbers, so "1:0" with two
            // parts and "a:0:0" with a letter are both refused.
            Assert.Throws<InvalidTimeSpanException>(() => new ReportFileCleaner("1:0", "1:0:0", "3"));
            Assert.Throws<InvalidTimeSpanException>(() => new ReportFileCleaner("1:0:0", "a:0:0", "3"));
            // The third argument, the job's start time, is refused at "24" and when it is not a
            // number, and accepted at "0".
            Assert.Throws<InvalidStartJobTimeException>(() => new ReportFileCleaner("1:0:0", "1:0:0", "24"));
            Assert.Throws<InvalidStartJobTimeException>(() => new ReportFileCleaner("1:0:0", "1:0:0", "three"));
            Assert.DoesNotThrow(() => new ReportFileCleaner("1:0:0", "0:1:0", "0"));
        }
    }
}
