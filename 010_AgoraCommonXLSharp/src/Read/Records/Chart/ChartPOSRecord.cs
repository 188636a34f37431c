/*
 * Keeps the position record only as its base record; none of its bytes are decoded into
 * properties.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Position information of a chart element.
    /// </summary>
    internal class ChartPOSRecord : BiffBaseRecord
    {
        public ChartPOSRecord(BiffRecord record) : base(record)
        {
        }

    }
}
