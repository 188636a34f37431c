using System;
using System.Drawing;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records.Formulas;
using Agora.Common.XLSharp.XLCharting;

namespace Agora.Common.XLSharp.Read.Records.Chart
{
    /// <summary>
    /// Links a series part or a text to its data: direct values, or a formula that refers to sheet cells.
    /// </summary>
    internal class ChartAIRecord : BiffBaseRecord
    {
        public ChartAIRecord(BiffRecord record) : base(record)
        {
            byte[] d = Record.Data;
            LinkMode = (XLChartAILinkModes)d[0];
            ReferenceMode = (XLChartAIReferenceTypes)d[1];
            NumberFormatIndex = IntegerHelper.getInt2(d, 4);
            Formula = IntegerHelper.getInt2(d, 6) > 0 ? FormulaFactory.ReadFormula(d, 8) : null;
        }

        public XLChartAILinkModes LinkMode { get; private set; }
        public XLChartAIReferenceTypes ReferenceMode { get; private set; }
        public int NumberFormatIndex { get; private set; }
        public FormulaBase Formula { get; private set; }
    }
}
