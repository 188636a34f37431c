// Stand-in for GemBox.ExcelLite's cell formatting classes: fonts, borders, fills, number formats.
using System.Collections.Generic;
using System.Drawing;

namespace GemBox.ExcelLite
{
    public class ExcelFont
    {
        public string Name { get; set; } = "Arial";
        /// <summary>Size in twips (1/20 of a point).</summary>
        public int Size { get; set; } = 200;
        public Color Color { get; set; } = Color.Black;
        public bool Italic { get; set; }
        /// <summary>400 normal, 700 bold.</summary>
        public int Weight { get; set; } = 400;
    }

    public class CellBorder
    {
        public LineStyle LineStyle { get; set; }
        public Color LineColor { get; set; } = Color.Black;
    }

    public class CellBorders
    {
        private Dictionary<IndividualBorder, CellBorder> _borders = new Dictionary<IndividualBorder, CellBorder>();

        public CellBorder this[IndividualBorder border]
        {
            get
            {
                CellBorder b;
                if (!_borders.TryGetValue(border, out b))
                {
                    b = new CellBorder();
                    _borders[border] = b;
                }
                return b;
            }
        }
    }

    public class FillPattern
    {
        public FillPatternStyle PatternStyle { get; set; }
        public Color PatternForegroundColor { get; set; } = Color.White;
    }

    public class CellStyle
    {
        public ExcelFont Font { get; } = new ExcelFont();
        public CellBorders Borders { get; } = new CellBorders();
        public FillPattern FillPattern { get; } = new FillPattern();
        public string NumberFormat { get; set; } = "";
        public HorizontalAlignmentStyle HorizontalAlignment { get; set; }
        public VerticalAlignmentStyle VerticalAlignment { get; set; } = VerticalAlignmentStyle.Bottom;
        public bool IsDefault { get; internal set; } = true;
    }
}
