/*
 * Checks HTMLHelper's escaping of text and its building of CSS declarations from the font and
 * border enums, each against an exact expected string.
 */
using System.Drawing;
using Agora.Common.HTML;
using NUnit.Framework;

namespace Agora.Common.HTML.Tests
{
    [TestFixture]
    public class HTMLHelperTests
    {
        [Test]
        public void MakeHTMLSafeEscapesMarkupAndKeepsLeadingSpaces()
        {
            // Only the leading spaces turn into &nbsp;; the inner spaces stay plain, while &, <, >
            // and double quotes are escaped.
            Assert.AreEqual("&nbsp;&nbsp;a &amp; &lt;b&gt; &quot;c&quot;", HTMLHelper.MakeHTMLSafe("  a & <b> \"c\""));
            Assert.AreEqual(HTMLHelper.Space, HTMLHelper.MakeHTMLSafe("   "));
        }

        [Test]
        public void CssFragmentsAreBuiltFromTheEnums()
        {
            Assert.AreEqual("font-family:Arial;font-size:10pt;font-weight:bold;",
                HTMLHelper.GetHTMLFont("Arial", 10, HTMLSizeUnits.Point, HTMLFontWeights.Bold, HTMLFontStyles.Normal));
            // Top gives border-top, Pixels gives px, and pure red is written as uppercase hex
            // #FF0000.
            Assert.AreEqual("border-top:2px solid #FF0000;",
                HTMLHelper.GetHTMLBorder(HTMLBorderLocations.Top, HTMLBorderStyles.Solid, Color.FromArgb(255, 0, 0), 2, HTMLSizeUnits.Pixels));
        }
    }
}
