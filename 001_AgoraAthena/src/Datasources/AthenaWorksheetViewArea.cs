namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Class for storing information on areas pertaining to 'Live' view from an SSE worksheet
    /// </summary>
    public class AthenaWorksheetViewArea
    {
        private string _name;
        private AthenaCell _startCell;
        private AthenaCell _endCell;

        private AthenaCell _startTitleCell;
        private AthenaCell _endTitleCell;

        private bool _hasTitleCells;

        private bool _startHeadersFromA1;
        private bool _showHeaders = true;

        /// <summary>
        /// Create a new, empty AthenaWorksheetViewArea
        /// </summary>
        public AthenaWorksheetViewArea()
        {
        }

        /// <summary>
        /// Create a new AthenaWorksheetViewArea, specifying a starting and ending cell
        /// These sorts of views are typically created via Monitor Tasks, or opening an existing Athena spreadsheet
        /// </summary>
        /// <param name="Name">Name of the View Area</param>
        /// <param name="StartCell">AthenaCell representing the start of the cell range</param>
        /// <param name="EndCell">AthenaCell represnting the end of the cell range</param>
        /// <param name="sheet"></param>
        public AthenaWorksheetViewArea(string Name, AthenaCell StartCell, AthenaCell EndCell, AthenaWorksheet sheet)
        {
            _name = Name;
            _startCell = StartCell;
            _endCell = EndCell;

            // A fresh instance never has title cells set at this point, so this branch always runs
            // and the area starts without a caption range.
            if (_startTitleCell == null || _endTitleCell == null)
            {
                _hasTitleCells = false;
                _startTitleCell = null;
                _endTitleCell = null;
            }

            // Reads the sheet's live-mode header setting, so sheet must not be null; the
            // caption-range constructor chains here and shares this requirement.
            _showHeaders = sheet.Options.ShowRowColumnHeadersInLiveMode;
            _startHeadersFromA1 = false;
        }
        /// <summary>
        /// Create a new AthenaWorksheetViewArea, specifying a starting and ending cell
        /// These sorts of views are typically created via Monitor Tasks, or opening an existing Athena spreadsheet
        /// </summary>
        /// <param name="Name">Name of the View Area</param>
        /// <param name="StartCell">AthenaCell representing the start of the cell range</param>
        /// <param name="EndCell">AthenaCell represnting the end of the cell range</param>
        /// <param name="sheet"></param>
        /// <param name="StartTitleCell">Optional.  AthenaCell representing the start of a header caption range</param>
        /// <param name="EndTitleCell">Optional.  AthenaCell representing the end of a header caption range</param>
        public AthenaWorksheetViewArea(string Name, AthenaCell StartCell, AthenaCell EndCell, AthenaCell StartTitleCell,AthenaCell EndTitleCell, AthenaWorksheet sheet)
            : this(Name,StartCell,EndCell,sheet)
        {
            // Runs after the chained constructor has cleared the title fields, so the caption
            // range supplied here is the one that remains. A null StartTitleCell or EndTitleCell
            // still sets the flag, and ToBinaryWriter then reads Row and Column from it.
            _hasTitleCells = true;
            _startTitleCell = StartTitleCell;
            _endTitleCell = EndTitleCell;
        }

        /// <summary>
        /// (Advanced) Create a new AthenaWorksheetViewArea, specifying a starting and ending cell
        /// + whether the row and column headers are visible
        /// + whether the row headers should start from A1 (row 0) or B1 (row 1)
        /// 
        /// These sorts of views are typically created via Monitor Tasks, or opening an existing Athena spreadsheet
        /// 
        /// A given AthenaWorksheet (spreadsheet) can have multiple AthenaWorksheetViewAreas at the same time, and even overlapping ones.
        /// </summary>
        /// <param name="Name">Name of the View Area</param>
        /// <param name="StartCell">AthenaCell representing the start of the cell range</param>
        /// <param name="EndCell">AthenaCell represnting the end of the cell range</param>
        /// <param name="ShowHeaders">Whether to show the row and column headers at the top and left sides</param>
        /// <param name="StartHeadersFromA1">Whether to start the row headers from the actual row (A-index headers) or one less (B-index headers)</param>
        public AthenaWorksheetViewArea(string Name, AthenaCell StartCell, AthenaCell EndCell, bool ShowHeaders, bool StartHeadersFromA1)
        {
            _name = Name;
            _startCell = StartCell;
            _endCell = EndCell;

            _hasTitleCells = false;
            _startTitleCell = null;
            _endTitleCell = null;

            _showHeaders = ShowHeaders;
            _startHeadersFromA1 = StartHeadersFromA1;
        }

        /// <summary>
        /// The name of this view area
        /// </summary>
        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }
        /// <summary>
        /// The starting cell for this view area
        /// </summary>
        public AthenaCell StartCell
        {
            get { return _startCell; }
            set { _startCell = value; }
        }
        /// <summary>
        /// The ending cell for this view area
        /// </summary>
        public AthenaCell EndCell
        {
            get { return _endCell; }
            set { _endCell = value; }
        }

        /// <summary>
        /// Optional.  A starting cell for a header caption range associated with this view area
        /// </summary>
        public AthenaCell StartTitleCell
        {
            get { return _startTitleCell; }
            set { _startTitleCell = value; }
        }
        /// <summary>
        /// Optional.  An ending cell for a header caption range associated with this view area
        /// </summary>
        public AthenaCell EndTitleCell
        {
            get { return _endTitleCell; }
            set { _endTitleCell = value; }
        }

        /// <summary>
        /// (Advanced) Whether to show the row and column headers at the top and left sides
        /// </summary>
        public bool ShowHeaders
        {
            get { return _showHeaders; }
            set { _showHeaders = value; }
        }

        /// <summary>
        /// (Advanced) Whether to start the row headers from the actual row (A-index headers) or one less (B-index headers)
        /// </summary>
        public bool StartHeadersFromA1
        {
            get { return _startHeadersFromA1; }
            set { _startHeadersFromA1 = value; }
        }

        /// <summary>
        /// Bit flags stored as one Int32 in the saved stream. The values must stay fixed for
        /// existing files to read back; for example, both flags set are written as 3.
        /// </summary>
        enum SaveOptions { Default = 0, ShowHeaders = 1, StartHeadersFromA1 = 2 }

        /// <summary>
        /// (Internal) Create a new AthenaWorksheetViewArea from a BinaryReader
        /// </summary>
        /// <param name="sheet">Parent sheet of this AthenaWorksheetViewArea</param>
        /// <param name="r">BinaryReader over which to read from</param>
        public AthenaWorksheetViewArea(AthenaWorksheet sheet, System.IO.BinaryReader r)
        {
            // The read order must match ToBinaryWriter exactly: name, start row and column, end
            // row and column, the title flag, the optional title cells, then the option bits.
            _name = r.ReadString();

            int row = r.ReadInt32();
            int c = r.ReadInt32();
            // Cells are stored as row and column only and resolved against the given sheet, so the
            // area refers to that sheet's cell objects.
            _startCell = sheet.GetCellAt(row, c);

            row = r.ReadInt32();
            c = r.ReadInt32();
            _endCell = sheet.GetCellAt(row, c);

            _hasTitleCells = r.ReadBoolean();
            // The four title coordinates are present in the stream only when the flag is true;
            // reading them regardless would shift every later field.
            if (_hasTitleCells)
            {
                row = r.ReadInt32();
                c = r.ReadInt32();
                _startTitleCell = sheet.GetCellAt(row, c);

                row = r.ReadInt32();
                c = r.ReadInt32();
                _endTitleCell = sheet.GetCellAt(row, c);
            }

            SaveOptions options = (SaveOptions)r.ReadInt32();
            // Each setting comes from its own bit, and bits outside the known flags are ignored.
            _showHeaders = ((options & SaveOptions.ShowHeaders) != 0);
            _startHeadersFromA1 = ((options & SaveOptions.StartHeadersFromA1) != 0);
        }

        /// <summary>
        /// Write out this AthenaWorksheetViewArea to a BinaryWriter
        /// </summary>
        /// <param name="w">Writer that this AthenaWorksheetViewArea will be written to</param>
        public void ToBinaryWriter(System.IO.BinaryWriter w)
        {
            // The name, start cell and end cell must be non-null here. BinaryWriter writes the
            // string with a length prefix, which ReadString expects.
            w.Write(_name);
            w.Write(_startCell.Row);
            w.Write(_startCell.Column);
            w.Write(_endCell.Row);
            w.Write(_endCell.Column);

            // The flag decides whether the title coordinates follow, so it must be written before
            // them to match the reader.
            w.Write(_hasTitleCells);
            if (_hasTitleCells)
            {
                w.Write(_startTitleCell.Row);
                w.Write(_startTitleCell.Column);
                w.Write(_endTitleCell.Row);
                w.Write(_endTitleCell.Column);
            }

            // A default of 0 means headers are hidden and not started from A1, so a false setting
            // needs no bit.
            SaveOptions options = SaveOptions.Default;
            if (_showHeaders)
            {
                options |= SaveOptions.ShowHeaders;
            }
            if (_startHeadersFromA1)
            {
                options |= SaveOptions.StartHeadersFromA1;
            }
            w.Write((int)options);
        }
    }
}
