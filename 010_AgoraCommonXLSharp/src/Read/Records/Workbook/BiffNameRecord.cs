using System;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// A defined name: its text (or built-in code), the sheet it is local to (0 for the whole
    /// workbook), and the areas its definition refers to.
    /// </summary>
    internal class BiffNameRecord : BiffBaseRecord
    {
        private string _name = "";
        private int _localSheet;
        private bool _isBuiltIn;
        private bool _isHidden;
        private bool _isFunction;
        private int _formulaOffset;
        private int _formulaLength;

        public BiffNameRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            byte[] d = Record.Data;
            int options = IntegerHelper.getInt2(d);
            _isHidden = (options & 0x0001) != 0;
            _isFunction = (options & 0x0002) != 0;
            _isBuiltIn = (options & 0x0020) != 0;
            int nameLength = d[3];
            _formulaLength = IntegerHelper.getInt2(d, 4);
            _localSheet = IntegerHelper.getInt2(d, 8);

            int pos = isBiff8 ? 14 : 14;
            bool wide = false;
            if (isBiff8)
            {
                wide = (d[pos] & 0x01) != 0;
                pos++;
            }
            if (_isBuiltIn)
            {
                int code = wide ? IntegerHelper.getInt2(d, pos) : d[pos];
                _name = code <= (int)BuiltInNameRanges.Sheet_Title ? ((BuiltInNameRanges)code).ToString() : "Builtin_" + code;
            }
            else
            {
                _name = wide ? StringHelper.getUnicodeString(d, pos, nameLength) : StringHelper.getASCIIString(d, pos, nameLength);
            }
            pos += wide ? nameLength * 2 : nameLength;
            _formulaOffset = pos;
        }

        public string Name { get { return _name; } }
        /// <summary>1-based index of the sheet the name is local to; 0 for a workbook name.</summary>
        public int LocalSheet { get { return _localSheet; } }
        public bool IsBuiltIn { get { return _isBuiltIn; } }
        public bool IsHidden { get { return _isHidden; } }
        public bool IsFunction { get { return _isFunction; } }

        /// <summary>
        /// Reads the areas of the definition: single references, areas, and unions of them.
        /// References to other books give sheet index -1.
        /// </summary>
        public XLNamedRange ToNamedRange(XLWorkbook workbook)
        {
            XLNamedRange range = new XLNamedRange(_name, _localSheet - 1);
            byte[] d = Record.Data;
            int pos = _formulaOffset;
            int end = Math.Min(d.Length, _formulaOffset + _formulaLength);
            while (pos < end)
            {
                int token = d[pos];
                // The token class bits (reference, value, array) are dropped to get the base token.
                int kind = token == (int)NamedRangeTypes.Union ? token : (token & 0x1F) | 0x20;
                switch ((NamedRangeTypes)kind)
                {
                    case NamedRangeTypes.CellReference:
                        {
                            int sheet = workbook.GetSheetIndexFromMapping(IntegerHelper.getInt2(d, pos + 1));
                            int row = IntegerHelper.getInt2(d, pos + 3);
                            int column = IntegerHelper.getInt2(d, pos + 5) & 0x00FF;
                            range.Add(new XLLocation(sheet, row, column, row, column));
                            pos += 7;
                        }
                        break;
                    case NamedRangeTypes.AreaReference:
                        {
                            int sheet = workbook.GetSheetIndexFromMapping(IntegerHelper.getInt2(d, pos + 1));
                            int firstRow = IntegerHelper.getInt2(d, pos + 3);
                            int lastRow = IntegerHelper.getInt2(d, pos + 5);
                            int firstColumn = IntegerHelper.getInt2(d, pos + 7) & 0x00FF;
                            int lastColumn = IntegerHelper.getInt2(d, pos + 9) & 0x00FF;
                            range.Add(new XLLocation(sheet, firstRow, firstColumn, lastRow, lastColumn));
                            pos += 11;
                        }
                        break;
                    case NamedRangeTypes.SubExpression:
                        // The memory function only heads the list that follows.
                        pos += 3;
                        break;
                    case NamedRangeTypes.Union:
                        pos += 1;
                        break;
                    default:
                        // Anything else (constants, functions) is no area.
                        return range;
                }
            }
            return range;
        }

        public override string RecordInformation
        {
            get { return base.RecordInformation + ": " + _name + (_localSheet > 0 ? " (sheet " + _localSheet + ")" : ""); }
        }
    }
}
