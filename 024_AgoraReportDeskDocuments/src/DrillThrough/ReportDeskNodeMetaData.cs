/*
 * Stores drill-through metadata entries for a grid of report cells, either held in memory keyed by
 * row and column or read on demand from a packed binary buffer. The public constructor plus Add
 * builds the in-memory grid, and ToBlob writes it as a 24-byte header, one 5-byte block per cell
 * in row-major order, then the serialized entries. FromBlob loads that buffer and parses only the
 * header. GetMetaDataAt then seeks to the cell's block, reads its type and data offset, and
 * deserializes just that entry through the factory.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Agora.ReportDesk.Common;

namespace Agora.ReportDesk.Documents.DrillThrough
{
    // Header: (24 bytes)
    // Version, Page, Rows, OffsetRows, Columns, OffsetColumns
    // Blocks: (5 bytes per block)
    //   rows * columns of blocks
    //   type of data, offset to actual data
    // Data: (Variable sized)
    //   active data streamed after all blocks
    public class ReportDeskNodeMetaData
    {
        /// <summary>
        /// Written first by ToBlob and checked on load, so a buffer holding any other version makes
        /// the binary constructor throw.
        /// </summary>
        private const int VERSIONNUMBER = 3;
        /// <summary>
        /// Six Int32 header fields of 4 bytes each.
        /// </summary>
        private const int HEADERINFOSIZE = 24; //Bytes
        /// <summary>
        /// One type byte followed by an Int32 offset into the data section.
        /// </summary>
        private const int HEADERDATAENTRYSIZE = 5; //Bytes

        #region Fields
        private int _page;
        private int _rows;
        private int _columns;
        private int _offsetRows;
        private int _offsetColumns;
        /// <summary>
        /// In-memory entries keyed as "row,column". GetMetaDataAt reads them only when not in
        /// binary mode.
        /// </summary>
        private Dictionary<string, ReportDeskMetaEntryBase> _metaData = new Dictionary<string, ReportDeskMetaEntryBase>();
        private BinaryReader _br;
        private bool _inBinaryMode = true;
        private int _version;
        #endregion

        public ReportDeskNodeMetaData()
        {
            _inBinaryMode = false;
        }

        private ReportDeskNodeMetaData(byte[] data)
        {
            _inBinaryMode = true;            
            _br = new BinaryReader(new MemoryStream(data));
            // The header must be read in the same order ToBlob writes it: version, page, rows,
            // offset rows, columns, offset columns.
            _version = _br.ReadInt32();

            if (_version != VERSIONNUMBER)
                throw new Exception("Version Mismatch. Please Republishing Data To Get Back In Sync");

            _page = _br.ReadInt32();
            _rows = _br.ReadInt32();
            _offsetRows = _br.ReadInt32();
            _columns = _br.ReadInt32();
            _offsetColumns = _br.ReadInt32();
        }

        public void Add(ReportDeskMetaEntryBase data)
        {
            // Dictionary.Add throws if an entry for the same row and column was already added.
            _metaData.Add(data.Row + "," + data.Column, data);
        }
        public ReportDeskMetaEntryBase GetMetaDataAt(int row, int column)
        {
            if (_inBinaryMode)
            {
                //Schritt 1: Position / Offset berechnen
                int reducedRow = row - _offsetRows;
                int reducedColumn = column - _offsetColumns;
                // Cells are stored row-major relative to the offsets, e.g. offsetRows 10,
                // offsetColumns 2, columns 4, cell (11,3) gives reduced (1,1) and position 24 +
                // (1*4+1)*5 = 49.
                int position = HEADERINFOSIZE + (reducedRow * _columns + reducedColumn) * HEADERDATAENTRYSIZE;

                // All lookups share this one reader, so each call moves its position before
                // reading.
                _br.BaseStream.Position = position;

                ReportDeskMetaEntryType entryType = (ReportDeskMetaEntryType)_br.ReadByte();
                int offset = _br.ReadInt32();

                //Jetzt muessen wir noch die eigentlichen Metadaten passend initialisieren, nachdem wir die fixen Ausmasse des restlichen Headers kennen
                _br.BaseStream.Position = HEADERINFOSIZE + (_rows * _columns * HEADERDATAENTRYSIZE) + offset;
                ReportDeskMetaEntryBase entry = ReportDeskMetaFactory.ToMeta(entryType);
                entry.Deserialize(_br);

                return entry;
            }
            else
            {
                // Throws KeyNotFoundException when no entry was added for this cell.
                return _metaData[row + "," + column];
            }

        }

        public int OffsetRows
        {
            get
            {
                return _offsetRows;
            }
            set
            {
                _offsetRows = value;
            }
        }
        public int OffsetColumns
        {
            get
            {
                return _offsetColumns;
            }
            set
            {
                _offsetColumns = value;
            }
        }

        public int Page
        {
            get
            {
                return _page;
            }
            set
            {
                _page = value;
            }
        }

        public int Version
        {
            get
            { return _version; }
        }

        public int Rows
        {
            get
            {
                return _rows;
            }
            set
            {
                _rows = value;
            }
        }
        public int Columns
        {
            get
            {
                return _columns;
            }
            set
            {
                _columns = value;
            }
        }

        public static ReportDeskNodeMetaData FromBlob(ReportDeskBlob blob)
        {
            // Reads the blob's binary data under a fixed key and parses only its header; entries
            // are read later per cell.
            return new ReportDeskNodeMetaData(blob.GetBinaryData(Convert.ToChar(65 - 48) + "" + Convert.ToChar(16 * 8 + 7) + Convert.ToChar(16 * 0 + 5) + Convert.ToChar(255 + 1) + Convert.ToChar(204 - 92) + "-" + Convert.ToChar(6 * 6 + 15) + Convert.ToChar((7 - 002) * 22) + Convert.ToChar(106 + 2) + Convert.ToChar(4 * 20 - 1)));
        }


        public void ToBlob(ReportDeskBlob blob)
        {
            //Speicherung:
            //Header:
            //Version
            //Page
            //Rows
            //OffsetRows
            //Columns
            //OffsetColumns

            //Blocks:
            //MetaData.Type, Offset

            //RawData:
            //MetaData

            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            bw.Write(VERSIONNUMBER);
            bw.Write(_page);
            bw.Write(_rows);
            bw.Write(_offsetRows);
            bw.Write(_columns);
            bw.Write(_offsetColumns);

            MemoryStream msMetaData = new MemoryStream();
            BinaryWriter bwMetaData = new BinaryWriter(msMetaData);

            // Every cell in the offset range needs an entry, or the dictionary indexer throws. The
            // row-major order matches the position formula in GetMetaDataAt.
            for (int row = _offsetRows; row < _offsetRows + Rows; row++)
            {
                for (int column = _offsetColumns; column < _offsetColumns + Columns; column++)
                {
                    bw.Write((byte)_metaData[row + "," + column].Type);
                    // The offset is the number of entry bytes already written, so the first cell
                    // gets 0 and each later one points past its predecessors.
                    bw.Write((int)bwMetaData.BaseStream.Length);
                    _metaData[row + "," + column].Serialize(bwMetaData);
                }

            }
            bwMetaData.Close();
            // The serialized entries are appended after all blocks, forming the data section.
            bw.Write(msMetaData.ToArray());
            msMetaData.Close();

            blob.SetBinaryData(ReportDeskBlob.MediaTypes.UncompressedBuffer, ms.ToArray());
            ms.Close();
        }

    }
}
