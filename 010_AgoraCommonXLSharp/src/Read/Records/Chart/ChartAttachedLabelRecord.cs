/*
 * Turns the first 16-bit word of a data label record into six booleans, one bit each from 0x01 up
 * to 0x20; nothing else in the record is decoded.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Which data labels a series or point shows.
    /// </summary>
    internal class ChartAttachedLabelRecord : BiffBaseRecord
    {
        public ChartAttachedLabelRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            // The word is read again for each bit; 0x0011 shows values and labels, while 0x0021
            // shows values and bubble sizes.
            IsShowValue = (IntegerHelper.getInt2(d, 0) & 0x1) != 0;
            IsShowPercent = (IntegerHelper.getInt2(d, 0) & 0x2) != 0;
            IsShowLabelPercent = (IntegerHelper.getInt2(d, 0) & 0x4) != 0;
            IsSmoothedLine = (IntegerHelper.getInt2(d, 0) & 0x8) != 0;
            IsShowLabel = (IntegerHelper.getInt2(d, 0) & 0x10) != 0;
            IsShowBubbleSized = (IntegerHelper.getInt2(d, 0) & 0x20) != 0;
        }

        public bool IsShowValue { get; private set; }
        public bool IsShowPercent { get; private set; }
        public bool IsShowLabelPercent { get; private set; }
        public bool IsSmoothedLine { get; private set; }
        public bool IsShowLabel { get; private set; }
        public bool IsShowBubbleSized { get; private set; }
    }
}
