/*
 * Parses a cell note record whose layout depends on the caller's BIFF8 flag. BIFF8 data yields
 * visibility, an object ID and an author, while older data yields the note text itself. The
 * constructor never fills the TXORecord property, so the caller must assign it. RecordInformation
 * uses the object ID to tell the two layouts apart.
 */
using System;
using System.Text;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffNoteRecord : BiffBaseRecord
    {
        private int _row;
        private int _column;
        private bool _isVisible;
        /// <summary>
        /// -1 marks that no object ID was read, which holds for every record parsed with the older
        /// layout.
        /// </summary>
        private int _objectID=-1;
        private string _author="";
        private string _noteBuffer="";
        private BiffTXORecord _txtRecord;
        

        public BiffNoteRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            _row = IntegerHelper.getInt2(record.Data);
            _column = IntegerHelper.getInt2(record.Data, 2);

            if (isBiff8)
            {
                // Bit 1 of the two-byte flags at offset 4 sets visibility, so a flags value of 2
                // gives true and 1 gives false.
                int iTemp = IntegerHelper.getInt2(record.Data, 4);
                _isVisible = ((iTemp >> 1) & 1) == 1;

                _objectID = IntegerHelper.getInt2(record.Data, 6);

                // The author is a two-byte character count at offset 8, a flag byte at offset 10
                // where 0 means one-byte characters, and the text from offset 11.
                int stringLength= IntegerHelper.getInt2(record.Data, 8);
                if (record.Data[10] == 0)
                    _author = StringHelper.getASCIIString(record.Data, 11, stringLength);
                else
                    _author = StringHelper.getUnicodeString(record.Data, 11, stringLength);
            }
            else
            {
                // Older notes hold a two-byte length at offset 4 and one-byte text from offset 6.
                int strLength = IntegerHelper.getInt2(record.Data, 4);
                _noteBuffer = StringHelper.getASCIIString(record.Data, 6, strLength);
            }
        }

        public BiffTXORecord TXORecord
        {
            get { return _txtRecord; }
            set { _txtRecord = value; }
        }

        public string NoteBuffer
        {
            get { return _noteBuffer; }
        }

        public string Author
        {
            get { return _author; }
        }

        public int Row
        {
            get { return _row; }
        }

        public int Column
        {
            get { return _column; }
        }

        public bool IsVisible
        {
            get { return _isVisible; }
        }

        public int ObjectID
        {
            get { return _objectID; }
        }

        /// <summary>
        /// Gets the record information.
        /// </summary>
        /// <value>The record information.</value>
        public override string RecordInformation
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("Note Record Information");
                sb.AppendLine(" Row = " + _row);
                sb.AppendLine(" Column = " + _column);
                // Records without an object ID print the note text, and the others print the ID,
                // visibility and author.
                if (_objectID == -1)
                {
                    sb.AppendLine(" Note Buffer = " + _noteBuffer);
                }
                else
                {
                    sb.AppendLine(" Object ID = " + _objectID);
                    sb.AppendLine(" Is Visible = " + _isVisible);
                    sb.AppendLine(" Author = " + _author);
                }
                return sb.ToString();
            }
        }

    }
}
