using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.Serialization;

namespace Torvodex.onVision.Forms.Colors
{
    /// <summary>The palette a chart's colour indexes point into.</summary>
    public interface IColorTable
    {
        int Count { get; }
        Color this[int index] { get; }
        Color GetColor(int index);
    }

    /// <summary>A palette held as a list of colours.</summary>
    public class ColorTable : IColorTable
    {
        /// <summary>A palette without colours: every index falls back to the colour it was made with.</summary>
        public static readonly IColorTable Empty = new ColorTable(new Color[0]);

        private readonly List<Color> _colors;

        public ColorTable(IEnumerable<Color> colors)
        {
            _colors = new List<Color>(colors);
        }

        public int Count
        {
            get { return _colors.Count; }
        }

        public Color this[int index]
        {
            get { return _colors[index]; }
        }

        public Color GetColor(int index)
        {
            return this[index];
        }
    }

    /// <summary>
    /// A colour given either directly or as an index into the chart's colour table.
    /// </summary>
    [Serializable, DataContract()]
    public class ColorIndex
    {
        [DataMember(Name = "Index")]
        private int _index = -1;

        [DataMember(Name = "Color")]
        private int _argb;

        public ColorIndex(Color color)
        {
            _argb = color.ToArgb();
        }

        public ColorIndex(int index, Color fallback)
        {
            _index = index;
            _argb = fallback.ToArgb();
        }

        public ColorIndex(ColorIndex other)
        {
            _index = other._index;
            _argb = other._argb;
        }

        /// <summary>The table index, or -1 where the colour is given directly.</summary>
        public int Index
        {
            get { return _index; }
        }

        /// <summary>The colour in the table, or the direct colour where there is no index or table entry.</summary>
        public Color GetColor(IColorTable table)
        {
            if (_index >= 0 && table != null && _index < table.Count)
                return table[_index];
            return Color.FromArgb(_argb);
        }
    }
}
