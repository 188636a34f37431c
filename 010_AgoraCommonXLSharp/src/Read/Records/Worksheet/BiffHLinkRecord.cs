/*
 * Parses a hyperlink record into its cell range, an optional description and target frame, and one
 * target: a URL, a file path or a workbook location. The constructor reads the range and an
 * options word at fixed offsets, then walks the rest with a running offset. Each optional part
 * therefore shifts where the next one starts. The link type picked from the options decides which
 * of URL, File or Location gets a value.
 */
using System;
using System.Text;
using Agora.Common.XLSharp.Helpers;
using Agora.Common;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    public class BiffHLinkRecord : BiffBaseRecord
    {

        int _firstRow;
        int _firstColumn;
        int _lastRow;
        int _lastColumn;
        string _url;
        string _location;
        string _file;
        string _description;
        string _targetFrame;

        bool _hasDescription;
        bool _hasTargetFrame;

        XLHLinkTypes _linkType=XLHLinkTypes.URLLink;

        public enum XLHLinkTypes:int
        {
            URLLink=0,
            FileLink=1,
            WorkbookLink=2
        }

        public BiffHLinkRecord(BiffRecord record) : base(record)
        {
            _firstRow = IntegerHelper.getInt2(Record.Data);
            _lastRow = IntegerHelper.getInt2(Record.Data, 2);
            _firstColumn = IntegerHelper.getInt2(Record.Data, 4);
            _lastColumn = IntegerHelper.getInt2(Record.Data, 6);
            // The options sit at byte 28, and the variable part starts right after them at byte
            // 32; bytes 8 to 27 are not read.
            int options = IntegerHelper.getInt4(Record.Data, 28);
            int offset = 32;

            // A description is present when either bit 0x04 or bit 0x10 is set, and a target frame
            // when bit 0x80 is set.
            _hasDescription = ((options & 0x14) == 0 ? false : true);
            _hasTargetFrame = ((options & 0x80) == 0 ? false : true);
            int length;
            if (_hasDescription)
            {
                // The description length counts characters including a terminator. Only length - 1
                // characters are read, but the offset moves past all of the length two-byte
                // characters.
                length = IntegerHelper.getInt4(Record.Data, offset);
                offset += 4;
                _description = StringHelper.getUnicodeString(Record.Data, offset, length - 1);
                offset += (length * 2);
            }

            if (_hasTargetFrame)
            {
                length = IntegerHelper.getInt4(Record.Data, offset);
                offset += 4;
                _targetFrame = StringHelper.getUnicodeString(Record.Data, offset, length);
                offset += (length * 2);
            }

            // With bits 0x1 and 0x2 both set, the link is a URL unless the next byte is 0x03,
            // which makes it a file. With only bit 0x1 set, it is a file unless the next byte is
            // 0xE0, which makes it a URL. Otherwise bit 0x8 gives a workbook link, and with none
            // of these the URLLink default stays.
            if ((options & 0x3) == 0x3)
            {
                _linkType = XLHLinkTypes.URLLink;
                if (Record.Data[offset] == 0x3)
                {
                    _linkType = XLHLinkTypes.FileLink;
                }
            } 
            else if ((options & 0x1) != 0)
            {
                _linkType = XLHLinkTypes.FileLink;
                if (Record.Data[offset] == 0xe0)
                {
                    _linkType = XLHLinkTypes.URLLink;
                }
            } 
            else if ((options & 0x8) != 0)
            {
                _linkType = XLHLinkTypes.WorkbookLink;
            }
            switch (_linkType)
            {
                case XLHLinkTypes.URLLink:
                    // URL targets skip 16 bytes, then read a four-byte byte count. length / 2 - 1
                    // two-byte characters are read, so a count of 20 gives 9 characters, and
                    // everything from the first NUL onward is cut off.
                    offset += 16;
                    length = IntegerHelper.getInt4(Record.Data, offset);
                    offset += 4;
                    _url = StringHelper.getUnicodeString(Record.Data, offset, length / 2 - 1);
                    if (_url.IndexOf('\0') != -1)
                        _url = _url.Substring(0, _url.IndexOf('\0'));

                    offset += (length * 2);
                    break;
                case XLHLinkTypes.FileLink:
                    // File targets skip 16 bytes, read a two-byte count of parent levels and a
                    // four-byte byte count, then decode length - 1 bytes as Latin-1 (code page
                    // 28591).
                    offset += 16;
                    int upLevels = IntegerHelper.getInt2(Record.Data, offset);
                    offset += 2;
                    length = IntegerHelper.getInt4(Record.Data, offset);
                    offset += 4;
                    _file = Encoding.GetEncoding(28591).GetString(Record.Data, offset, length - 1);
                    offset += length;
                    // Each level adds a leading ..\ segment, so two levels and a.xls give
                    // ..\..\a.xls.
                    if (upLevels > 0)
                    {
                        StringBuilder sb = new StringBuilder();
                        for (int i = 0; i < upLevels; i++)
                            sb.Append(@"..\");
                        sb.Append(_file);
                        _file = sb.ToString();
                    }
                    break;
                case XLHLinkTypes.WorkbookLink:
                    // Workbook locations have no 16-byte skip: the four-byte character count is
                    // read at the current offset, and length - 1 two-byte characters follow it.
                    length=IntegerHelper.getInt4(record.Data,offset);
                    _location = StringHelper.getUnicodeString(Record.Data, offset + 4, length-1);
                    break;
            }
        }

        public override string RecordInformation
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("Hyperlink Type = " + _linkType.ToString());
                sb.AppendLine("[" + _firstRow + "," + _firstColumn + "]-[" + _lastRow + "," + _lastColumn + "]");
                if (_hasDescription)
                    sb.AppendLine("Description = " + _description);
                if (_hasTargetFrame)
                    sb.AppendLine("Target Frame = " + _targetFrame);
                switch (_linkType)
                {
                    case XLHLinkTypes.URLLink:
                        sb.AppendLine("URL = " + _url);
                        break;
                    case XLHLinkTypes.FileLink:
                        sb.AppendLine("File = " + _file);
                        break;
                    case XLHLinkTypes.WorkbookLink:
                        sb.AppendLine("Location = " + _location);
                        break;
                }
                return sb.ToString();
            }
        }

        public string TargetFrame
        {
            get { return _targetFrame; }
        }

        public string Description
        {
            get { return _description; }
        }

        public string File
        {
            get { return _file; }
        }

        public string Location
        {
            get { return _location; }
        }

        public string URL
        {
            get { return _url; }
        }

        public bool HasTargetFrame
        {
            get { return _hasTargetFrame; }
        }

        public bool HasDescription
        {
            get { return _hasDescription; }
        }

        public XLHLinkTypes LinkType
        {
            get { return _linkType; }
        }

        public int FirstRow
        {
            get { return _firstRow; }
        }

        public int LastRow
        {
            get { return _lastRow; }
        }

        public int FirstColumn
        {
            get { return _firstColumn; }
        }

        public int LastColumn
        {
            get { return _lastColumn; }
        }

    }
}
