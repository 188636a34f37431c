/*
 * Reads a row record: the row number, its height, and a four-byte option word. The outline level
 * and the collapsed, hidden and custom-height flags come from the option word.
 */
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// Height, outline level and visibility of one row.
    /// </summary>
    internal class BiffRowRecord : BiffBaseRecord
    {
        private int _row;
        private int _height;
        private int _outlineLevel;
        private bool _isCollapsed;
        private bool _isHidden;
        private bool _isCustomHeight;

        public BiffRowRecord(BiffRecord record) : base(record)
        {
            _row = IntegerHelper.getInt2(Record.Data);
            int height = IntegerHelper.getInt2(Record.Data, 6);
            // The top bit of the height word is masked off, leaving 0 to 32767; for example,
            // 0x812C gives 300 twips, which is 15 points.
            _height = height & 0x7FFF;
            // Bits 0 to 2 of the options are the outline level, and 0x10, 0x20 and 0x40 are the
            // collapsed, hidden and custom-height flags. For example, 0x61 gives level 1, hidden
            // and custom height.
            int options = IntegerHelper.getInt4(Record.Data, 12);
            _outlineLevel = options & 0x07;
            _isCollapsed = (options & 0x10) != 0;
            _isHidden = (options & 0x20) != 0;
            _isCustomHeight = (options & 0x40) != 0;
        }

        public int Row { get { return _row; } }
        /// <summary>Height in twips (1/20 of a point).</summary>
        public int Height { get { return _height; } }
        public int OutlineLevel { get { return _outlineLevel; } }
        public bool IsCollapsed { get { return _isCollapsed; } }
        public bool IsHidden { get { return _isHidden; } }
        public bool IsCustomHeight { get { return _isCustomHeight; } }
    }
}
