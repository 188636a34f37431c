/*
 * Classifies a supporting-book record from its payload and, for external books, pulls out the list
 * of strings it holds. The constructor first picks a type from the data length and leading bytes.
 * It then reads a sheet count for internal and external books and walks the string list for
 * external ones only. Count, Type, the indexer and RecordInformation expose that parsed state.
 */
using System;
using System.Collections.Generic;
using System.Text;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    internal class BiffSupBookRecord : BiffBaseRecord
    {
        private int _sheetCount;
        private XLSupportingBookTypes _type = XLSupportingBookTypes.Unknown;
        private List<string> _supportingBooks = new List<string>();


        /// <summary>
        /// Initializes a new instance of the <see cref="BiffSupBookRecord"/> class.
        /// </summary>
        /// <param name="record">The record.</param>
        public BiffSupBookRecord(BiffRecord record) : base(record)
        {
            // A four-byte payload is matched on its last two bytes: 0x01,0x04 gives Internal,
            // 0x01,0x3A gives Addin, and any other pair leaves Unknown.
            if (Record.Data.Length == 4)
            {
                if (Record.Data[2] == 0x1 && Record.Data[3] == 0x4)
                {
                    _type = XLSupportingBookTypes.Internal;
                }
                else if (Record.Data[2] == 0x1 && Record.Data[3] == 0x3a)
                {
                    _type = XLSupportingBookTypes.Addin;
                }
                else
                {
                    _type = XLSupportingBookTypes.Unknown;
                }
            }
            else if (Record.Data[0] == 0x0 && Record.Data[1] == 0x0)
            {
                _type = XLSupportingBookTypes.Link;
            }
            else
            {
                _type = XLSupportingBookTypes.External;
            }

            // Only internal and external books take the sheet count from the first two bytes;
            // Addin, Link and Unknown records keep a count of 0 and an empty string list.
            if (_type == XLSupportingBookTypes.Internal)
            {
                _sheetCount = IntegerHelper.getInt2(Record.Data);
            }
            else if (_type == XLSupportingBookTypes.External)
            {
                _sheetCount = IntegerHelper.getInt2(Record.Data);
                int offset = 2;
                int size = 0;
                // The loop runs Count + 1 times, so the list ends up one longer than Count; with
                // Count 2 it reads three strings. Each string is a two-byte character count
                // followed by a flag byte. A flag of 0 means one byte per character and any other
                // value two, which sets how far the offset moves past the text.
                for (int i = 0; i <= _sheetCount; i++)
                {
                    size = IntegerHelper.getInt2(Record.Data, offset);
                    offset += 2;
                    if (Record.Data[offset] == 0)
                    {
                        offset += 1;
                        _supportingBooks.Add(StringHelper.getASCIIString(Record.Data, offset, size));
                        offset += size;
                    }
                    else
                    {
                        offset += 1;
                        _supportingBooks.Add(StringHelper.getUnicodeString(Record.Data, offset, size));
                        offset += size * 2;
                    }
                }
            }
        }


        /// <summary>
        /// Gets the count.
        /// </summary>
        /// <value>The count.</value>
        public int Count
        {
            get { return _sheetCount; }
        }

        /// <summary>
        /// Gets the type.
        /// </summary>
        /// <value>The type.</value>
        public XLSupportingBookTypes Type
        {
            get { return _type; }
        }

        /// <summary>
        /// Gets the <see cref="System.String"/> at the specified index.
        /// </summary>
        public string this[int index]
        {
            get { return _supportingBooks[index]; }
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
                sb.AppendLine("Supporting Books");
                sb.AppendLine("  Type = " + _type);
                sb.AppendLine("  Count = " + _sheetCount);
                // Prints every parsed string, so an external book shows Count + 1 lines after the
                // type and count lines.
                for (int i = 0; i < _supportingBooks.Count; i++)
                {
                  sb.AppendLine(_supportingBooks[i]);
                }
                return sb.ToString();
            }
        }
    }
}
