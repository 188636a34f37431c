/*
 * The test edits a copy of the sample workbook so that its enabled-contents list has three items,
 * then checks that the parser keeps all three as combined flags. There is no TearDown, so the
 * finally block removes the folder.
 */
using System;
using System.IO;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Executive;
using Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model;
using NUnit.Framework;

namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Tests
{
    /// <summary>Reading the list of enabled output contents of an ICE workbook's primary sheet.</summary>
    [TestFixture]
    public class OutputContentListTests
    {
        [Test]
        public void AnEnabledListOfThreeItemsKeepsEachItem()
        {
            string folder = Path.Combine(Path.GetTempPath(), "agora-037-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            try
            {
                string workbook = Path.Combine(folder, "Sales.ice");
                string text = File.ReadAllText(Path.Combine(TestContext.CurrentContext.TestDirectory, "Data", "Sales.ice"));
                // The Replace needs the exact text ">WORKSHEET,DOCUMENT,<". If the sample lacks
                // it, the file is unchanged and the assertion fails because GRAPH is missing.
                File.WriteAllText(workbook, text.Replace(">WORKSHEET,DOCUMENT,<", ">WORKSHEET,DOCUMENT,GRAPH<"));

                RecalculationOption option = ICEFileParser.LoadWorkBook(workbook, "alice", "secret");

                // The expected value ORs the three flags together, so a dropped item gives a
                // different number.
                Assert.AreEqual(OutputContent.WORKSHEET | OutputContent.DOCUMENT | OutputContent.GRAPH, option.PrimarySheets[0].Profile.EnabledOutputContents);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }
    }
}
