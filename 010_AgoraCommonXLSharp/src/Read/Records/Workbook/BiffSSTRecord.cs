using System.Collections.Generic;
using System.Text;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    /// <summary>
    /// One string of the shared string table.
    /// </summary>
    public class XLSharedString
    {
        private string _value;

        internal XLSharedString(string value)
        {
            _value = value;
        }

        public string Value { get { return _value; } }

        public override string ToString() { return _value; }
    }

    /// <summary>
    /// The shared string table. Strings may run over into continue records; where one does, the
    /// continuation starts with a fresh flag byte that says whether its characters are one or two
    /// bytes wide, so the segment lengths of the record are needed to read it.
    /// </summary>
    internal class BiffSSTRecord : BiffBaseRecord
    {
        private List<XLSharedString> _strings = new List<XLSharedString>();

        public BiffSSTRecord(BiffRecord record, List<int> segmentLengths) : base(record)
        {
            byte[] d = Record.Data;
            // Offsets at which a continue record begins inside the joined data.
            List<int> boundaries = new List<int>();
            int total = 0;
            foreach (int length in segmentLengths)
            {
                total += length;
                boundaries.Add(total);
            }

            int unique = IntegerHelper.getInt4(d, 4);
            int pos = 8;
            for (int i = 0; i < unique && pos + 3 <= d.Length; i++)
            {
                int charCount = IntegerHelper.getInt2(d, pos);
                byte flags = d[pos + 2];
                pos += 3;
                int runs = 0, extSize = 0;
                if ((flags & 0x08) != 0) { runs = IntegerHelper.getInt2(d, pos); pos += 2; }
                if ((flags & 0x04) != 0) { extSize = IntegerHelper.getInt4(d, pos); pos += 4; }

                bool wide = (flags & 0x01) != 0;
                StringBuilder text = new StringBuilder(charCount);
                while (text.Length < charCount && pos < d.Length)
                {
                    if (boundaries.Contains(pos))
                    {
                        // A string split over a continue record restarts with its own flag byte.
                        wide = (d[pos] & 0x01) != 0;
                        pos++;
                        continue;
                    }
                    if (wide)
                    {
                        text.Append((char)IntegerHelper.getInt2(d, pos));
                        pos += 2;
                    }
                    else
                    {
                        text.Append((char)d[pos]);
                        pos++;
                    }
                }
                pos += runs * 4 + extSize;
                _strings.Add(new XLSharedString(text.ToString()));
            }
        }

        public int Count { get { return _strings.Count; } }

        public XLSharedString this[int index] { get { return _strings[index]; } }

        public override string RecordInformation
        {
            get { return base.RecordInformation + ": " + _strings.Count + " strings"; }
        }
    }
}
