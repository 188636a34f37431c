/*
 * Starts two web sites once for every test in a fresh temp folder: the application from its source
 * folder, and a SharePoint services site that writes received files into a store directory. The
 * tests then drive the application over HTTP. A workbook is uploaded base64-encoded to
 * FileUploadDispatcher.aspx, which answers with a guid. ValidateIceUser with that guid returns the
 * recalculation option XML, which the test edits and posts back to an extract or recalculate
 * action. The class is partial: the XLS tests share these servers, the temp folder and the Stored
 * helper, which reads back what the SharePoint site stored.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Xml;
using NUnit.Framework;

namespace Dorveren.ZALVOTIA.Web.Tests
{
    /// <summary>
    /// The web application's jobs through ActionHandler.aspx and FileUploadDispatcher.aspx, with the
    /// ICE engine stand-in (stubs/LsAgEx10p1) and a SharePoint stand-in (stubs/SharePointServices).
    /// </summary>
    [TestFixture]
    public partial class ZalvotiaWebTests
    {
        private const string USER = "alice";
        private const string PASSWORD = "secret";

        private string _temp;
        private WebSite _web;
        private WebSite _sharePoint;

        [OneTimeSetUp]
        public void StartServers()
        {
            // The "N" format gives 32 hex digits with no hyphens, so each run gets its own folder
            // and StopServers can delete all of it.
            _temp = Path.Combine(Path.GetTempPath(), "zalvotia-web-" + Guid.NewGuid().ToString("N"));
            // Created before the site starts; uploads are then found under VisionTemp/<guid>/, as
            // FileUploadDispatcher's test checks.
            Directory.CreateDirectory(Path.Combine(_temp, "VisionTemp"));
            string store = Path.Combine(_temp, "store");
            // Built first because its store path must be set before the application's
            // recalculations publish into it; Stored maps slash paths into this same store folder.
            _sharePoint = new WebSite(Path.Combine(TestContext.RepositoryRoot, "stubs", "SharePointServices"), Path.Combine(_temp, "sharepoint"),
                settings => WebSite.SetAppSetting(settings, "SharePoint.StoreDirectory", store));
            _web = new WebSite(Path.Combine(TestContext.RepositoryRoot, "069_DorverenZALVOTIAWeb", "src"), Path.Combine(_temp, "web"), settings =>
            {
                WebSite.SetAppSetting(settings, "ReportFileManager.TempReportFileStoringPath", Path.Combine(_temp, "VisionTemp"));
                // Unlike the other paths, this one is given with a trailing directory separator.
                WebSite.SetAppSetting(settings, "ICEFilePersister.StoringPath", _temp + Path.DirectorySeparatorChar);
                // The logon list is name=password pairs; ValidateIceUser and ValidateXlsUser
                // accept only this pair.
                WebSite.SetAppSetting(settings, "LsAgEx10p1.Users", USER + "=" + PASSWORD);
            });
        }

        [OneTimeTearDown]
        public void StopServers()
        {
            // Either site may be null if StartServers threw part way; the SharePoint site is
            // created first, so a failure building the application leaves only _web null.
            if (_web != null) _web.Dispose();
            if (_sharePoint != null) _sharePoint.Dispose();
            // A file still held open makes the delete throw IOException; it is swallowed so
            // teardown does not fail the run, and only the folder is left behind.
            try { Directory.Delete(_temp, true); } catch (IOException) { }
        }

        private static byte[] Workbook()
        {
            // Read fresh on each call, so the byte comparison in the upload test compares two
            // independent reads of the same file.
            return File.ReadAllBytes(Path.Combine(TestContext.Directory, "Data", "Sales.ice"));
        }

        /// <summary>Uploads the workbook and returns the guid of its folder.</summary>
        private string Upload(Browser browser)
        {
            // The file part carries the workbook as base64 text under a .b64 name, and
            // ReportFileName gives the real name. The server must decode the text, since the
            // upload test expects the original bytes on disk.
            byte[] encoded = Encoding.UTF8.GetBytes(Convert.ToBase64String(Workbook()));
            Browser.Answer answer = browser.Upload("FileUploadDispatcher.aspx", "file", "Sales.b64", encoded, "ReportFileName", "Sales.ice");
            Assert.AreEqual(200, answer.Status, answer.Text);
            StringAssert.Contains("<span id=\"success\">true</span>", answer.Text);
            // Success was asserted just above, so the guid span is expected in the same answer.
            return Regex.Match(answer.Text, "<span id=\"guid\">([^<]*)</span>").Groups[1].Value;
        }

        /// <summary>Logs on for the uploaded workbook and returns its options as XML.</summary>
        private XmlDocument Validate(Browser browser, string guid, string password = PASSWORD)
        {
            // Later posts in a test carry no guid, so every step of a test goes through this same
            // Browser.
            Browser.Answer answer = browser.Post("ActionHandler.aspx?execCode=ValidateIceUser", "username", USER, "password", password, "guid", guid);
            Assert.AreEqual(200, answer.Status, answer.Text);
            XmlDocument option = new XmlDocument();
            // Reached only after a 200, so the body is expected to be the option XML; error text
            // would make LoadXml throw here.
            option.LoadXml(answer.Text);
            return option;
        }

        /// <summary>Chooses the primary sheet with its worksheet output, and the given formats.</summary>
        private static string ChooseSummary(XmlDocument option, string formats)
        {
            // Picks the Summary sheet's profile; if no such sheet is in the option,
            // SelectSingleNode gives null and the next line throws.
            XmlNode profile = option.SelectSingleNode("/RecalculationOption/PrimarySheets/PrimarySheet[Title='Summary']/Profile");
            profile.SelectSingleNode("IsSelected").InnerText = "true";
            profile.SelectSingleNode("OutputWorkSheet").InnerText = "true";
            // Formats are space-separated: "PDF HTML" leads to Sales.pdf and Sales.htm in the
            // downloaded zip.
            option.SelectSingleNode("/RecalculationOption/OutputFormats").InnerText = formats;
            // The whole edited option is URL-encoded because it travels as the optionXml form
            // value.
            return HttpUtility.UrlEncode(option.OuterXml);
        }

        private string Stored(string path)
        {
            // Example: "Reports/Major.pdf" maps to <temp>/store/Reports/Major.pdf. Version history
            // lives under "_meta/versions/" plus the same path, one version per line.
            return Path.Combine(_temp, "store", path.Replace('/', Path.DirectorySeparatorChar));
        }

        [Test]
        public void FileUploadStoresTheDecodedReportInItsOwnFolder()
        {
            string guid = Upload(new Browser(_web.Url));

            // The stored file must equal the original bytes, which proves the base64 body was
            // decoded and kept under its ReportFileName.
            CollectionAssert.AreEqual(Workbook(), File.ReadAllBytes(Path.Combine(_temp, "VisionTemp", guid, "Sales.ice")));
        }

        [Test]
        public void IceExtractZipsTheOutputsOfTheChosenSheetsForDownload()
        {
            Browser browser = new Browser(_web.Url);
            string guid = Upload(browser);
            XmlDocument option = Validate(browser, guid);
            // The option XML carries the workbook's drill path: code BYREGION with a first child
            // node North.
            Assert.AreEqual("BYREGION", option.SelectSingleNode("//DrillPath/Code").InnerText);
            Assert.AreEqual("North", option.SelectSingleNode("//DrillPath/TreeNode/Children/DrillPathNode/Text").InnerText);

            // Extract must come before download; DownloadIceResult takes no arguments and returns
            // what this session's extract produced.
            Browser.Answer extract = browser.Post("ActionHandler.aspx?execCode=ExtractIceReport", "optionXml", ChooseSummary(option, "PDF HTML"));
            Assert.AreEqual(200, extract.Status, extract.Text);
            Browser.Answer download = browser.Post("ActionHandler.aspx?execCode=DownloadIceResult");

            Assert.AreEqual(200, download.Status);
            using (ZipArchive zip = new ZipArchive(new MemoryStream(download.Body)))
            {
                // AreEquivalent ignores the order of entries; one file per chosen format, each
                // named after the workbook.
                CollectionAssert.AreEquivalent(new[] { "Sales.pdf", "Sales.htm" }, Array.ConvertAll(new System.Collections.Generic.List<ZipArchiveEntry>(zip.Entries).ToArray(), e => e.FullName));
                using (StreamReader html = new StreamReader(zip.GetEntry("Sales.htm").Open()))
                    StringAssert.Contains("Sheet 3: Summary", html.ReadToEnd());
            }
        }

        [Test]
        public void IceExtractWithoutAChosenSheetFailsAndNamesTheWorkbook()
        {
            Browser browser = new Browser(_web.Url);
            XmlDocument option = Validate(browser, Upload(browser));

            // The option is posted unchanged, so no sheet is selected. The server answers 500 with
            // a message naming the uploaded file.
            Browser.Answer extract = browser.Post("ActionHandler.aspx?execCode=ExtractIceReport", "optionXml", HttpUtility.UrlEncode(option.OuterXml));

            Assert.AreEqual(500, extract.Status);
            StringAssert.Contains("Sales.ice file", extract.Text);
        }

        [Test]
        public void RecalculationPublishesThePdfToSharePointAsAMajorVersion()
        {
            Browser browser = new Browser(_web.Url);
            XmlDocument option = Validate(browser, Upload(browser));

            // Here the option goes with the request itself, versioning is on as a major version,
            // and the PDF is published to the Reports library as Major.pdf.
            Browser.Answer recalc = browser.Post("ActionHandler.aspx?execCode=RecalculateIceReport",
                "optionXml", ChooseSummary(option, "PDF"), "isVBClientOperated", "true", "isVersionEnabled", "true", "versionType", "MAJOR_VERSION",
                "fileLocation", _sharePoint.Url + "Reports/", "fileName", "Major");

            Assert.AreEqual(200, recalc.Status, recalc.Text);
            StringAssert.StartsWith("%PDF-", File.ReadAllText(Stored("Reports/Major.pdf")));
            // A single publish as a major version records exactly one line, 1.0.
            Assert.AreEqual(new[] { "1.0" }, File.ReadAllLines(Stored("_meta/versions/Reports/Major.pdf")));
        }

        [Test]
        public void RecalculationWithoutVersioningOverwritesAndKeepsTheMinorVersion()
        {
            Browser browser = new Browser(_web.Url);
            XmlDocument option = Validate(browser, Upload(browser));
            string recalcOption = ChooseSummary(option, "PDF");
            // StoreIceData keeps the option on the server; the recalculations below send no
            // optionXml and rely on it.
            browser.Post("ActionHandler.aspx?execCode=StoreIceData", "optionXml", recalcOption);

            // Two publishes to the same name with versioning off: the file is overwritten and the
            // minor version advances, 0.1 then 0.2.
            for (int i = 0; i < 2; i++)
            {
                Browser.Answer recalc = browser.Post("ActionHandler.aspx?execCode=RecalculateIceReport",
                    "isVBClientOperated", "false", "isVersionEnabled", "false", "fileLocation", _sharePoint.Url + "Reports/", "fileName", "Draft");
                Assert.AreEqual(200, recalc.Status, recalc.Text);
            }

            Assert.AreEqual(new[] { "0.1", "0.2" }, File.ReadAllLines(Stored("_meta/versions/Reports/Draft.pdf")));
        }

        [Test]
        public void CheckVersionReadsTheVersioningOfTheLibrary()
        {
            Browser browser = new Browser(_web.Url);

            // The Reports library answers MajorOrMinor and Archive answers Major; a path without
            // the trailing slash is refused with 500.
            Assert.AreEqual("MajorOrMinor", browser.Post("ActionHandler.aspx?execCode=CheckVersion", "path", _sharePoint.Url + "Reports/").Text);
            Assert.AreEqual("Major", browser.Post("ActionHandler.aspx?execCode=CheckVersion", "path", _sharePoint.Url + "Archive/").Text);
            Assert.AreEqual(500, browser.Post("ActionHandler.aspx?execCode=CheckVersion", "path", _sharePoint.Url + "Reports").Status);
        }

        [Test]
        public void ValidationWithAWrongPasswordIsRefused()
        {
            Browser browser = new Browser(_web.Url);
            string guid = Upload(browser);

            Browser.Answer answer = browser.Post("ActionHandler.aspx?execCode=ValidateIceUser", "username", USER, "password", "wrong", "guid", guid);

            Assert.AreEqual(500, answer.Status);
            StringAssert.Contains("username and password", answer.Text);
        }

        [Test]
        public void AnUnknownExecCodeFails()
        {
            // An execCode that matches no action gives 500.
            Assert.AreEqual(500, new Browser(_web.Url).Post("ActionHandler.aspx?execCode=NoSuchAction").Status);
        }

        [Test]
        public void ShowHelpGivesTheHelpFileOfAHelpCodeOnly()
        {
            Browser browser = new Browser(_web.Url);

            // A help code maps to a relative help page path.
            Assert.AreEqual("Help/en/IceRecalculationOption.htm", browser.Get("ActionHandler.aspx?execCode=ShowHelp&code=help.IceRecalculationOption").Text);
            // A key that is not a help code, here an app-setting name, must not echo that
            // setting's value, the temp path.
            StringAssert.DoesNotContain(_temp, browser.Get("ActionHandler.aspx?execCode=ShowHelp&code=ICEFilePersister.StoringPath").Text);
        }

        [Test]
        public void TheRecalculationOptionPageShowsItsTexts()
        {
            // The page is fetched without any upload or logon, and its texts must still render.
            Browser.Answer page = new Browser(_web.Url).Get("IceRecalculationOption.aspx?operation=recalculate");

            Assert.AreEqual(200, page.Status, page.Text);
            StringAssert.Contains("Recalculation options", page.Text);
            StringAssert.Contains("Log on to Vision", page.Text);
        }
    }
}
