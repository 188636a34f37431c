/*
 * Reads one flag, bit 0 of the 16-bit word at offset 0, as whether the filled radar group has
 * labels.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A filled radar chart group.
    /// </summary>
    internal class ChartRadarAreaRecord : BiffBaseRecord
    {
        public ChartRadarAreaRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            HasLabels = (IntegerHelper.getInt2(d, 0) & 0x1) != 0;
        }

        public bool HasLabels { get; private set; }
    }
}
