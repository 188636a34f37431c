using System.Collections.Generic;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// The manual page breaks of a sheet in one direction: the row or column each break is before.
    /// </summary>
    public class XLPageBreaks
    {
        private List<int> _breaks = new List<int>();

        internal XLPageBreaks()
        {
        }

        internal void Add(int index)
        {
            _breaks.Add(index);
        }

        public int Count { get { return _breaks.Count; } }
        public int this[int index] { get { return _breaks[index]; } }
    }
}
