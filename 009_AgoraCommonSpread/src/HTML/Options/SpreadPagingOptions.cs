namespace Agora.Common.Spread.HTML.Options {
    /// <summary>
    /// Represents options that control how a sheet is split into pages: the area of rows and
    /// columns to page, the most rows and columns a page holds, and whether the sheet's own page
    /// breaks are honoured.
    /// </summary>
    public class SpreadPagingOptions {

        private bool _ignorePageBreaks;
        private int _rowBreak;
        private int _columnBreak;
        private int _startRow;
        private int _startColumn;
        private int _endRow;
        private int _endColumn;

        /// <summary>
        /// Initializes a new instance of the <see cref="SpreadPagingOptions"/> class.
        /// </summary>
        public SpreadPagingOptions() {

        }

        /// <summary>
        /// Gets or sets whether the sheet's own page breaks are ignored.
        /// </summary>
        public bool IgnorePageBreaks {
            get { return _ignorePageBreaks; }
            set { _ignorePageBreaks = value; }
        }

        /// <summary>
        /// Gets or sets the most rows a page holds.
        /// </summary>
        public int RowBreak {
            get { return _rowBreak; }
            set { _rowBreak = value; }
        }

        /// <summary>
        /// Gets or sets the most columns a page holds.
        /// </summary>
        public int ColumnBreak {
            get { return _columnBreak; }
            set { _columnBreak = value; }
        }

        /// <summary>
        /// Gets or sets the first row to page.
        /// </summary>
        public int StartRow {
            get { return _startRow; }
            set { _startRow = value; }
        }

        /// <summary>
        /// Gets or sets the first column to page.
        /// </summary>
        public int StartColumn {
            get { return _startColumn; }
            set { _startColumn = value; }
        }

        /// <summary>
        /// Gets or sets the last row to page.
        /// </summary>
        public int EndRow {
            get { return _endRow; }
            set { _endRow = value; }
        }

        /// <summary>
        /// Gets or sets the last column to page.
        /// </summary>
        public int EndColumn {
            get { return _endColumn; }
            set { _endColumn = value; }
        }
    }
}
