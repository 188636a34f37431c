using Agora.Common.XLSharp.Helpers;
namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    internal class BiffDefaultRowHeightRecord : BiffBaseRecord
    {
        int _rowHeight=255;
        private XLDefaultRowHeightMode _mode=XLDefaultRowHeightMode.DyZero;

        public BiffDefaultRowHeightRecord(BiffRecord record) : base(record)
        {
            int flag = IntegerHelper.getInt2(Record.Data);
            //Bit 0 - dyxUnsynced height differs from the standard height dyx
            if ((flag & 1) == 1)
                _mode=XLDefaultRowHeightMode.Unsynced;
            //Bit 1 - dyxDefault is zero height  
            else if ((flag & 2) != 0)
                _mode=XLDefaultRowHeightMode.DyZero;
            //Bit 2 - dyxDefault row height is above the standard height
            else if ((flag & 4) != 0)
                _mode=XLDefaultRowHeightMode.ExAsc;
            //Bit 3 - dyxDefault row height is below the standard height  
            else if ((flag & 8) != 0)
                _mode=XLDefaultRowHeightMode.ExDsc;

            if (Record.Length > 2)
                _rowHeight = IntegerHelper.getInt2(Record.Data, 2);
        }

        public XLDefaultRowHeightMode HeightMode
        {
            get { return _mode; }
        }

        public int RowHeight
        {
            get { return _rowHeight; }
        }
    }
}
