using System.Linq;
using Agora.Engine;
using Agora.Gateway.Tests;
using NUnit.Framework;

namespace Agora.Setup.Tests
{
    /// <summary>The setup's DataLink directory list and product uninstall, on a local engine session with the
    /// second product "dlp" installed as a DataLink install leaves it, the super user logged on.</summary>
    [TestFixture]
    public class DataLinkTests
    {
        private LocalSession Session;
        private SetupMain App;

        [SetUp]
        public void Start()
        {
            App = SetupSession.Open(out Session, "dlp");
        }

        [TearDown]
        public void Stop()
        {
            if (Session != null) Session.Stop();
        }

        [Test]
        public void TheDataLinkListsTheInstalledProductDefinitions()
        {
            string err = "";
            var DataLink = App.getUpdateDataLinkObject(ref err);
            Assert.AreEqual("", err);
            var List = Session.Dismissing(() => DataLink.DirectoryListGet(new[] { "" }));
            Assert.That(List.Item.Select(i => i.Code + " " + i.Description + " " + i.Version), Is.EqualTo(new[] { "dlp DLP 1" }));
            Assert.That(List.Item[0].ProductFilename, Is.EqualTo("dlp.PRO"));
        }

        [Test]
        public void AnUninstalledProductLeavesTheSetupsLists()
        {
            string err = "";
            var Uninstall = App.getFentenoUninstallObject(ref err);
            Assert.AreEqual("", err);
            Assert.That(Uninstall.getProductList().Select(p => p.Code), Is.EquivalentTo(new[] { "Vision", "dlp" }));
            Session.Dismissing(() => { Uninstall.uninstallFenteno("dlp", ref err); return 0; });
            Assert.AreEqual("", err, string.Join(" / ", Session.Messages));
            Assert.That(Session.Client.Fenteno.Product.ListGet(false, false, true, false).Item.Select(p => p.Code), Is.EqualTo(new[] { "Vision" }));
            Assert.That(App.getUpdateDataLinkObject(ref err).DirectoryListGet(new[] { "" }).Item, Is.Empty);
            // A product that is not installed (any more) is refused.
            Session.Dismissing(() => { Uninstall.uninstallFenteno("dlp", ref err); return 0; });
            Assert.AreNotEqual("", err);
        }
    }
}
