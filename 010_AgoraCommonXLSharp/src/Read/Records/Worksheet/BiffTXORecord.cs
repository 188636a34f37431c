/*
 * Holds a text box record: the constructor decodes alignment, lock state, rotation and two length
 * fields from the fixed header, while the text itself and its formatting bytes are not read here
 * and have to be supplied afterwards through the TextBuffer setter and AppendFormattingData. The
 * associated object record is likewise attached from outside through ObjRecord.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.XLDrawings;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffTXORecord : BiffBaseRecord
    {
        // Variables

        private XLTextboxOrientation _textRotation;

        private int _textLength;
        private int _formatRunsLength;

        private bool _isLockedText;

        private XLTextboxHorizontalAlignments _horAlign = XLTextboxHorizontalAlignments.Left;
        private XLTextboxVerticalAlignments _vertAlign = XLTextboxVerticalAlignments.Top;

        private string _textBuffer = "";
        private List<byte> _formattingData = new List<byte>();
        private BiffObjRecord _objRecord;

        // Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffTXORecord(BiffRecord record) : base(record)
        {
            // The 16-bit option word at offset 0 packs horizontal alignment in bits 1 to 3,
            // vertical alignment in bits 4 to 6 and the lock value in bits 9 to 11.
            int grbit = IntegerHelper.getInt2(Record.Data);
            _textRotation = (XLTextboxOrientation)IntegerHelper.getInt2(Record.Data, 2);
            // Offsets 4 to 9 are skipped; the text length comes from offset 10 and the formatting
            // run length from offset 12.
            _textLength = IntegerHelper.getInt2(Record.Data, 10);
            _formatRunsLength = IntegerHelper.getInt2(Record.Data, 12);
            _horAlign = (XLTextboxHorizontalAlignments)((grbit >> 1) & 0x7);
            _vertAlign = (XLTextboxVerticalAlignments)((grbit >> 4) & 0x7);
            // Locked only when the three-bit field equals exactly 1. Example: option word 0x0212
            // gives horizontal (0x212 >> 1) & 7 = 1, vertical (0x212 >> 4) & 7 = 1 and lock (0x212
            // >> 9) & 7 = 1, so true.
            _isLockedText = (((grbit >> 9) & 0x7) == 1);
        }

        public BiffObjRecord ObjRecord
        {
            get { return _objRecord; }
            set { _objRecord = value; }
        }

        public string TextBuffer
        {
            get { return _textBuffer; }
            set { _textBuffer = value; }
        }

        public byte[] TextFormattingData
        {
            // Returns a fresh array copy on each call, so changing it does not affect the stored
            // bytes.
            get { return _formattingData.ToArray(); }
        }

        /// <summary>
        /// Successive calls concatenate in call order, so pieces must be appended in the order they
        /// appear.
        /// </summary>
        public void AppendFormattingData(byte[] data)
        {
            _formattingData.AddRange(data);
        }

        public XLTextboxHorizontalAlignments HorizontalAlignment
        {
            get { return _horAlign; }
        }

        public XLTextboxVerticalAlignments VerticalAlignment
        {
            get { return _vertAlign; }
        }

        public bool IsLockedText
        {
            get { return _isLockedText; }
        }

        public XLTextboxOrientation TextRotation
        {
            get { return _textRotation; }
        }

        public int TextLength
        {
            get { return _textLength; }
        }

        public int FormatRunsLength
        {
            get { return _formatRunsLength; }
        }

        public override string RecordInformation
        {
            get
            {
                string s = "TXO Record Information\r\n";
                s = s + " Text Rotation = " + _textRotation + "\r\n";
                s = s + " Text Length = " + _textLength + "\r\n";
                s = s + " Text Format Runs = " + _formatRunsLength + "\r\n";
                s = s + " Text Locked = " + _isLockedText + "\r\n";
                s = s + " Text H Align = " + _horAlign + "\r\n";
                s = s + " Text V Align = " + _vertAlign + "\r\n";
                s = s + " Text Buffer = " + _textBuffer + "\r\n";

                return s;
            }
        }
    }
}
