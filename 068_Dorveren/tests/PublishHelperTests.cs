/*
 * Tests the input checks PublishHelper makes before any network call. It also checks that reading
 * a report file releases it. After GetFileBase64String, and after an UploadReportFile that fails,
 * the file can still be opened with no sharing.
 */
using System.IO;
using Dorveren.ZALVOTIA.SharePoint.Publish;
using NUnit.Framework;

namespace Dorveren.ZALVOTIA.SharePoint.Publish.Tests
{
    /// <summary>The SharePoint URL rules that PublishHelper checks before it calls a service.</summary>
    [TestFixture]
    public class PublishHelperTests
    {
        [Test]
        public void ALibraryUrlNeedsAPathAndATrailingSlash()
        {
            PublishHelper helper = new PublishHelper();

            // A URL with a library path but no trailing slash is refused.
            Assert.Throws<InvalidSharepointURLException>(() => helper.RetrieveVersionType("http://127.0.0.1:8080/Reports"));
            // A site root with no library path is refused even though it ends with a slash.
            Assert.Throws<InvalidSharepointURLException>(() => helper.SupportVersion("http://127.0.0.1:8080/"));
            // An empty string is refused the same way.
            Assert.Throws<InvalidSharepointURLException>(() => helper.RetrieveVersionType(""));
        }

        [Test]
        public void AFolderOutsideAnHttpSiteIsNotCreated()
        {
            // A folder URL that is not http is refused with CreateFolderException.
            Assert.Throws<CreateFolderException>(() => new PublishHelper().CreateFolder("ftp://127.0.0.1/Reports/New", "DOMAIN", "user", "pw"));
        }

        [Test]
        public void AFileEncodedAsBase64OrUploadedIsLeftFreeForOthers()
        {
            string path = Path.GetTempFileName();
            try
            {
                File.WriteAllBytes(path, new byte[] { 1, 2, 3 });
                // The bytes 0x01 0x02 0x03 form the bit groups 000000 010000 001000 000011, which
                // Base64 writes as "AQID".
                Assert.That(new PublishHelper().GetFileBase64String(path), Is.EqualTo("AQID"));
                // Opening with FileShare.None throws while any handle to the file is still open,
                // so this proves the encoding closed it.
                using (new FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None)) { }
                // The upload reads the report file before it calls the service, which is not there.
                Assert.That(() => new PublishHelper().UploadReportFile(path, "r.bin", "http://127.0.0.1:9/ReportFileUploadService.asmx"), Throws.Exception);
                // The second exclusive open checks that the file was also released when the upload
                // failed after reading it.
                using (new FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None)) { }
            }
            finally
            {
                File.Delete(path);
            }
        }
    }
}
