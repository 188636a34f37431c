/*
 * Exercises the Excel jobs through the same servers, temp folder and helpers as the ICE tests,
 * since it is the other half of the partial class. A minimal .xlsx is built once in memory: a zip
 * holding only content types and a workbook.xml that names three sheets. It is uploaded
 * base64-encoded like the ICE workbook, and ValidateXlsUser returns ExcelExecuteOption XML. The
 * tests choose worksheets, then either extract and download, or store the option and recalculate
 * it into SharePoint. The workbook that comes back or is published is compared byte for byte with
 * the one built here.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Web;
using System.Xml;
using NUnit.Framework;

namespace Dorveren.ZALVOTIA.Web.Tests
{
    /// <summary>
    /// The Excel (XLS) jobs through ActionHandler.aspx: Excel (stubs/Microsoft.Office.Interop.Excel) with the
    /// Vision add-in's stand-in (stubs/LsAgXLB), on a workbook made here.
    /// </summary>
    public partial class ZalvotiaWebTests
    {
        /// <summary>
        /// Cached so every call returns the same bytes, which lets upload and download or stored
        /// files be compared exactly; callers must not change the array.
        /// </summary>
        private byte[] _book;

        /// <summary>An .xlsx workbook with two worksheets and the add-in's hidden sheet.</summary>
        private byte[] Book()
        {
            if (_book != null) return _book;
            MemoryStream file = new MemoryStream();
            // In Create mode the zip's central directory is written only when the archive is
            // disposed, so ToArray runs after this block. ToArray still works on the disposed
            // MemoryStream.
            using (ZipArchive zip = new ZipArchive(file, ZipArchiveMode.Create))
            {
                // The third name is the add-in's sheet; validation must leave it out of the
                // worksheet list.
                string[] sheets = { "Summary", "Detail", "Ls_AgXLB_WorkbookFile" };
                // Each entry's writer is disposed before the next CreateEntry, since a zip in
                // Create mode allows only one open entry at a time.
                Action<string, string> write = (name, text) => { using (StreamWriter w = new StreamWriter(zip.CreateEntry(name).Open())) w.Write(text); };
                write("[Content_Types].xml", "<Types xmlns=\"http://schemas.openxmlformats.org/package/2006/content-types\"><Default Extension=\"xml\" ContentType=\"application/xml\"/></Types>");
                // sheetId and rId count from 1 in list order: Summary 1, Detail 2,
                // Ls_AgXLB_WorkbookFile 3.
                write("xl/workbook.xml", "<workbook xmlns=\"http://schemas.openxmlformats.org/spreadsheetml/2006/main\" xmlns:r=\"http://schemas.openxmlformats.org/officeDocument/2006/relationships\"><sheets>"
                    + string.Concat(sheets.Select((s, i) => "<sheet name=\"" + s + "\" sheetId=\"" + (i + 1) + "\" r:id=\"rId" + (i + 1) + "\"/>")) + "</sheets></workbook>");
            }
            return _book = file.ToArray();
        }

        /// <summary>Uploads the workbook under the given name and logs on for it; returns its options as XML.</summary>
        private XmlDocument OpenXls(Browser browser, string reportFileName)
        {
            byte[] encoded = Encoding.UTF8.GetBytes(Convert.ToBase64String(Book()));
            // reportFileName may be a plain file name or a full SharePoint URL, which makes that
            // URL the workbook's source for later publishing.
            Browser.Answer upload = browser.Upload("FileUploadDispatcher.aspx", "file", "Book.b64", encoded, "ReportFileName", reportFileName);
            // The upload itself is not asserted; a missing guid shows up as a failed logon below.
            string guid = Regex.Match(upload.Text, "<span id=\"guid\">([^<]*)</span>").Groups[1].Value;
            Browser.Answer answer = browser.Post("ActionHandler.aspx?execCode=ValidateXlsUser", "username", USER, "password", PASSWORD, "guid", guid);
            Assert.AreEqual(200, answer.Status, answer.Text);
            XmlDocument option = new XmlDocument();
            option.LoadXml(answer.Text);
            return option;
        }

        /// <summary>The option recalculating only the named worksheets (others listed, not chosen).</summary>
        private static string ChooseWorksheets(XmlDocument option, params string[] names)
        {
            // Switches the option to recalculate by worksheet, so the per-sheet flags below take
            // effect.
            option.SelectSingleNode("/ExcelExecuteOption/ExecuteFlag").InnerText = "Worksheet";
            foreach (XmlNode sheet in option.SelectNodes("//ExcelWorksheet"))
                sheet.SelectSingleNode("IsSelectedToExceute").InnerText = names.Contains(sheet.SelectSingleNode("Name").InnerText) ? "true" : "false";
            // Copies the first listed worksheet to add one the workbook lacks; it throws if the
            // option lists no worksheet. It is chosen only when the names include it, so
            // ChooseWorksheets(option, "Detail") still extracts, while adding "NotInTheBook"
            // fails.
            XmlNode missing = option.SelectSingleNode("//ExcelWorksheet").CloneNode(true);
            missing.SelectSingleNode("Name").InnerText = "NotInTheBook";
            missing.SelectSingleNode("IsSelectedToExceute").InnerText = names.Contains("NotInTheBook") ? "true" : "false";
            option.SelectSingleNode("//Worksheets").AppendChild(missing);
            return HttpUtility.UrlEncode(option.OuterXml);
        }

        [Test]
        public void XlsValidationListsTheWorksheetsButNotTheAddInSheet()
        {
            XmlDocument option = OpenXls(new Browser(_web.Url), "Book.xlsx");

            // Order matters here: Summary then Detail, as in workbook.xml, with the add-in sheet
            // excluded.
            CollectionAssert.AreEqual(new[] { "Summary", "Detail" }, option.SelectNodes("//ExcelWorksheet/Name").Cast<XmlNode>().Select(n => n.InnerText));
        }

        [Test]
        public void XlsValidationWithAWrongPasswordIsRefused()
        {
            Browser browser = new Browser(_web.Url);
            string guid = Regex.Match(browser.Upload("FileUploadDispatcher.aspx", "file", "Book.b64", Encoding.UTF8.GetBytes(Convert.ToBase64String(Book())),
                "ReportFileName", "Book.xlsx").Text, "<span id=\"guid\">([^<]*)</span>").Groups[1].Value;

            Browser.Answer answer = browser.Post("ActionHandler.aspx?execCode=ValidateXlsUser", "username", USER, "password", "wrong", "guid", guid);

            Assert.AreEqual(500, answer.Status);
            StringAssert.Contains("username and password", answer.Text);
        }

        [Test]
        public void XlsExtractRecalculatesOnlyTheChosenWorksheetsAndTheWorkbookIsDownloaded()
        {
            Browser browser = new Browser(_web.Url);
            XmlDocument option = OpenXls(browser, "Book.xlsx");

            Browser.Answer extract = browser.Post("ActionHandler.aspx?execCode=ExtractXlsReport", "optionXml", ChooseWorksheets(option, "Detail"));
            Assert.AreEqual(200, extract.Status, extract.Text);
            Browser.Answer download = browser.Post("ActionHandler.aspx?execCode=DownloadXlsResult");

            Assert.AreEqual(200, download.Status, download.Text);
            // The downloaded workbook must equal the uploaded bytes exactly.
            CollectionAssert.AreEqual(Book(), download.Body);
        }

        [Test]
        public void XlsExtractOfAWorksheetThatIsNotInTheWorkbookFails()
        {
            Browser browser = new Browser(_web.Url);
            XmlDocument option = OpenXls(browser, "Book.xlsx");

            Browser.Answer extract = browser.Post("ActionHandler.aspx?execCode=ExtractXlsReport", "optionXml", ChooseWorksheets(option, "Detail", "NotInTheBook"));

            Assert.AreEqual(500, extract.Status);
            // The error names the report file by its upload name.
            StringAssert.Contains("Book.xlsx file", extract.Text);
        }

        [Test]
        public void XlsRecalculationPublishesOverItsSourceAndACopyWhileCheckSourceVersionAnswersTheSourcesVersioning()
        {
            Browser browser = new Browser(_web.Url);
            // Uploading under a SharePoint URL makes Reports/Book.xlsx the source that the live
            // report writes over.
            XmlDocument option = OpenXls(browser, _sharePoint.Url + "Reports/Book.xlsx");
            // Asserted because the recalculation below posts no optionXml and depends on the
            // stored option.
            Assert.AreEqual(200, browser.Post("ActionHandler.aspx?execCode=StoreXlsData", "optionXml", HttpUtility.UrlEncode(option.OuterXml)).Status);

            // Two outputs: the live report over its source with a major version, and a static XLS
            // copy in Archive under the name Copy.
            Browser.Answer recalc = browser.Post("ActionHandler.aspx?execCode=RecalculateXlsReport",
                "isLiveReport", "true", "isLiveReportVersionEnabled", "true", "liveReportVersionType", "MAJOR_VERSION",
                "isStaticDataCopy", "true", "isXlsFormat", "true", "fileLocation", _sharePoint.Url + "Archive/", "fileName", "Copy");

            Assert.AreEqual(200, recalc.Status, recalc.Text);
            CollectionAssert.AreEqual(Book(), File.ReadAllBytes(Stored("Reports/Book.xlsx")));
            Assert.AreEqual(new[] { "1.0" }, File.ReadAllLines(Stored("_meta/versions/Reports/Book.xlsx")));
            // The copy's name carries a suffix after Copy_, so it is matched by wildcard, and
            // Single() requires exactly one such file.
            string copy = Directory.GetFiles(Stored("Archive"), "Copy_*.xlsx").Single();
            CollectionAssert.AreEqual(Book(), File.ReadAllBytes(copy));
            // CheckSourceVersion takes no path; it answers for the source's library, Reports,
            // giving the same MajorOrMinor as CheckVersion on that folder.
            Assert.AreEqual("MajorOrMinor", browser.Post("ActionHandler.aspx?execCode=CheckSourceVersion").Text);
        }
    }
}
