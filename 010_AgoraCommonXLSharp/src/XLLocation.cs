namespace Agora.Common.XLSharp
{
    /// <summary>
    /// A rectangle of a sheet: a drawing anchor (column and row with the fraction into the cell)
    /// or an area a defined name refers to.
    /// </summary>
    public class XLLocation
    {
        private double _x1, _y1, _x2, _y2;
        private int _sheetIndex = -1;

        public XLLocation()
        {
        }

        internal XLLocation(int sheetIndex, int topLeftRow, int topLeftColumn, int bottomRightRow, int bottomRightColumn)
        {
            _sheetIndex = sheetIndex;
            _y1 = topLeftRow;
            _x1 = topLeftColumn;
            _y2 = bottomRightRow;
            _x2 = bottomRightColumn;
        }

        /// <summary>
        /// An anchor's column comes with its offset in 1/1024 of the column width.
        /// </summary>
        internal void setX1(int column, int offset) { _x1 = column + offset / 1024.0; }
        internal void setX2(int column, int offset) { _x2 = column + offset / 1024.0; }
        /// <summary>
        /// An anchor's row comes with its offset in 1/256 of the row height.
        /// </summary>
        internal void setY1(int row, int offset) { _y1 = row + offset / 256.0; }
        internal void setY2(int row, int offset) { _y2 = row + offset / 256.0; }

        public double X1 { get { return _x1; } }
        public double Y1 { get { return _y1; } }
        public double X2 { get { return _x2; } }
        public double Y2 { get { return _y2; } }

        /// <summary>Index of the sheet a name's area lies on; -1 for another book.</summary>
        public int SheetIndex { get { return _sheetIndex; } }
        public int TopLeftRow { get { return (int)_y1; } }
        public int TopLeftColumn { get { return (int)_x1; } }
        public int BottomRightRow { get { return (int)_y2; } }
        public int BottomRightColumn { get { return (int)_x2; } }

        public override string ToString()
        {
            return "(" + _x1 + ", " + _y1 + ") - (" + _x2 + ", " + _y2 + ")";
        }
    }
}
