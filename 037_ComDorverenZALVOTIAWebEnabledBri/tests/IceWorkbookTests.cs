/*
 * Every test gets a fresh copy of the Sales.ice sample in its own temporary folder, so runs that
 * write output beside the workbook never touch the shipped data or each other. Load parses the
 * copy with one login and puts the same credentials on the returned options. Those options then go
 * to Execute. The tests check the parsed prompts, sheets and drill tree, the refusal of a bad
 * login, and how Execute follows the sheet and drill-path choices.
 */
using System;
using System.IO;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using NUnit.Framework;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Tests
{
    /// <summary>Loading an ICE workbook and running it through the engine (the stand-in of stubs/LsAgEx10p1).</summary>
    [TestFixture]
    public class IceWorkbookTests
    {
        private string _folder;
        private string _workbook;

        [SetUp]
        public void CopyWorkbook()
        {
            // The "N" format gives 32 hex digits without hyphens, so each test gets a new,
            // distinct folder name.
            _folder = Path.Combine(Path.GetTempPath(), "agora-037-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(_folder);
            _workbook = Path.Combine(_folder, "Sales.ice");
            File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "Data", "Sales.ice"), _workbook);
        }

        [TearDown]
        public void RemoveFolder()
        {
            // The delete is recursive, so it also removes outputs such as Sales.htm written beside
            // the copied workbook.
            Directory.Delete(_folder, true);
        }

        private RecalculationOption Load()
        {
            RecalculationOption option = ICEFileParser.LoadWorkBook(_workbook, "alice", "secret");
            // The credentials are stored on the options as well, since Execute receives only the
            // path and these options.
            option.VisionUser = "alice";
            option.VisionPassword = "secret";
            return option;
        }

        [Test]
        public void LoadingBuildsPromptsSheetsAndTheDrillTree()
        {
            RecalculationOption option = Load();

            Assert.AreEqual("REGION", option.Prompts[0].Code);
            Assert.IsTrue(option.Prompts[0].IsMandatory);
            PrimarySheet sheet = option.PrimarySheets[0];
            Assert.AreEqual("3", sheet.SheetID);
            Assert.AreEqual(Category.IS_PRIMARY, sheet.Category);
            Assert.AreEqual(OutputContent.WORKSHEET | OutputContent.DOCUMENT, sheet.Profile.EnabledOutputContents);
            DrillPathNode root = option.DrillPaths[0].TreeNode;
            Assert.AreEqual("Summary", root.Text);
            Assert.AreEqual("North", root.Children[0].Text);
            // AreSame requires the child's Parent to be the very root instance, not an equal copy.
            Assert.AreSame(root, root.Children[0].Parent);
            Assert.AreEqual(0, option.SelectedDrillPathIndex);
        }

        [Test]
        public void AWrongLoginIsRefused()
        {
            Assert.Throws<InvalidUserOrPasswordException>(() => ICEFileParser.LoadWorkBook(_workbook, "alice", "wrong"));
            Assert.Throws<InvalidUserOrPasswordException>(() => ICEFileParser.LoadWorkBook(_workbook, "bob", "secret"));
        }

        [Test]
        public void ADrillPathRunOutputsOnlyTheSelectedNodes()
        {
            RecalculationOption option = Load();
            // With primary-sheet extraction off, only the selected drill-path node is output, so
            // the primary sheet "3" must not appear in the HTML.
            option.ExtractPrimarySheet = false;
            option.OutputFormats = OutputFormat.HTML;
            DrillPathNode north = option.DrillPaths[0].TreeNode.Children[0];
            north.Profile.IsSelected = true;
            north.Profile.OutputWorkSheet = true;

            ICEFileExecutor.Execute(_workbook, option);

            string html = File.ReadAllText(Path.Combine(_folder, "Sales.htm"));
            StringAssert.Contains("Sheet 4: North", html);
            StringAssert.DoesNotContain("Sheet 3", html);
            // OutputFormats is HTML alone, so no PDF is expected next to the workbook.
            Assert.IsFalse(File.Exists(Path.Combine(_folder, "Sales.pdf")));
        }

        [Test]
        public void ARunWithoutAChosenSheetOrWithABadDrillPathFails()
        {
            RecalculationOption option = Load();
            // The options are used as loaded, so no sheet is chosen. The executor reports this as
            // an ICEExecuteException wrapping NoSheetChosenException.
            ICEExecuteException none = Assert.Throws<ICEExecuteException>(() => ICEFileExecutor.Execute(_workbook, option));
            Assert.IsInstanceOf<NoSheetChosenException>(none.InnerException);

            option.ExtractPrimarySheet = false;
            // The test expects index 5 to have no drill path behind it, so the run fails even
            // though extraction is off.
            option.SelectedDrillPathIndex = 5;
            Assert.Throws<ICEExecuteException>(() => ICEFileExecutor.Execute(_workbook, option));
        }
    }
}
