/*
 * Reads four consecutive 16-bit words of a series record, at offsets 0, 2, 4 and 6: category type,
 * value type, category count and value count, all kept as plain integers.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A series: the kinds and counts of its categories and values.
    /// </summary>
    internal class ChartSeriesRecord : BiffBaseRecord
    {
        public ChartSeriesRecord(BiffRecord record, bool isBiff8) : base(record)
        {
            byte[] d = Record.Data;
            CategoryType = IntegerHelper.getInt2(d, 0);
            ValueType = IntegerHelper.getInt2(d, 2);
            CategoryCount = IntegerHelper.getInt2(d, 4);
            ValueCount = IntegerHelper.getInt2(d, 6);
        }

        public int CategoryType { get; private set; }
        public int ValueType { get; private set; }
        public int CategoryCount { get; private set; }
        public int ValueCount { get; private set; }
    }
}
