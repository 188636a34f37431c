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

            Assert.Throws<InvalidSharepointURLException>(() => helper.RetrieveVersionType("http://127.0.0.1:8080/Reports"));
            Assert.Throws<InvalidSharepointURLException>(() => helper.SupportVersion("http://127.0.0.1:8080/"));
            Assert.Throws<InvalidSharepointURLException>(() => helper.RetrieveVersionType(""));
        }

        [Test]
        public void AFolderOutsideAnHttpSiteIsNotCreated()
        {
            Assert.Throws<CreateFolderException>(() => new PublishHelper().CreateFolder("ftp://127.0.0.1/Reports/New", "DOMAIN", "user", "pw"));
        }
    }
}
