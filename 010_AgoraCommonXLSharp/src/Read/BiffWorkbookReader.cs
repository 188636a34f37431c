using System;
using System.Collections.Generic;
using System.IO;
using NPOI.POIFS.FileSystem;
using Agora.Common.XLSharp.Exceptions;
using Agora.Common.XLSharp.Read.Records;

namespace Agora.Common.XLSharp.Read
{
    /// <summary>
    /// Reads the workbook stream out of the OLE2 compound file and splits it into records. Continue
    /// records are attached to the record before them. The reader keeps a current position that
    /// the sheet readers move with Next, and collects the interpreted records through AddRecord.
    /// </summary>
    public class BiffWorkbookReader
    {
        private byte[] _stream;
        private int _streamIndex;
        private List<BiffRecord> _records = new List<BiffRecord>();
        private List<int> _offsets = new List<int>();
        /// <summary>
        /// Own length of each record and of each of its continue records, for records whose
        /// strings restart their flags at a continue boundary (the shared string table).
        /// </summary>
        private Dictionary<BiffRecord, List<int>> _segments = new Dictionary<BiffRecord, List<int>>();
        private int _current;
        private XLWorkbook _workbook;
        private List<BiffBaseRecord> _baseRecords = new List<BiffBaseRecord>();

        internal BiffWorkbookReader(Stream compoundFile, XLWorkbook workbook)
        {
            _workbook = workbook;
            _stream = ReadWorkbookStream(compoundFile);

            BiffRecord last = null;
            while (_streamIndex + 4 <= _stream.Length)
            {
                int offset = _streamIndex;
                BiffRecord record = new BiffRecord(_stream, offset, this);
                if (record.Code == (int)BiffRecordCodes.Continue && last != null)
                {
                    last.Add(record);
                    _segments[last].Add(record.Length);
                    continue;
                }
                _records.Add(record);
                _offsets.Add(offset);
                _segments[record] = new List<int> { record.Length };
                last = record;
            }
            if (_records.Count == 0)
                throw new InvalidBiffStreamException("The workbook stream holds no records.");
            _current = 0;
        }

        /// <summary>
        /// BIFF8 files keep their records in the "Workbook" stream, BIFF5/7 files in "Book".
        /// </summary>
        private static byte[] ReadWorkbookStream(Stream compoundFile)
        {
            POIFSFileSystem fs = new POIFSFileSystem(compoundFile);
            string name = fs.Root.HasEntry("Workbook") ? "Workbook" : (fs.Root.HasEntry("Book") ? "Book" : null);
            if (name == null)
                throw new InvalidBiffFileException("The file holds no workbook stream.");
            using (DocumentInputStream input = fs.CreateDocumentInputStream(name))
            using (MemoryStream ms = new MemoryStream())
            {
                input.CopyTo(ms);
                return ms.ToArray();
            }
        }

        public XLWorkbook Workbook { get { return _workbook; } }

        /// <summary>Position in the raw stream while records are being split.</summary>
        public int StreamIndex { get { return _streamIndex; } }

        public void Skip(int count)
        {
            _streamIndex += count;
        }

        /// <summary>Copies bytes out of the raw stream; a length past the end is cut short.</summary>
        public byte[] Read(int position, int length)
        {
            length = Math.Max(0, Math.Min(length, _stream.Length - position));
            byte[] data = new byte[length];
            Array.Copy(_stream, position, data, 0, length);
            return data;
        }

        public BiffRecord Current { get { return _records[_current]; } }

        /// <summary>True once the current record is the last one of the stream.</summary>
        public bool EOF { get { return _current >= _records.Count - 1; } }

        public BiffRecord Next()
        {
            if (_current < _records.Count - 1)
                _current++;
            return _records[_current];
        }

        /// <summary>The record a given distance after the next one, without moving; null past the end.</summary>
        public BiffRecord PeekNext(int skip)
        {
            int index = _current + 1 + skip;
            return index < _records.Count ? _records[index] : null;
        }

        /// <summary>
        /// Moves to the record that starts at the given stream offset (a BoundSheet position).
        /// </summary>
        public bool MoveTo(int streamOffset)
        {
            int index = _offsets.BinarySearch(streamOffset);
            if (index < 0) return false;
            _current = index;
            return true;
        }

        public List<int> GetSegmentLengths(BiffRecord record)
        {
            List<int> lengths;
            return _segments.TryGetValue(record, out lengths) ? lengths : new List<int> { record.Length };
        }

        public void AddRecord(BiffBaseRecord record)
        {
            if (record != null)
                _baseRecords.Add(record);
        }

        internal List<BiffBaseRecord> Records { get { return _baseRecords; } }
    }
}
