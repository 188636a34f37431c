extern alias console;
using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using console::Agora.Console;
using Agora.Gateway.Tests;
using NUnit.Framework;

namespace Agora.Setup.Tests
{
    /// <summary>
    /// The Vision Console's Setup plug-in (013) as the console (042) loads it from its setup
    /// file entry and fills its tree, on the setup session behind the licence gate.
    /// </summary>
    [TestFixture]
    public class ConsoleSetupTests
    {
        private const BindingFlags ANY = BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic;

        /// <summary>The console's root item for an application (042's ApplicationTreeItem plays this part).</summary>
        private class RootItem : ConsoleTreeItem
        {
            public RootItem(string Text) : base(Text) { }
            public override void UpdateConsole() { }
            public override bool IsDropAllowed(TreeNodeExtender DraggedNode) { return false; }
            public override bool IsDropAllowedWithoutTarget() { return false; }
        }

        private static object Tag(ConsoleTreeItem Item)
        {
            return Item.GetType().GetProperty("nodeTag").GetValue(Item);
        }

        [Test]
        public void ConsoleLoadsTheSetupApplicationAndItBuildsItsTree()
        {
            LocalSession Session;
            var Setup = SetupSession.Open(out Session);
            try
            {
                string File_ = Path.Combine(TestContext.CurrentContext.TestDirectory, "Agora.Console.Setup.dll");
                var Detail = new VisionConsoleSetupFileHandler().ExtractVisionConsoleSetupFileDetailFromDll(File_);
                Assert.IsNotNull(Detail);
                Assert.AreEqual("VSetup", Detail.NameInternal);
                var Type_ = Assembly.LoadFrom(File_).GetType(Detail.TypeName);
                // The state its constructor and Logon leave once the session is past the gate: the
                // setup session, its menu wired, logged on with the product list read.
                var App = (ConsoleApplication)FormatterServices.GetUninitializedObject(Type_);
                Type_.GetField("_setup", ANY).SetValue(App, Setup);
                Type_.GetField("_url", ANY).SetValue(App, "");
                Type_.GetField("_menu", ANY).SetValue(App, Session.Dismissing(() => Setup.createMenu()));
                Type_.GetMethod("setMenuEventHandlers", ANY).Invoke(App, null);
                Type_.GetField("_loggedOn", ANY).SetValue(App, true);
                Session.Dismissing(() => Type_.GetMethod("refreshProductList", ANY).Invoke(App, new object[] { "" }));
                Assert.IsTrue(App.IsLoggedOn);

                // What the console does with a loaded application (LoadConsoleApplication,
                // InitialiseConsoleApplication and its post-logon part).
                App.ConsoleApplicationPass(App);
                var Console_ = new ConsoleDetail();
                var Shown = new System.Collections.Generic.List<string>();
                Console_._DisplayObjectUpdate += (ms, ts, Panel, ss) => Shown.Add(Panel.GetType().Name);
                App.ConsolePass(Console_);
                var Root = new RootItem(Detail.ConsoleTreeDisplayName);
                App.ConsoleTreeItem = Root;
                App.Initialise();
                Session.Dismissing(() => { App.TreeNodePopulate(Root); return 0; });

                var Top = Enumerable.Range(0, Root.ChildCount()).Select(i => Root.ChildGet(i)).ToList();
                Assert.AreEqual(new[] { "SETUP/USERS", "SETUP/REMOTE", "SETUP/PROFILES", "SETUP/SECURITY", "SETUP/SERIAL", "SETUP/ALLOCATION", "SETUP/GENERAL" }, Top.Select(Tag).ToArray());
                Assert.AreEqual("SETUP/SERIAL/Vision", Tag(Top[4].ChildGet(0)));
                // The sample product has one module: its allocation lists the applications that the
                // tree names, by their codes (Excel 2, Executive 3, Word 4, Budget Executive 62, SDQ 63).
                var Product = Top[5].ChildGet(0);
                Assert.AreEqual(new[] { "SETUP/ALLOCATION/Vision/2", "SETUP/ALLOCATION/Vision/3", "SETUP/ALLOCATION/Vision/4", "SETUP/ALLOCATION/Vision/62", "SETUP/ALLOCATION/Vision/63" }, Enumerable.Range(0, Product.ChildCount()).Select(i => Tag(Product.ChildGet(i))).ToArray());

                // Selecting a node shows its panel: the SERIAL group and the ALLOCATION product group show the
                // blank panel, the product's serialisation and an application's allocation their own.
                foreach (var Node in new[] { Top[4], Top[4].ChildGet(0), Top[5].ChildGet(0), Product.ChildGet(0) })
                    Session.Dismissing(() => { Node.UpdateConsole(); return 0; });
                Assert.AreEqual(new[] { "UserControl", "ctlSerialisation", "UserControl", "ctlUserAllocation" }, Shown.ToArray());
            }
            finally
            {
                Session.Stop();
            }
        }
    }
}
