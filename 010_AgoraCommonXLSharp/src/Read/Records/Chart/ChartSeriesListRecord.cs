/*
 * Keeps the series list record as its base record only; the list of series is not decoded.
 */
using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// The series of a chart group.
    /// </summary>
    internal class ChartSeriesListRecord : BiffBaseRecord
    {
        public ChartSeriesListRecord(BiffRecord record) : base(record)
        {
        }

    }
}
