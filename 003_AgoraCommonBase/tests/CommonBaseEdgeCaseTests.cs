/*
 * Checks boundary cases of the base types: a fraction search that must reach its maximum
 * denominator, quote-aware string scanning, a shared failure result that prefixing must not
 * change, window metrics read from unindented or shared XML, and icon lookups that fall back to
 * another size or colour depth. The icon streams come from CommonBaseTests.IconFile, so both
 * fixtures build .ico data the same way.
 */
using System.Drawing;
using System.IO;
using System.Xml;
using Agora.Common.Base;
using NUnit.Framework;

namespace Agora.Common.Base.Tests
{
    // Edge cases of fractions, the string changer, the shared failure result, window metrics and the icon manager.
    [TestFixture]
    public class CommonBaseEdgeCaseTests
    {
        [Test]
        public void BestFractionTriesTheMaximumDenominator()
        {
            // 0.1 is exactly 1/10, so the search has to include the maximum denominator 10 itself;
            // a loop that stops below it would miss the exact match.
            Assert.AreEqual("1/10", Fractions.ToBestFraction(0.1, 10).ToString());
        }

        [Test]
        public void StringChangerRemovesTheLastCharacter()
        {
            StringChanger s = new StringChanger("ab");
            s.MoveNext();
            s.MoveNext();
            // The first MoveNext lands on index 0 and the second on the last character, so this
            // removal tests an edit at the end of the buffer.
            s.RemoveCurrent();
            Assert.AreEqual("a", s.ToString());
        }

        [Test]
        public void StringChangerEndsAStringAfterAnEscapedBackslash()
        {
            // "a\\",b : the quote after the escaped backslash closes the string.
            StringChanger s = new StringChanger("\"a\\\\\",b");
            Assert.IsTrue(s.Find(','));
            // The characters are quote, a, backslash, backslash, quote, comma and b. The two
            // backslashes form one escaped backslash, so the quote at index 4 closes the string
            // and the comma is found at index 5.
            Assert.AreEqual(5, s.Index);
        }

        [Test]
        public void PrefixingTheSharedFailureLeavesItUnchanged()
        {
            AgoraResult result = AgoraResult.Failure.PrefixError("disk full");
            StringAssert.StartsWith("disk full", result.ErrorMessage);
            // PrefixError has to hand back a new result. The shared Failure instance keeps its own
            // message, or every later user of it would see this prefix.
            Assert.AreEqual("", AgoraResult.Failure.ErrorMessage);
            Assert.IsFalse(result.Success);
        }

        [Test]
        public void WindowMetricsRestoreFromAnUnindentedWriter()
        {
            WindowMetrics m = new WindowMetrics();
            m.Location = new Point(10, 20);
            m.Size = new Size(300, 200);
            StringWriter sw = new StringWriter();
            XmlTextWriter w = new XmlTextWriter(sw);
            // Without indented formatting there are no whitespace nodes between the elements, so
            // reading back must not depend on them.
            m.Persist(w);
            w.Flush();
            WindowMetrics back = new WindowMetrics(new XmlTextReader(new StringReader(sw.ToString())));
            Assert.AreEqual(new Point(10, 20), back.Location);
            Assert.AreEqual(new Size(300, 200), back.Size);
        }

        [Test]
        public void WindowMetricsRestoreStopsAtTheirOwnItem()
        {
            StringWriter sw = new StringWriter();
            XmlTextWriter w = new XmlTextWriter(sw);
            w.Formatting = Formatting.Indented;
            w.WriteStartElement("Windows");
            WindowMetrics first = new WindowMetrics();
            first.Location = new Point(1, 2);
            first.Persist(w);
            WindowMetrics second = new WindowMetrics();
            second.Location = new Point(3, 4);
            second.Persist(w);
            w.WriteEndElement();
            w.Flush();
            XmlTextReader r = new XmlTextReader(new StringReader(sw.ToString()));
            // One Read leaves the reader on the Windows element. Each constructor must then
            // consume only its own item, so the second call starts at the second item.
            r.Read();
            Assert.AreEqual(new Point(1, 2), new WindowMetrics(r).Location);
            Assert.AreEqual(new Point(3, 4), new WindowMetrics(r).Location);
        }

        [Test]
        public void IconManagerKeepsOneOfTwoIconsOfAStyle()
        {
            CommonIconManager manager = new CommonIconManager(new MemoryStream(CommonBaseTests.IconFile(16, 16)));
            // Two 16-pixel images of one style must not break loading, and with no 24 image the
            // Smaller preference gives the 16 one.
            Assert.AreEqual(16, manager.FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.Smaller).Width);
        }

        [Test]
        public void IconManagerFallsBackToTheOtherColourDepth()
        {
            // Only an Xp 16 image: a smaller true-colour 32 is not there, so the Xp one is found.
            CommonIconManager manager = new CommonIconManager(new MemoryStream(CommonBaseTests.IconFile(16)));
            Assert.AreEqual(16, manager.FindIcon(CommonIconStyle.TrueColour32, CommonIconManagerPreferredStyle.Smaller).Width);
        }
    }
}
