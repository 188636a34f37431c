/*
 * Decodes a regroup items record into a list of EscherRegroupItem pairs, each holding an old and a
 * new ID. The constructor fills the list once from the payload. RegroupCount, GetRegroupItemAt and
 * ToString only read the list afterwards, though each item's IDs stay settable.
 */
using System;
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Escher.Local
{
    /// <summary>
    /// Mutable pair of old and new IDs; the parameterless constructor leaves both at 0.
    /// </summary>
    internal class EscherRegroupItem
    {
        private int _oldID = 0;
        private int _newID = 0;

        public EscherRegroupItem()
        {
        }

        public EscherRegroupItem(int oldID, int newID)
        {
            _newID = newID;
            _oldID = oldID;
        }

        public int OldID
        {
            get { return _oldID; }
            set { _oldID = value; }
        }

        public int NewID
        {
            get { return _newID; }
            set { _newID = value; }
        }
    }

    internal class EscherRegroupItemsRecord : EscherBaseRecord
    {
        private List<EscherRegroupItem> _regroupItems = new List<EscherRegroupItem>();

        public EscherRegroupItemsRecord(Int32 length, Int32 version, Int32 offset, BiffRecord record)
            : base(XLEscherRecordTypes.RegroupItems, length, version, offset, record, false)
        {
            Int32 first = 0;
            Int32 second = 0;
            // Each entry takes 4 bytes: a 2-byte old ID followed by a 2-byte new ID. Length 12
            // yields three items at offset, offset+4 and offset+8. Length 10 yields two, with the
            // last 2 bytes dropped by integer division, and length 0 yields none.
            for (Int32 i = 0; i < length / 4; i++)
            {
                first = IntegerHelper.getInt2(Record.Data, offset + (i * 4));
                second = IntegerHelper.getInt2(Record.Data, offset + (i * 4) + 2);
                _regroupItems.Add(new EscherRegroupItem(first, second));
            }
        }

        public int RegroupCount
        {
            get { return _regroupItems.Count; }
        }

        /// <summary>
        /// The index is zero-based; any value outside 0 to RegroupCount-1 makes the list indexer
        /// throw ArgumentOutOfRangeException.
        /// </summary>
        public EscherRegroupItem GetRegroupItemAt(int index)
        {
            return _regroupItems[index];
        }

        public override string ToString()
        {
            string result = "Regroup Item Record\r\n";
            result += " Regroup Count = " + _regroupItems.Count + "\r\n";
            for (int i = 0; i < _regroupItems.Count; i++)
            {
                // The dump numbers lines from 1, although GetRegroupItemAt counts from 0.
                result += " " + (i + 1) + ") Old ID = " + _regroupItems[i].OldID + ", New ID = " + _regroupItems[i].NewID + "\r\n";
            }

            return result;
        }
    }
}
