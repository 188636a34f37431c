using System.Collections.Generic;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// One row's height, visibility and outline state.
    /// </summary>
    public class XLRow
    {
        internal XLRow(int height)
        {
            Height = height;
        }

        /// <summary>Height in twips.</summary>
        public int Height { get; internal set; }
        public bool IsHidden { get; internal set; }
        public int OutlineLevel { get; internal set; }
        public bool Collapsed { get; internal set; }
    }

    /// <summary>
    /// The rows a sheet defines; a row the file does not define has the default height.
    /// </summary>
    public class XLRows
    {
        private Dictionary<int, XLRow> _rows = new Dictionary<int, XLRow>();
        private int _defaultHeight = XLWorksheetSettings.DEFAULT_ROW_HEIGHT;

        internal XLRows()
        {
        }

        internal void Initalize()
        {
        }

        internal int DefaultHeight { get { return _defaultHeight; } set { _defaultHeight = value; } }

        internal void Add(int row, XLRow xlRow)
        {
            _rows[row] = xlRow;
        }

        public XLRow this[int row]
        {
            get
            {
                XLRow xlRow;
                return _rows.TryGetValue(row, out xlRow) ? xlRow : new XLRow(_defaultHeight);
            }
        }
    }
}
