/*
 * Runs TxToHTML.doConvert on files in a fresh temporary folder for each test and checks the return
 * codes and the HTML file left behind. SetUp creates the folder, TearDown deletes it with its
 * contents, and WriteDoc stores input documents there as UTF-16 text. The cases cover a good
 * conversion over an old output, the order of the argument checks, a document that cannot be
 * opened, and a save into a folder that does not exist.
 */
using System;
using System.IO;
using System.Text;
using NUnit.Framework;
using TxV12ToHTML;

namespace TxV12ToHTML.Tests
{
    [TestFixture]
    [Apartment(System.Threading.ApartmentState.STA)]
    public class TxToHTMLTests
    {
        private string _dir;

        [SetUp]
        public void SetUp()
        {
            // The GUID in "N" format gives 32 hex digits without hyphens, so each test gets its
            // own folder.
            _dir = Path.Combine(Path.GetTempPath(), "txv12tohtml_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_dir);
        }

        [TearDown]
        public void TearDown()
        {
            Directory.Delete(_dir, true);
        }

        private string WriteDoc(string name, string content)
        {
            string path = Path.Combine(_dir, name);
            File.WriteAllText(path, content, Encoding.Unicode);
            return path;
        }

        [Test]
        public void DoConvert_WritesHtmlOfTheDocument_OverAnExistingFile()
        {
            string txDoc = WriteDoc("letter.tx", @"{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Dear customer,\par This is {\b important} news.\par}");
            string html = Path.Combine(_dir, "letter.html");
            // doConvert deletes this file before saving, so none of the old text may remain.
            File.WriteAllText(html, "old content");

            TxToHTML conv = new TxToHTML { TxFile = txDoc, HTMLFile = html };

            Assert.AreEqual(0, conv.doConvert());
            string result = File.ReadAllText(html);
            StringAssert.DoesNotContain("old content", result);
            StringAssert.Contains("Dear customer,", result);
            StringAssert.Contains("This is <strong>important</strong> news.", result);
        }

        [Test]
        public void DoConvert_ChecksInputAndOutputBeforeConverting()
        {
            string txDoc = WriteDoc("a.tx", "plain text");
            string missing = Path.Combine(_dir, "missing.tx");
            string html = Path.Combine(_dir, "a.html");

            Assert.AreEqual((int)ERRORS.INPUT_INVALID, new TxToHTML { HTMLFile = html }.doConvert());
            Assert.AreEqual((int)ERRORS.INPUT_NOTFOUND, new TxToHTML { TxFile = missing, HTMLFile = html }.doConvert());
            Assert.AreEqual((int)ERRORS.OUTPUT_INVALID, new TxToHTML { TxFile = txDoc, HTMLFile = "" }.doConvert());
            // This one is traced through the checks: the missing input first sets INPUT_NOTFOUND,
            // then the null output overwrites it with OUTPUT_INVALID.
            Assert.AreEqual((int)ERRORS.OUTPUT_INVALID, new TxToHTML { TxFile = missing }.doConvert());
            // Every failed check returns before the form is created, so no output is written.
            Assert.IsFalse(File.Exists(html));
        }

        [Test]
        public void DoConvert_KeepsTheExistingOutputWhenTheDocumentFailsToLoad()
        {
            string txDoc = WriteDoc("a.tx", "plain text");
            string html = Path.Combine(_dir, "a.html");
            File.WriteAllText(html, "old content");

            // Another program holds the document open for writing, so it can't be loaded.
            using (new FileStream(txDoc, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
            {
                // The load fails before the delete step, so the old HTML survives.
                Assert.AreEqual((int)ERRORS.INPUT_FAILED, new TxToHTML { TxFile = txDoc, HTMLFile = html }.doConvert());
            }
            Assert.AreEqual("old content", File.ReadAllText(html));
        }

        [Test]
        public void DoConvert_ReportsAFailedSaveAsOutputFailed()
        {
            string txDoc = WriteDoc("a.tx", "plain text");
            // The folder does not exist, so the delete step is skipped and Save throws, which
            // gives OUTPUT_FAILED.
            string html = Path.Combine(_dir, "no_such_folder", "a.html");

            Assert.AreEqual((int)ERRORS.OUTPUT_FAILED, new TxToHTML { TxFile = txDoc, HTMLFile = html }.doConvert());
        }
    }
}
