/*
 * Tests that pin down, through their assertions alone, how paper sizes are looked up, how
 * context-object identifiers survive text and project XML, and how string identifiers compare.
 * Each fixture builds its own values and shares no state with the others.
 */
using System;
using System.Collections.Generic;
using System.Drawing.Printing;
using NUnit.Framework;

namespace Torvodex.Reporting.Common.Tests
{
    [TestFixture]
    public class PaperSizesTests
    {
        [Test]
        public void PaperSizesAreFoundByKindAndTheDefaultStandsApart()
        {
            // The lookup accepts a PaperKind value or its raw integer, and both return the entry
            // with the expected name.
            Assert.AreEqual("A4", PaperSizes.Find(PaperKind.A4).PaperName);
            Assert.AreEqual("A3 Extra", PaperSizes.Find((int)PaperKind.A3Extra).PaperName);
            // Kind -1 returns the shared DefaultSize instance itself, yet that instance is kept
            // out of the Sizes list, and an unknown kind such as -2 gives null rather than
            // throwing.
            Assert.AreSame(PaperSizes.DefaultSize, PaperSizes.Find(-1));
            CollectionAssert.DoesNotContain(PaperSizes.Sizes, PaperSizes.DefaultSize);
            Assert.IsNull(PaperSizes.Find(-2));
            // A bare PaperSize with only RawKind set counts as equal to the looked-up A4 entry,
            // and comparing null with the default gives false instead of an exception.
            Assert.IsTrue(PaperSizes.Equals(PaperSizes.Find(PaperKind.A4), new PaperSize { RawKind = (int)PaperKind.A4 }));
            Assert.IsFalse(PaperSizes.Equals(null, PaperSizes.DefaultSize));
        }
    }

    [TestFixture]
    public class ContextObjectIDTests
    {
        [Test]
        public void IdsRoundTripThroughTextAndProjectXml()
        {
            var id = new ContextObjectID(ContextObjectType.Variable, Guid.NewGuid());
            // The text form must carry enough for the constructor to rebuild an equal id.
            Assert.AreEqual(id, new ContextObjectID(id.ToString()));

            // The builder's second argument comes back from the loader as CustomVersion 3, and the
            // id is written as an attribute and read back equal.
            var builder = new XmlBuilder("Project", 3);
            builder.BeginElement("Variable", "ID", id);
            builder.AddElement("Name", "Year");
            builder.EndElement();
            var loader = new XmlLoader(builder.Result);
            Assert.AreEqual(3, loader.CustomVersion);
            Assert.IsTrue(loader.SelectElement("Variable"));
            ContextObjectID read;
            Assert.IsTrue(loader.ReadAttribute("ID", out read));
            Assert.AreEqual(id, read);
            // A variable id built from just a type and a Guid reports itself as global.
            Assert.IsTrue(read.IsGlobal);
        }

        [Test]
        public void ReportListIdsKeepTheirTypeThroughText()
        {
            var id = new ContextObjectID(ContextObjectType.ReportList, Guid.NewGuid());
            Assert.AreEqual(ContextObjectType.ReportList, new ContextObjectID(id.ToString()).Type);
        }

        [Test]
        public void OlderFormatsAreReadAndMalformedIdsRefused()
        {
            Guid g = Guid.NewGuid();
            // Older text forms are still accepted. The "$List#" prefix maps to List and the
            // "OBJ0002$" prefix maps to Variable. An unknown name after a numeric prefix gives
            // None, while an unknown name with no prefix, a non-Guid tail or bare text throws
            // ArgumentException.
            Assert.AreEqual(ContextObjectType.List, new ContextObjectID("$List#" + g).Type);
            Assert.AreEqual(ContextObjectType.Variable, new ContextObjectID("OBJ0002$" + g).Type);
            Assert.AreEqual(ContextObjectType.None, new ContextObjectID("10$NOPE#" + g).Type);
            Assert.Throws<ArgumentException>(() => new ContextObjectID("$Nope#" + g));
            Assert.Throws<ArgumentException>(() => new ContextObjectID("10$PVAR#1234"));
            Assert.Throws<ArgumentException>(() => new ContextObjectID("x"));
        }
    }

    [TestFixture]
    public class StringIDTests
    {
        [Test]
        public void IdsThatDifferOnlyInCaseAreOneKey()
        {
            // Adding a value that differs only in case is refused by the set, and a lower-case
            // lookup finds it, so equality and hashing ignore case.
            var ids = new HashSet<StringID> { new StringID(StringIDType.Name, "Revenue") };
            Assert.IsFalse(ids.Add(new StringID(StringIDType.Name, "REVENUE")));
            Assert.IsTrue(ids.Contains(new StringID(StringIDType.Name, "revenue")));
        }
    }
}
