/*
 * Decodes a chart object-link record: a two-byte link type followed by two two-byte indexes. They
 * are read once in the constructor and exposed through properties and a three-line summary.
 */
using System.Text;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.XLCharting;
namespace Agora.Common.XLSharp.Read.Records.Chart
{
    internal class ChartObjectLinkRecord : BiffBaseRecord
    {
        /// <summary>
        /// The value read in the constructor always replaces this EntireChart initializer.
        /// </summary>
        private XLChartObjectLinkTypes _linkType = XLChartObjectLinkTypes.EntireChart;
        private int _link1Index;
        private int _link2Index;

        public ChartObjectLinkRecord(
            BiffRecord record )
            : base(record)
        {
            // The cast keeps unnamed values. The two indexes at offsets 2 and 4 are stored as read
            // and not interpreted here.
            _linkType = (XLChartObjectLinkTypes)IntegerHelper.getInt2(Record.Data);
            _link1Index = IntegerHelper.getInt2(Record.Data, 2);
            _link2Index = IntegerHelper.getInt2(Record.Data, 4);
        }

        public XLChartObjectLinkTypes LinkType { get { return _linkType; } }
        public int Link1Index { get { return _link1Index; } }
        public int Link2Index { get { return _link2Index; } }

        public override string RecordInformation
        {
            get
            {
                StringBuilder info = new StringBuilder();
                info.AppendLine("Chart Object Link Record");
                info.AppendLine("  Link Type = " + _linkType);
                info.AppendLine("  Link 1 Index = " + _link1Index);
                info.AppendLine("  Link 2 Index = " + _link2Index);
                    
                return info.ToString();
            }
        }
    }
}
