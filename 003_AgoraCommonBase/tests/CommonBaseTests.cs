/*
 * Covers the common path of the base types: fractions with the best or a fixed denominator,
 * character-by-character edits through StringChanger, a full WindowMetrics round trip through
 * indented XML, and icon lookup by style. IconFile builds the in-memory .ico streams that this
 * fixture and the edge-case fixture load.
 */
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using Agora.Common.Base;
using NUnit.Framework;

namespace Agora.Common.Base.Tests
{
    [TestFixture]
    public class CommonBaseTests
    {
        [Test]
        public void BestFractionFindsTheLowestExactDenominator()
        {
            Assert.AreEqual("3/4", Fractions.ToBestFraction(0.75, 16).ToString());
            // ToFraction keeps the denominator it is given, so 0.5 becomes 4/8, while
            // ToBestFraction reduces 0.75 to the lowest exact denominator, 4.
            Assert.AreEqual("4/8", Fractions.ToFraction(0.5, 8).ToString());
            Assert.AreEqual("0/1", Fractions.ToBestFraction(0, 8).ToString());
        }

        [Test]
        public void StringChangerEditsTheBufferInPlace()
        {
            StringChanger s = new StringChanger("a1b");
            Assert.IsTrue(s.MoveNext());
            s.ToUpper();
            Assert.IsTrue(s.MoveNext());
            // The cursor is now on '1' after 'a' was upper-cased in place; removing it joins 'A'
            // and 'b'.
            Assert.IsTrue(s.IsNumeric);
            s.RemoveCurrent();
            Assert.AreEqual("Ab", s.ToString());
        }

        [Test]
        public void WindowMetricsRoundTripThroughXml()
        {
            WindowMetrics m = new WindowMetrics();
            m.Location = new Point(10, 20);
            m.Size = new Size(300, 200);
            m.WindowState = FormWindowState.Maximized;
            StringWriter sw = new StringWriter();
            XmlTextWriter w = new XmlTextWriter(sw);
            w.Formatting = Formatting.Indented; // as the programs write it
            m.Persist(w);
            w.Flush();
            WindowMetrics back = new WindowMetrics(new XmlTextReader(new StringReader(sw.ToString())));
            Assert.AreEqual(new Point(10, 20), back.Location);
            Assert.AreEqual(new Size(300, 200), back.Size);
            Assert.AreEqual(FormWindowState.Maximized, back.WindowState);
        }

        [Test]
        public void IconManagerFindsTheIconOfEachStyle()
        {
            CommonIconManager manager = new CommonIconManager(new MemoryStream(IconFile(16, 32)));
            Icon small = manager.FindIcon(CommonIconStyle.Xp16);
            Icon large = manager.FindIcon(CommonIconStyle.Xp32);
            Assert.IsNotNull(small);
            Assert.AreEqual(16, small.Width);
            Assert.AreEqual(32, large.Width);
            // The file holds no 48 image, and this one-argument lookup expects null rather than
            // another size.
            Assert.IsNull(manager.FindIcon(CommonIconStyle.TrueColour48));
            // With 16 and 64 images, Xp16 still picks the exact 16 match.
            Assert.AreEqual(16, new CommonIconManager(new MemoryStream(IconFile(16, 64))).FindIcon(CommonIconStyle.Xp16).Width);
        }

        // A 32-bit .ico file holding one blank image per size given.
        internal static byte[] IconFile(params int[] sizes)
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter w = new BinaryWriter(ms);
            w.Write((short)0); w.Write((short)1); w.Write((short)sizes.Length);
            // Image data starts after the 6-byte header of three shorts and one 16-byte directory
            // entry per image; for two images the offset is 38.
            int offset = 6 + 16 * sizes.Length;
            foreach (int s in sizes)
            {
                // Each image has a 40-byte bitmap header, 4 bytes per pixel, and a one-bit mask
                // whose rows pad to 4 bytes. For s = 16 that is 40 + 1024 + 64 = 1128.
                int len = 40 + s * s * 4 + s * ((s + 31) / 32 * 4);
                w.Write((byte)s); w.Write((byte)s); w.Write((byte)0); w.Write((byte)0);
                w.Write((short)1); w.Write((short)32); w.Write(len); w.Write(offset);
                offset += len;
            }
            foreach (int s in sizes)
            {
                // The height is written as s * 2 because an icon bitmap's height covers both the
                // colour rows and the mask rows.
                w.Write(40); w.Write(s); w.Write(s * 2); w.Write((short)1); w.Write((short)32);
                w.Write(0); w.Write(0); w.Write(0); w.Write(0); w.Write(0); w.Write(0);
                w.Write(new byte[s * s * 4 + s * ((s + 31) / 32 * 4)]);
            }
            return ms.ToArray();
        }
    }
}
