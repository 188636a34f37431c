using System.Collections.Generic;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// A defined name and the areas it refers to.
    /// </summary>
    public class XLNamedRange
    {
        private string _name;
        private int _localSheetIndex;
        private List<XLLocation> _areas = new List<XLLocation>();

        internal XLNamedRange(string name, int localSheetIndex)
        {
            _name = name;
            _localSheetIndex = localSheetIndex;
        }

        internal void Add(XLLocation area)
        {
            _areas.Add(area);
        }

        public string Name { get { return _name; } }
        /// <summary>Sheet the name is local to; -1 for a workbook name.</summary>
        public int LocalSheetIndex { get { return _localSheetIndex; } }
        public int Count { get { return _areas.Count; } }
        public XLLocation this[int index] { get { return _areas[index]; } }
    }

    /// <summary>
    /// The defined names of a workbook or of one sheet.
    /// </summary>
    public class XLNamedRanges
    {
        private List<XLNamedRange> _ranges = new List<XLNamedRange>();

        internal XLNamedRanges()
        {
        }

        internal void Add(XLNamedRange range)
        {
            _ranges.Add(range);
        }

        public int Count { get { return _ranges.Count; } }
        public XLNamedRange this[int index] { get { return _ranges[index]; } }

    }
}
