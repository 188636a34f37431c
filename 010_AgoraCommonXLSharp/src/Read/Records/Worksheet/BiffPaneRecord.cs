using Agora.Common.XLSharp.Helpers;

namespace Agora.Common.XLSharp.Read.Records.Worksheet
{
    /// <summary>
    /// 
    /// The purpose of this record is to be able to freeze the panes in the normal grid mode, replacing the WINDOW2:fFrozen flag and records PANE and SELECTION. This record in normal grid mode has the same behavior as records PANE and SELECTION in the classic split pane mode.
    /// This record is written only if WINDOW2:fFrozen is true. If this record is not present in the stream when WINDOW2:fFrozen is true, then it is assumed that the defaults are in effect. The default explicit record values can be described as:
    /// 
    /// 
    /// This record stores the following information in the next table:
    /// * The location of the frozen split, which is specified once in both grid coordinates (records PANE:xSplit and PANE:ySplit) and then as both left/right and top/bottom positions.The stored grid coordinates always indicate the first row and the first combumn of pane 1(top left pane).
    /// * The offset into the sheet that remains in the upper left corner
    /// * The selection(s) present in each of the possible four panes
    /// * One of the panes is noted as the pane of focus
    /// 
    /// Frozen Panes and Versions of Excel
    /// The user interface for freezing panes described in [MS-XLUSER] section 2.3.2.1 has the following differences in behavior when compared to the classic split pane views. This may produce some unusual behavior in other applications when WINDOW2.fFrozen is true.
    /// 
    /// Frozen panes may only run down to the last filled column and over to the last filled row. If a frozen cell selection position is outside this cell range then the record value will be replaced by the last filled rows or columns. If the upper left corner of a pane is outside the filled cell data then no pane will be created and the selection (both anchor and active) are ignored.
    /// Rows/columns that are in the frozen panes will not scroll on the screen. However. excluding this region, the frozen panes sheets behave the same as one that has not been frozen. A save of the file will store the rows/colunms outside the frozen panes just as it would with no frozen panes.
    /// Only a selection cell in pane 1(top left pane) can become the active cell.
    /// </summary>
    internal class BiffPaneRecord : BiffBaseRecord
    {
        // ------------- Variables

        private int _frozenRows;
        private int _frozenColumns;
        private int _topRow;
        private int _leftColumn;
        private XLActiveFrozenPane _activePane;

        // ------------- Constructors

        /// <summary>
        /// 
        /// </summary>
        /// <param name="record">Biff record</param>
        public BiffPaneRecord(BiffRecord record) : base(record)
        {
            // PANE layout: bytes 0-1 frozen columns, 2-3 frozen rows, 4-5 top row, 6-7 left
            // column, 8-9 active pane; columns come before rows in the record.
            _frozenColumns = IntegerHelper.getInt2(Record.Data);
            _frozenRows = IntegerHelper.getInt2(Record.Data, 2);
            _topRow = IntegerHelper.getInt2(Record.Data, 4);
            _leftColumn = IntegerHelper.getInt2(Record.Data, 6);
            // The raw value is cast unchecked, so a value outside the enum still yields an
            // XLActiveFrozenPane with no named member.
            _activePane = (XLActiveFrozenPane)IntegerHelper.getInt2(Record.Data, 8);
        }

        // ------------- Properties

        public XLActiveFrozenPane ActivePane
        {
            get { return _activePane; }
        }

        /// <summary>
        /// Top row and left column give the first visible row and column of the scrolling pane, not
        /// of the frozen region.
        /// </summary>
        public int TopRow
        {
            get { return _topRow; }
        }

        public int LeftColumn
        {
            get { return _leftColumn; }
        }

        public int FrozenRows
        {
            get { return _frozenRows; }
        }

        public int FrozenColumns
        {
            get { return _frozenColumns; }
        }
    }
}
