/*
 * Decodes a bar or column group: two 16-bit spacing values, then a flags word at offset 4 whose
 * bits 0 to 3 give orientation, stacking, percentage and shadow.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A bar or column chart group: overlap and gap between bars, orientation, stacking.
    /// </summary>
    internal class ChartBarRecord : BiffBaseRecord
    {
        public ChartBarRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            // The cast to short makes overlap signed, so a 16-bit value of 0xFFD8 becomes -40
            // rather than 65496; Gap gets no such cast.
            Overlap = (short)IntegerHelper.getInt2(d, 0);
            Gap = IntegerHelper.getInt2(d, 2);
            IsHorizontal = (IntegerHelper.getInt2(d, 4) & 0x1) != 0;
            IsStacked = (IntegerHelper.getInt2(d, 4) & 0x2) != 0;
            IsShowPercentage = (IntegerHelper.getInt2(d, 4) & 0x4) != 0;
            HasShadow = (IntegerHelper.getInt2(d, 4) & 0x8) != 0;
        }

        public int Overlap { get; private set; }
        public int Gap { get; private set; }
        public bool IsHorizontal { get; private set; }
        public bool IsStacked { get; private set; }
        public bool IsShowPercentage { get; private set; }
        public bool HasShadow { get; private set; }
    }
}
