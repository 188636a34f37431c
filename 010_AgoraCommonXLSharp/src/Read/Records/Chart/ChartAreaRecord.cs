/*
 * Reads three flag bits of the first 16-bit word into the area chart group's stacking, percentage
 * and shadow settings.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// An area chart group: stacked, in percent, shadowed.
    /// </summary>
    internal class ChartAreaRecord : BiffBaseRecord
    {
        public ChartAreaRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            // Each property tests one bit of the same word; 0x0005 gives stacked and shadowed but
            // not in percent.
            IsStacked = (IntegerHelper.getInt2(d, 0) & 0x1) != 0;
            IsInPercentage = (IntegerHelper.getInt2(d, 0) & 0x2) != 0;
            HasShadow = (IntegerHelper.getInt2(d, 0) & 0x4) != 0;
        }

        public bool IsStacked { get; private set; }
        public bool IsInPercentage { get; private set; }
        public bool HasShadow { get; private set; }
    }
}
