/*
 * Represents one BIFF record by the code and body length read from its 4-byte header, keeping only
 * the body's position in the workbook reader; the bytes are fetched on the first Data read, joined
 * with those of any continuation records attached through Add, and cached.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read
{
    public sealed class BiffRecord
    {
        private int _code;
        private int _length;
        private int _dataPos;
        private List<BiffRecord> _continueRecords = new List<BiffRecord>();
        private BiffWorkbookReader _file;
        private byte[] _data;

        /// <summary>
        /// Moves the reader past both header and body, so afterwards it points at the next record;
        /// the body position is taken after the header skip.
        /// </summary>
        public BiffRecord(byte[] streamData, int offset, BiffWorkbookReader file)
        {
            _code = IntegerHelper.getInt2(streamData, offset);
            _length = IntegerHelper.getInt2(streamData, offset + 2);            
            _file = file;
            _file.Skip(4);
            _dataPos = _file.StreamIndex;
            file.Skip(_length);
        }

        public int Length
        {
            get { return _length; }
        }

        public int Code
        {
            get { return _code; }
        }

        public void Add(BiffRecord record)
        {
            _continueRecords.Add(record);
        }

        public byte[] Data
        {
            get
            {
                if (_data == null)
                {
                    List<byte> outData = new List<byte>();

                    outData.AddRange(_file.Read(_dataPos, _length));
                    for (int i = 0; i < _continueRecords.Count; i++)
                    {
                        outData.AddRange(_continueRecords[i].Data);
                    }
                    _data = outData.ToArray();
                    // From here on Length reports the joined size of the record and its
                    // continuations rather than the header value.
                    _length = _data.Length;
                }

                return _data; 
            }
        }
    }
}
