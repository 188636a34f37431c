/*
 * Holds one font read from the workbook, with values derived from it for point size and boldness,
 * and converts it to a System.Drawing.Font for drawing.
 */
using System.Drawing;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// One entry of the workbook's font table.
    /// </summary>
    public class XLFont
    {
        private string _name;
        private int _height;
        private int _weight;
        private bool _isItalic;
        private bool _isStrikeout;
        private XLFontUnderlineStyle _underline;
        private int _colourIndex;
        private int _escapement;

        internal XLFont(string name, int height, int weight, bool isItalic, bool isStrikeout,
            XLFontUnderlineStyle underline, int colourIndex, int escapement)
        {
            _name = name;
            _height = height;
            _weight = weight;
            _isItalic = isItalic;
            _isStrikeout = isStrikeout;
            _underline = underline;
            _colourIndex = colourIndex;
            _escapement = escapement;
        }

        public string Name { get { return _name; } }
        /// <summary>Height in twips (1/20 of a point).</summary>
        public int Height { get { return _height; } }
        /// <summary>
        /// Converts twips to points: a Height of 220 gives 11, and 210 gives 10.5.
        /// </summary>
        public float Size { get { return _height / 20f; } }
        /// <summary>400 is normal, 700 bold.</summary>
        public int Weight { get { return _weight; } }
        /// <summary>
        /// Any weight of 700 or more counts as bold, so 600 is not bold and 800 is.
        /// </summary>
        public bool IsBold { get { return _weight >= 700; } }
        public bool IsItalic { get { return _isItalic; } }
        public bool IsStrikeout { get { return _isStrikeout; } }
        public XLFontUnderlineStyle Underline { get { return _underline; } }
        public int ColourIndex { get { return _colourIndex; } }
        /// <summary>0 none, 1 superscript, 2 subscript.</summary>
        public int Escapement { get { return _escapement; } }

        public Font ToFont()
        {
            FontStyle style = FontStyle.Regular;
            if (IsBold) style |= FontStyle.Bold;
            if (_isItalic) style |= FontStyle.Italic;
            if (_isStrikeout) style |= FontStyle.Strikeout;
            // Every underline style other than None collapses into the single Underline flag; the
            // colour index and escapement are not carried into the Font at all.
            if (_underline != XLFontUnderlineStyle.None) style |= FontStyle.Underline;
            // A size of zero or less is replaced by 10 pt, so the Font constructor is never handed
            // a non-positive size.
            return new Font(_name, Size > 0 ? Size : 10f, style, GraphicsUnit.Point);
        }

        public override string ToString()
        {
            // Gives, for example, "Arial 11pt bold"; the size is formatted with the current
            // culture, so 10.5 may appear as 10,5.
            return _name + " " + Size + "pt" + (IsBold ? " bold" : "") + (_isItalic ? " italic" : "");
        }
    }
}
