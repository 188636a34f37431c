using System.Collections.Generic;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// One column's width, visibility and outline state.
    /// </summary>
    public class XLColumn
    {
        internal XLColumn(int width)
        {
            Width = width;
        }

        /// <summary>Width in 1/256 of the width of the zero character.</summary>
        public int Width { get; internal set; }
        public bool IsHidden { get; internal set; }
        public int OutlineLevel { get; internal set; }
        public bool IsCollapsed { get; internal set; }
        public int XFIndex { get; internal set; }
    }

    /// <summary>
    /// The columns a sheet defines; a column the file does not define has the default width.
    /// </summary>
    public class XLColumns
    {
        private Dictionary<int, XLColumn> _columns = new Dictionary<int, XLColumn>();
        private int _defaultWidth = XLWorksheetSettings.DEFAULT_COLUMN_WIDTH;

        internal XLColumns()
        {
        }

        internal void Initalize()
        {
        }

        internal int DefaultWidth { get { return _defaultWidth; } set { _defaultWidth = value; } }

        internal void Add(int column, XLColumn xlColumn)
        {
            _columns[column] = xlColumn;
        }

        public XLColumn this[int column]
        {
            get
            {
                XLColumn xlColumn;
                return _columns.TryGetValue(column, out xlColumn) ? xlColumn : new XLColumn(_defaultWidth);
            }
        }
    }
}
