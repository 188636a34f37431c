/*
 * Holds a trend line record as its base record only; no fields are decoded from its data.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// A trend line of a series.
    /// </summary>
    internal class ChartSerAuxTrendRecord : BiffBaseRecord
    {
        public ChartSerAuxTrendRecord(BiffRecord record) : base(record)
        {
        }

    }
}
