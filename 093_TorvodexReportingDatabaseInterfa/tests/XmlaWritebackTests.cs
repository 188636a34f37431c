/*
 * Checks through XMLABuilder how a WriteCells command is built for writing a value back to a cube
 * cell, when building is refused, and how delete flags and splashing options shape the text. It
 * also checks which provider, driver and server version pairs ProviderEnums accepts. The command
 * text is read back through XmlDocument, so each assertion checks an element or attribute of
 * well-formed XML.
 */
using System.Collections.Generic;
using System.Xml;
using NUnit.Framework;

namespace Torvodex.Reporting.DatabaseInterfaces.Tests
{
    [TestFixture]
    public class XmlaWritebackTests
    {
        [Test]
        public void WritebackCommandCarriesCellValueAndSplashing()
        {
            // The ampersand here and the less-than sign in the second slicer member would make
            // LoadXml fail unless the builder escapes them.
            var builder = new XMLABuilder { Cube = "Sales & Plan" };
            bool ok = builder.FillWritebackCommand(WritecellsDistribution.ExternalWeighted,
                new List<string> { "[Time].[2024]", "[Product].[A<B]" },
                new List<string> { "[Time].[2023]" }, 1250.5);
            // Cell members and note are set after FillWritebackCommand, yet the assertions below
            // find them in XMLACommand, so the text reflects properties changed after the fill.
            builder.CellMembers = new List<string> { "[Measures].[Amount]" };
            builder.Note = "plan";
            Assert.IsTrue(ok);

            var doc = new XmlDocument();
            doc.LoadXml(builder.XMLACommand);
            Assert.AreEqual("Sales & Plan", doc.SelectSingleNode("/WriteCells/Cube").InnerText);
            // Slicer members keep their given order: index 1 is the second member passed to the
            // fill.
            Assert.AreEqual("[Product].[A<B]", doc.SelectNodes("/WriteCells/Slicer/Member")[1].InnerText);
            XmlElement splash = (XmlElement)doc.SelectSingleNode("/WriteCells/SplashingOptions");
            // ExternalWeighted is written under its spaced name, and the third argument of the
            // fill shows up as the splashing member.
            Assert.AreEqual("External Weighted", splash.GetAttribute("AllocationMode"));
            Assert.AreEqual("6", splash.GetAttribute("DecimalPlaces"));
            Assert.AreEqual("[Time].[2023]", splash.SelectSingleNode("Member").InnerText);
            Assert.AreEqual("[Measures].[Amount]", doc.SelectSingleNode("/WriteCells/Cell/Member").InnerText);
            Assert.AreEqual("1250.5", doc.SelectSingleNode("/WriteCells/Cell/Value").InnerText);
            Assert.AreEqual("plan", doc.SelectSingleNode("/WriteCells/Cell/Note").InnerText);
        }

        [Test]
        public void WritebackIsRefusedWithoutCubeOrCell()
        {
            var builder = new XMLABuilder();
            // With no cube the fill fails and no command text exists; with a cube but an empty
            // slicer list it still fails.
            Assert.IsFalse(builder.FillWritebackCommand(WritecellsDistribution.Equal, new List<string> { "[A]" }, null, 1));
            Assert.IsNull(builder.XMLACommand);
            builder.Cube = "C";
            Assert.IsFalse(builder.FillWritebackCommand(WritecellsDistribution.Equal, new List<string>(), null, 1));
        }

        [Test]
        public void DeleteFlagsWinOverValuesAndNoDistributionWritesNoSplashing()
        {
            var builder = new XMLABuilder { Cube = "C" };
            Assert.IsTrue(builder.FillWritebackCommand(WritecellsDistribution.NoDistribution, new List<string> { "[A]" }, null, 5));
            // Once the delete flags are set, Value and Note become empty elements with
            // action="delete", replacing 5 and "x". NoDistribution writes no SplashingOptions
            // element.
            builder.ValueDelete = true;
            builder.Note = "x";
            builder.NoteDelete = true;
            Assert.AreEqual("<WriteCells><Cube>C</Cube><Slicer><Member>[A]</Member></Slicer><Cell><Value action=\"delete\"/><Note action=\"delete\"/></Cell></WriteCells>",
                builder.XMLACommand);
            // ForceSplashingOptions adds an empty element even under NoDistribution; Reset clears
            // the command back to null.
            builder.ForceSplashingOptions = true;
            StringAssert.Contains("<SplashingOptions />", builder.XMLACommand);
            builder.Reset();
            Assert.IsNull(builder.XMLACommand);
        }

        [Test]
        public void ProviderCompatibilityRules()
        {
            Assert.IsTrue(ProviderEnums.IsCompatible(ProviderType.Alea, ProviderDriver.Native));
            Assert.IsFalse(ProviderEnums.IsCompatible(ProviderType.AS, ProviderDriver.Native));
            Assert.IsFalse(ProviderEnums.IsCompatible(ProviderType.AS, ServerVersion.AS2000));
            Assert.IsTrue(ProviderEnums.IsCompatible(ProviderType.AS, ServerVersion.AS2008, ServerVersion.AS2005));
        }
    }
}
