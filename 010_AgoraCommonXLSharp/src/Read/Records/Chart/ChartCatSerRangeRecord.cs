/*
 * Reads category axis scaling: three 16-bit counts at offsets 0, 2 and 4, then a flags word at
 * offset 6 whose low three bits give crossing and order options.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Scaling of a category axis: where the value axis crosses, label and tick frequency.
    /// </summary>
    internal class ChartCatSerRangeRecord : BiffBaseRecord
    {
        public ChartCatSerRangeRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            CategoryCross = IntegerHelper.getInt2(d, 0);
            LabelFrequency = IntegerHelper.getInt2(d, 2);
            TickFrequency = IntegerHelper.getInt2(d, 4);
            // A flags word of 0x0005 sets IsCrossBetween and IsReverse and leaves IsCrossMax
            // false.
            IsCrossBetween = (IntegerHelper.getInt2(d, 6) & 0x1) != 0;
            IsCrossMax = (IntegerHelper.getInt2(d, 6) & 0x2) != 0;
            IsReverse = (IntegerHelper.getInt2(d, 6) & 0x4) != 0;
        }

        public int CategoryCross { get; private set; }
        public int LabelFrequency { get; private set; }
        public int TickFrequency { get; private set; }
        public bool IsCrossBetween { get; private set; }
        public bool IsCrossMax { get; private set; }
        public bool IsReverse { get; private set; }
    }
}
