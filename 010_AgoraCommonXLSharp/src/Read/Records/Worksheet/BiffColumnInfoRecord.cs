/*
 * Reads a column-info record: the first and last column of a run, its width, its format index, and
 * an option word. The hidden, outline-level and collapsed values are taken from the option word.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// Width, outline level and visibility of a run of columns.
    /// </summary>
    internal class BiffColumnInfoRecord : BiffBaseRecord
    {
        private int _firstColumn;
        private int _lastColumn;
        private int _width;
        private int _xfIndex;
        private bool _isHidden;
        private int _outlineLevel;
        private bool _isCollapsed;

        public BiffColumnInfoRecord(BiffRecord record) : base(record)
        {
            _firstColumn = IntegerHelper.getInt2(Record.Data);
            _lastColumn = IntegerHelper.getInt2(Record.Data, 2);
            _width = IntegerHelper.getInt2(Record.Data, 4);
            _xfIndex = IntegerHelper.getInt2(Record.Data, 6);
            // Option bits: 0x0001 is hidden, bits 8 to 10 are the outline level (0 to 7), and
            // 0x1000 is collapsed. For example, 0x1201 gives hidden, level 2 and collapsed.
            int options = IntegerHelper.getInt2(Record.Data, 8);
            _isHidden = (options & 0x0001) != 0;
            _outlineLevel = (options >> 8) & 0x07;
            _isCollapsed = (options & 0x1000) != 0;
        }

        public int FirstColumn { get { return _firstColumn; } }
        public int LastColumn { get { return _lastColumn; } }
        /// <summary>Width in 1/256 of the width of the zero character.</summary>
        public int Width { get { return _width; } }
        /// <summary>
        /// The format index is the raw two-byte value from offset 6, not resolved to a format here.
        /// </summary>
        public int XFIndex { get { return _xfIndex; } }
        public bool IsHidden { get { return _isHidden; } }
        public int OutlineLevel { get { return _outlineLevel; } }
        public bool IsCollapsed { get { return _isCollapsed; } }
    }
}
