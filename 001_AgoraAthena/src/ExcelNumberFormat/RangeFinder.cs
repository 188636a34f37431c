using System.Collections.Generic;

namespace Agora.Common.ExcelNumberFormat
{
    /// <summary>
    /// One rectangle of cells found by RangeFinder: X is the first column, Y the first row.
    /// </summary>
    public class RangeFinderRange
    {
        public int X;
        public int Y;
        public int Width;
        public int Height;
    }

    /// <summary>
    /// Collects single cells (column, row) and gives them back as the fewest plain rectangles it
    /// finds: runs of neighbouring columns in a row, joined with the same runs of the rows below.
    /// </summary>
    public class RangeFinder
    {
        private readonly SortedDictionary<int, SortedSet<int>> _rows = new SortedDictionary<int, SortedSet<int>>();

        public void Add(int column, int row)
        {
            SortedSet<int> cols;
            if (!_rows.TryGetValue(row, out cols))
            {
                cols = new SortedSet<int>();
                _rows.Add(row, cols);
            }
            cols.Add(column);
        }

        public List<RangeFinderRange> Ranges
        {
            get
            {
                List<RangeFinderRange> result = new List<RangeFinderRange>();
                // The rectangles that end on the row before the current one, by first column.
                Dictionary<int, RangeFinderRange> open = new Dictionary<int, RangeFinderRange>();
                foreach (KeyValuePair<int, SortedSet<int>> row in _rows)
                {
                    Dictionary<int, RangeFinderRange> next = new Dictionary<int, RangeFinderRange>();
                    int start = -1, last = -1;
                    foreach (int col in row.Value)
                    {
                        if (start >= 0 && col == last + 1)
                        {
                            last = col;
                            continue;
                        }
                        if (start >= 0) AddRun(result, open, next, row.Key, start, last);
                        start = last = col;
                    }
                    if (start >= 0) AddRun(result, open, next, row.Key, start, last);
                    open = next;
                }
                return result;
            }
        }

        private static void AddRun(List<RangeFinderRange> result, Dictionary<int, RangeFinderRange> open, Dictionary<int, RangeFinderRange> next, int row, int start, int last)
        {
            RangeFinderRange range;
            if (open.TryGetValue(start, out range) && range.Width == last - start + 1 && range.Y + range.Height == row)
            {
                range.Height++;
            }
            else
            {
                range = new RangeFinderRange { X = start, Y = row, Width = last - start + 1, Height = 1 };
                result.Add(range);
            }
            next[start] = range;
        }
    }
}
