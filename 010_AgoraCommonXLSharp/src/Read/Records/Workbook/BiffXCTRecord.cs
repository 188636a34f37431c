/*
 * Reads the count and sheet index fields of an XCT record and formats them for RecordInformation.
 */
using System;
using System.Text;
using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Workbook
{
    internal class BiffXCTRecord : BiffBaseRecord
    {
        private int _count;
        private int _index;

        public BiffXCTRecord(BiffRecord record, bool IsBiff8)
            : base(record)
        {
            // The count comes from the first two bytes in every format.
            _count = IntegerHelper.getInt2(Record.Data);

            // The index is read only from BIFF8 data. For earlier formats it stays 0, and
            // RecordInformation still prints that 0 as a sheet index.
            if (IsBiff8)
            {
                _index = IntegerHelper.getInt2(Record.Data, 2);
            }
         
        }

        public override string RecordInformation
        {
            get
            {
                StringBuilder sb = new StringBuilder();
                sb.AppendLine("XCT Record");
                sb.AppendLine("An XCT record precedes a CRN record. The XCT and CRN records are grouped with their associated SUPBOOK record.");
                sb.AppendLine("  Count of CRN Records That Follow = " + _count);
                sb.AppendLine("  Index (0-based) to sheet tab associated with the CRN record(s) = " + _index);
                return sb.ToString();
            }
        }

    }
}
