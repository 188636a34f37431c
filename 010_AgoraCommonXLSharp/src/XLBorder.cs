using System.Drawing;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// One side of a cell border. In a style it holds the palette index; on a cell, the colour.
    /// </summary>
    public class XLBorder
    {
        private XLBorderLineStyles _lineStyle;
        private int _colourIndex;
        private Color _colour = Color.Black;

        internal XLBorder(XLBorderLineStyles lineStyle)
        {
            _lineStyle = lineStyle;
        }

        public XLBorderLineStyles LineStyle { get { return _lineStyle; } internal set { _lineStyle = value; } }
        public int ColourIndex { get { return _colourIndex; } internal set { _colourIndex = value; } }
        public Color Colour { get { return _colour; } internal set { _colour = value; } }
    }
}
