using System.Collections.Generic;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// One merged area: its top-left cell and how many rows and columns it spans beyond it.
    /// </summary>
    public class XLMergeCells
    {
        private int _startRow, _startColumn, _endRow, _endColumn;

        internal XLMergeCells(int startRow, int startColumn, int endRow, int endColumn)
        {
            _startRow = startRow;
            _startColumn = startColumn;
            _endRow = endRow;
            _endColumn = endColumn;
        }

        public int StartRow { get { return _startRow; } }
        public int StartColumn { get { return _startColumn; } }
        public int EndRow { get { return _endRow; } }
        public int EndColumn { get { return _endColumn; } }
        /// <summary>Rows covered besides the first, e.g. A1:A3 gives 2.</summary>
        public int SpanedRows { get { return _endRow - _startRow; } }
        public int SpanedColumns { get { return _endColumn - _startColumn; } }

        public bool Contains(int row, int column)
        {
            return row >= _startRow && row <= _endRow && column >= _startColumn && column <= _endColumn;
        }
    }

    /// <summary>
    /// The merged areas of a sheet.
    /// </summary>
    public class XLMergeCellsStore
    {
        private List<XLMergeCells> _areas = new List<XLMergeCells>();

        internal XLMergeCellsStore()
        {
        }

        internal void Add(XLMergeCells area)
        {
            _areas.Add(area);
        }

        public int Count { get { return _areas.Count; } }
        public XLMergeCells this[int index] { get { return _areas[index]; } }

        /// <summary>The area that holds the cell, or null.</summary>
        public XLMergeCells Find(int row, int column)
        {
            for (int i = 0; i < _areas.Count; i++)
            {
                if (_areas[i].Contains(row, column)) return _areas[i];
            }
            return null;
        }
    }
}
