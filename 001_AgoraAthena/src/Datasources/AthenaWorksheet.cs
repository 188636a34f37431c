/*
 * Holds one spreadsheet grid and everything attached to it. The grid is a two-dimensional array of
 * AthenaCell objects, with per-row and per-column settings, prompts, named ranges, images, and
 * view and prompt areas. The same object resolves formula references and function calls for the
 * sheet. A sheet built from saved bytes parses nothing until a member calls Init. Init reads the
 * header sections and keeps the cells as a per-cell offset table plus a data buffer, so each cell
 * is parsed only when EnsureCellLoaded reaches it. ToByteArray writes the same layout back.
 * Structural edits call ForceToMemory first and report their changes through the events and the
 * undo manager.
 */
using System;
using System.Drawing;
using System.IO;
using System.Runtime.CompilerServices;
using System.Collections.Generic;
using Agora.Athena.Functions;
using Agora.Athena.Options;
using Agora.Athena.References;
using Agora.Athena.UndoControl;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;
using Agora.Engine;
using Agora.Gateway;


namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Serves as cell, reference, named-range and prompt provider for one sheet. RowCount and
    /// ColumnCount are read from the row and column collections, not from the cell array. Code that
    /// resizes _cells without touching those collections therefore has to adjust the collections
    /// itself.
    /// </summary>
    public class AthenaWorksheet : AthenaCellProvider, ReferenceProvider, AthenaNamedRangeProvider, AthenaPromptProvider
    {
        /// <summary>
        /// Bytes per entry in the cell header table: one Int32 offset per cell, stored row-major,
        /// so cell (r, c) has its entry at (r * ColumnCount + c) * 4. Example: in a 10-column
        /// sheet, cell (2, 3) has its entry at byte 92.
        /// </summary>
        private const int CellHeaderEntrySize = 4;
        
        /// <summary>
        /// Each event is raised through one of the internal Fire methods below, and each of those
        /// does nothing when no handler is attached.
        /// </summary>
        public event AthenaPromptRemovedHandler AthenaPromptRemoved;
        public event AthenaNamedRangeRemovedHandler AthenaNamedRangeRemoved;
        public event AthenaNamedRangeUpdatedHandler AthenaNamedRangeUpdated;
        public event AthenaSheetResizedHandler AthenaSheetResized;
        public event AthenaCellDirtyHandler AthenaCellDirty;
        public event AthenaCellFormatChangedHandler AthenaCellFormatChanged;
        public event AthenaCellStyleChangedHandler AthenaCellStyleChanged;
        public event AthenaCellDeletedHandler AthenaCellDeleted;
        public event AthenaCellMovedHandler AthenaCellMoved;
        public event AthenaSheetColumnChangedHandler AthenaSheetColumnRemoved;
        public event AthenaSheetColumnChangedHandler AthenaSheetColumnInserted;
        /// <summary>
        /// Pre-removal notices raised by RemoveColumns and RemoveRows after ForceToMemory and
        /// before any named range or cell is touched, so listeners still see the old layout.
        /// </summary>
        internal event AthenaSheetColumnChangedHandler AthenaSheetColumnWillBeRemoved;
        public event AthenaSheetRowChangedHandler AthenaSheetRowRemoved;
        public event AthenaSheetRowChangedHandler AthenaSheetRowInserted;
        internal event AthenaSheetRowChangedHandler AthenaSheetRowWillBeRemoved;

        internal void FirePromptRemoved(AthenaPrompt prompt)
        {
            if (AthenaPromptRemoved != null) {
                AthenaPromptRemoved(prompt);
            }
        }

        internal void FireAthenaNamedRangeUpdated(string name)
        {
            if (AthenaNamedRangeUpdated != null) {
                AthenaNamedRangeUpdated(name);
            }
        }

        internal void FireAthenaNamedRangeRemoved(string name)
        {
            if (AthenaNamedRangeRemoved != null) {
                AthenaNamedRangeRemoved(name);
            }
        }
        
        internal void FireAthenaSheetResized() 
        {
            if (AthenaSheetResized != null) {
                AthenaSheetResized(this);
            }
        }
        
        internal void FireAthenaSheetColumnRemoved(int row, int count)
        {
            if (AthenaSheetColumnRemoved != null) { 
                AthenaSheetColumnRemoved(this, row, count);
            }
        }
        
        internal void FireAthenaSheetColumnWillBeRemoved(int column, int count) 
        {
            if (AthenaSheetColumnWillBeRemoved != null) {
                AthenaSheetColumnWillBeRemoved(this, column, count);
            }
        }
        
        internal void FireAthenaSheetRowRemoved(int row, int count)
        {
            if (AthenaSheetRowRemoved != null) {
                AthenaSheetRowRemoved(this, row, count);
            }
        }
        
        internal void FireAthenaSheetRowWillBeRemoved(int row, int count) 
        {
            if (AthenaSheetRowWillBeRemoved != null) {
                AthenaSheetRowWillBeRemoved(this, row, count);
            }
        }
        
        internal void FireAthenaSheetRowInserted(int row, int count)
        {
            if (AthenaSheetRowInserted != null) {
                AthenaSheetRowInserted(this, row, count);
            }
        }

        internal void FireAthenaSheetColumnInserted(int column, int count)
        {
            if (AthenaSheetColumnInserted != null) {
                AthenaSheetColumnInserted(this, column, count);
            }
        }

        internal void FireAthenaCellFormatChanged(AthenaCell cell) 
        {
            if (AthenaCellFormatChanged != null) {
                AthenaCellFormatChanged(cell);
            }
        }
        
        internal void FireAthenaCellStyleChanged(AthenaCell cell)
        {
            if (AthenaCellStyleChanged != null) {
                AthenaCellStyleChanged(cell);
            }
        }

        internal void FireAthenaCellDeleted(AthenaCell cell)
        {
            if (AthenaCellDeleted != null) {
                AthenaCellDeleted(cell);
            }
        }
        
        internal void FireAthenaCellMoved(int oldRow, int oldColumn, AthenaCell cell)
        {
            if (AthenaCellMoved != null) {
                AthenaCellMoved(oldRow, oldColumn, cell);
            }
        }
        
        /// <summary>
        /// Unlike the other cell events, this one passes the sheet ID and coordinates rather than
        /// the AthenaCell object.
        /// </summary>
        internal void FireAthenaCellDirty(int row, int column) 
        {
            if (AthenaCellDirty != null) {
                AthenaCellDirty(_sheetID, row, column);
            }
        }

        /// <summary>
        /// Loaded cells, indexed [row, column]. A null entry means the position is empty or, while
        /// _workingOffCellData is set, that the cell may still sit unparsed in the cell buffer.
        /// IsCellDefined and EnsureCellLoaded resolve that second case.
        /// </summary>
        AthenaCell[,] _cells;
        /// <summary>
        /// Per-row and per-column settings such as size, format, style and visibility. Their Count
        /// values are what RowCount and ColumnCount report.
        /// </summary>
        AthenaRowColumnCollection _rows;
        AthenaRowColumnCollection _columns;
        AthenaSheetOptions _options;
        string _name = "";
        List<AthenaPrompt> _prompts = new List<AthenaPrompt>();
        /// <summary>
        /// Sheet-level named ranges. Each name maps to one or more areas, and each area is built
        /// from the AthenaCell objects at its two corners.
        /// </summary>
        Dictionary<string, AthenaNamedRange[]> _namedRanges = new Dictionary<string, AthenaNamedRange[]>();
        List<AthenaImage> _images = new List<AthenaImage>();
        List<AthenaWorksheetViewArea> _viewAreas = new List<AthenaWorksheetViewArea>();
        List<AthenaWorksheetViewArea> _promptAreas = new List<AthenaWorksheetViewArea>();
        int _sheetID;
        /// <summary>
        /// Serialized area lists read by Init. InitViewAreas and InitPromptAreas parse them into
        /// the lists on first use and then set them to null, so each is parsed once.
        /// </summary>
        byte[] _viewAreaData = null;
        byte[] _promptAreaData = null;

        private ReferenceProvider _parentReferenceProvider;
        private AthenaNamedRangeProvider _namedRangeProvider;
        private AthenaPromptProvider _promptProvider;
        private AthenaUndoControlProvider _undoManagerProvider;
        private AthenaWorksheetProvider _worksheetProvider;
        private AthenaSQSCacheProvider _SQSCacheProvider;
        private AthenaVolatileManagerProvider _volatileManagerProvider;
        private AthenaOptionsProvider _optionsProvider;
        private AthenaFormatManagerProvider _formatManagerProvider;
        private AthenaPresedentManagerProvider _presedentManager;

        /// <summary>
        /// Position of the cell whose formula is being set. SetFormulaAt records it before calling
        /// SetFormula, and ResolveFunction passes that cell to the function factory.
        /// </summary>
        private int _settingRow = 0;
        private int _settingCol = 0;
        private bool _dontFireDirty = false;

        /// <summary>
        /// Readers over the header table and the cell data buffer while the sheet works off its
        /// saved bytes. ForceToMemory closes both and sets them to null.
        /// </summary>
        private BinaryReader _cellReader;
        private BinaryReader _headerReader;
        /// <summary>
        /// Raw saved bytes. They are kept until Init parses them, and ToByteArray returns them
        /// unchanged if Init never ran. _workingOffCellData marks lazy mode, where cells not yet in
        /// _cells are read from the buffers. _isInited makes sure Init parses at most once.
        /// </summary>
        private byte[] _initData;
        private bool _workingOffCellData = false;
        private bool _isInited = false;

        /// <summary>
        /// Builds a sheet from saved bytes without parsing them. The grid, options and row and
        /// column collections stay unset until the first member that calls Init.
        /// </summary>
        internal AthenaWorksheet(string name, int sheetID, ReferenceProvider parentReferenceProvider, AthenaNamedRangeProvider namedRangeProvider, AthenaPromptProvider promptProvider, AthenaUndoControlProvider undoManager, AthenaWorksheetProvider worksheetProvider, AthenaSQSCacheProvider SQSCacheProvider, AthenaVolatileManagerProvider volatileManagerProvider, AthenaOptionsProvider optionsProvider, AthenaFormatManagerProvider formatManagerProvider, AthenaPresedentManagerProvider presedentManager, byte[] initData)
        {
            _initData = initData;
            _name = name;
            _sheetID = sheetID;
            _formatManagerProvider = formatManagerProvider;
            _parentReferenceProvider = parentReferenceProvider;
            _promptProvider = promptProvider;
            _namedRangeProvider = namedRangeProvider;
            _undoManagerProvider = undoManager;
            _worksheetProvider = worksheetProvider;
            _SQSCacheProvider = SQSCacheProvider;
            _volatileManagerProvider = volatileManagerProvider;
            _optionsProvider = optionsProvider;
            _presedentManager = presedentManager;
            _workingOffCellData = true;
        }

        /// <summary>
        /// Builds an empty sheet of the given size entirely in memory, so no buffers are involved
        /// and Init never has anything to parse.
        /// </summary>
        public AthenaWorksheet(string name, int rows, int columns, int sheetID, ReferenceProvider parentReferenceProvider, AthenaNamedRangeProvider namedRangeProvider, AthenaPromptProvider promptProvider, AthenaUndoControlProvider undoManager, AthenaWorksheetProvider worksheetProvider, AthenaSQSCacheProvider SQSCacheProvider, AthenaVolatileManagerProvider volatileManagerProvider, AthenaOptionsProvider optionsProvider, AthenaFormatManagerProvider formatManagerProvider, AthenaPresedentManagerProvider presedentManager)
        {
            _options = new AthenaSheetOptions(this);

            _name = name;
            _sheetID = sheetID;
            _formatManagerProvider = formatManagerProvider;
            _parentReferenceProvider = parentReferenceProvider;
            _promptProvider = promptProvider;
            _namedRangeProvider = namedRangeProvider;
            _undoManagerProvider = undoManager;
            _worksheetProvider = worksheetProvider;
            _SQSCacheProvider = SQSCacheProvider;
            _volatileManagerProvider = volatileManagerProvider;
            _optionsProvider = optionsProvider;
            _presedentManager = presedentManager;

            _cells = new AthenaCell[rows, columns];
            _rows = new AthenaRowColumnCollection(rows);
            _columns = new AthenaRowColumnCollection(columns);

            _workingOffCellData = false; 
            _isInited = true;
        }

        /// <summary>
        /// Loads every defined cell still in the buffers into _cells, then discards the buffers,
        /// leaving _cells as the only copy. Resize, MoveRange and the insert and remove methods
        /// call this first. Header offsets are found by row * ColumnCount + column, which stops
        /// matching once cells shift or the grid changes size.
        /// </summary>
        internal void ForceToMemory()
        {
            if (!_isInited) {
                Init();
            }
            if (_workingOffCellData) {
                for (int r = 0; r < RowCount; r++) {
                    for (int c = 0; c < ColumnCount; c++) {
                        if (IsCellDefined(r, c)) {
                            EnsureCellLoaded(r, c);
                        }
                    }
                }
                _headerReader.Close();
                _headerReader = null;
                _cellReader.Close();
                _cellReader = null;
            }

            _workingOffCellData = false;
        }

        /// <summary>
        /// Parses _initData in the order ToByteArray writes it: row and column collections,
        /// prompts, options, images, view-area bytes, prompt-area bytes, then the header table and
        /// the cell buffer. The flag is set before parsing, so any member reached during the parse
        /// that checks _isInited does not start it again.
        /// </summary>
        private void Init()
        {
            if (_isInited) return;
            _isInited = true;

            int sz, ccount, imageWidth, imageHeight;
            float imageX, imageY;
            BinaryReader r = new BinaryReader(new MemoryStream(_initData));

            // Most sections are prefixed by their Int32 byte length. Prompts and images are
            // prefixed by an item count instead.
            sz = r.ReadInt32();
            _rows = new AthenaRowColumnCollection(r.ReadBytes(sz));
            sz = r.ReadInt32();
            _columns = new AthenaRowColumnCollection(r.ReadBytes(sz));

            ccount = r.ReadInt32();
            _prompts.Clear();
            for (int n = 0; n < ccount; n++) {
                _prompts.Add(new AthenaPrompt(_presedentManager, _worksheetProvider, r));
            }

            sz = r.ReadInt32();
            _options = new AthenaSheetOptions(this, r.ReadBytes(sz));

            ccount = r.ReadInt32();
            _images.Clear();
            for (int n = 0; n < ccount; n++) {
                // Per image: X and Y as floats, width and height as ints, then the length-prefixed
                // image bytes.
                imageX = r.ReadSingle();
                imageY = r.ReadSingle();

                imageWidth = r.ReadInt32();
                imageHeight = r.ReadInt32();

                sz = r.ReadInt32();
                _images.Add(new AthenaImage(r.ReadBytes(sz), imageX, imageY, imageWidth, imageHeight));
            }
            ccount = r.ReadInt32();
            _viewAreaData = r.ReadBytes(ccount);

            ccount = r.ReadInt32();
            _promptAreaData = r.ReadBytes(ccount);

            // The header table has exactly one 4-byte entry per cell of the rows x columns grid,
            // so its size is computed here rather than stored.
            _cells = new AthenaCell[_rows.Count, _columns.Count];
            byte[] headers = r.ReadBytes(_rows.Count * _columns.Count * CellHeaderEntrySize);
            _headerReader = new BinaryReader(new MemoryStream(headers));

            // Everything after the header is the cell buffer. Header offsets are relative to the
            // start of this buffer, matching how ToByteArray computes them.
            byte[] cells = r.ReadBytes((int)(r.BaseStream.Length - r.BaseStream.Position + 1));
            _cellReader = new BinaryReader(new MemoryStream(cells));

            // Prompts set up their precedents only after the grid and both buffers exist, so cell
            // lookups made from there can be served.
            for (int n = 0; n < _prompts.Count; n++) {
                _prompts[n].InitPrecedents();
            }
            
            _workingOffCellData = true;
            // The raw bytes are dropped here; from now on ToByteArray rebuilds its output from the
            // parsed state.
            _initData = null;
        }
        
        public bool DontFireDirty
        {
            set 
            { 
                _dontFireDirty = value; 
            }
            
            get
            { 
               return _dontFireDirty;
            }
        } 

        /// <summary>
        /// Returns the live list, so changes made through it are what ToByteArray saves.
        /// </summary>
        public List<AthenaWorksheetViewArea> ViewAreas
        {
            get 
            { 
                InitViewAreas();
                return _viewAreas; 
            }
        }

        /// <summary>
        /// Live list, parsed on first access like ViewAreas.
        /// </summary>
        public List<AthenaWorksheetViewArea> PromptAreas
        {
            get 
            { 
                InitPromptAreas();
                return _promptAreas; 
            }
        }

        /// <summary>
        /// Finds a stored cell's byte span in the buffer. The offset comes from the cell's header
        /// entry. The length is the distance to the next entry's offset, or to the end of the
        /// buffer for the last entry. The span includes the leading defined-flag byte. Example:
        /// entries 0, 1 and 37 give the cell at offset 1 a length of 36.
        /// </summary>
        private void GetStoredCellInfo(int row, int column, out int offset, out int length) 
        {
            _headerReader.BaseStream.Position = (row * ColumnCount + column) * CellHeaderEntrySize;
            offset = _headerReader.ReadInt32();
            if (_headerReader.BaseStream.Position == _headerReader.BaseStream.Length) {
               length = (int)_cellReader.BaseStream.Length - offset;
               return;
            }

            _headerReader.BaseStream.Position = (row * ColumnCount + column) * CellHeaderEntrySize + CellHeaderEntrySize;
            length = _headerReader.ReadInt32() - offset;
        }

        public bool IsRowDefined(int row) 
        {
            if (!_isInited) Init();
            return _rows.IsDefined(row);  
        }

        /// <summary>
        /// Undefined rows and rows flagged as default size both report DefaultRowHeight; only a
        /// defined row with a custom size returns its own Size.
        /// </summary>
        public int GetRowHeightAt(int row) 
        {
            if (!_isInited) Init();
            if (_rows.IsDefined(row)) {
                if (_rows[row].IsDefaultSize) {
                    return AthenaRowColumnCollection.DefaultRowHeight;
                } else {
                    return _rows[row].Size;
                }
            } else {
                return AthenaRowColumnCollection.DefaultRowHeight;
            }
        }

        /// <summary>
        /// Same rule as GetRowHeightAt, using DefaultColumnWidth.
        /// </summary>
        public int GetColumnWidthAt(int column) 
        {
            if (!_isInited) Init();
            if (_columns.IsDefined(column)) {
                if (_columns[column].IsDefaultSize) {
                    return AthenaRowColumnCollection.DefaultColumnWidth;
                } else {
                    return _columns[column].Size;
                }
            } else {
                return AthenaRowColumnCollection.DefaultColumnWidth;
            }
        }

        public bool IsColumnDefined(int column) 
        {
            if (!_isInited) Init();
            return _columns.IsDefined(column);
        }

        /// <summary>
        /// Out-of-range positions are never defined. In lazy mode a loaded cell counts as defined;
        /// otherwise the boolean stored at the cell's buffer offset decides. In memory, any
        /// non-null entry counts, including blank cells that GetCellAt created.
        /// </summary>
        public bool IsCellDefined(int row, int column) 
        {
            if (!_isInited) Init();
            if (row < 0 || column < 0 || row >= RowCount || column >= ColumnCount) return false;
            if (_workingOffCellData) {
                if (_cells[row, column] != null) return true;
                _headerReader.BaseStream.Position = (row * ColumnCount + column) * CellHeaderEntrySize;
                if (_headerReader.BaseStream.Position >= _headerReader.BaseStream.Length) return false;
                int offset = _headerReader.ReadInt32();
                _cellReader.BaseStream.Position = offset;
                return _cellReader.ReadBoolean();
            } else {
                return _cells[row, column] != null;
            }
        }

        /// <summary>
        /// Guarantees _cells[row, column] is non-null afterwards. It parses the stored cell when
        /// its flag is true and otherwise creates a blank AthenaCell, so IsCellDefined then reports
        /// the position as defined. Indices outside the array throw IndexOutOfRangeException.
        /// </summary>
        private void EnsureCellLoaded(int row, int column) 
        {
            if (!_isInited) Init();
            if (_cells[row, column] != null) return;
            if (_workingOffCellData) {
                // The cell reader's position is saved here and restored after the load, so loading
                // a cell leaves the shared reader where it was.
                long pp = _cellReader.BaseStream.Position;
                _headerReader.BaseStream.Position = (row * ColumnCount + column) * CellHeaderEntrySize;
                if (_headerReader.BaseStream.Position >= _headerReader.BaseStream.Length) {
                    _cells[row, column] = new AthenaCell(row, column, this);
                } else {
                    int offset = _headerReader.ReadInt32();
                    _cellReader.BaseStream.Position = offset;
                    if (_cellReader.ReadBoolean()) {
                        _cells[row, column] = new AthenaCell(row, column, this);
                        _cells[row, column].FromBinaryReader(_cellReader);
                    } else {
                        _cells[row, column] = new AthenaCell(row, column, this);
                    }
                }
                _cellReader.BaseStream.Position = pp;
            } else {
                _cells[row, column] = new AthenaCell(row, column, this);
            }
        }

        /// <summary>
        /// Serializes the sheet in the layout Init reads. Room for the header table is reserved
        /// first, then each cell's flag and body are written to the buffer area. After each cell
        /// the writer jumps back and stores that cell's offset, relative to the buffer start, in
        /// its header slot.
        /// </summary>
        internal byte[] ToByteArray() 
        {
            // A sheet that was never parsed is returned as the bytes it was built from.
            if (!_isInited) return _initData;

            MemoryStream stream = new MemoryStream();
            BinaryWriter writer = new BinaryWriter(stream);

            byte[] d1 = _rows.ToBytes(AthenaRowColumnCollection.DefaultRowHeight);
            writer.Write(d1.Length);
            writer.Write(d1);

            d1 = _columns.ToBytes(AthenaRowColumnCollection.DefaultColumnWidth);
            writer.Write(d1.Length);
            writer.Write(d1);

            writer.Write(_prompts.Count);
            for (int n = 0; n < _prompts.Count; n++) {
                _prompts[n].ToBinaryWriter(writer);
            }

            d1 = _options.ToBytes();
            writer.Write(d1.Length);
            writer.Write(d1);

            writer.Write(_images.Count);
            for (int n = 0; n < _images.Count; n++) {
                writer.Write(_images[n].X);
                writer.Write(_images[n].Y);
                writer.Write(_images[n].Width);
                writer.Write(_images[n].Height);
                d1 = _images[n].ToBytes();
                writer.Write(d1.Length);
                writer.Write(d1);
            }

            MemoryStream vaStream = new MemoryStream();
            BinaryWriter vaWriter = new BinaryWriter(vaStream);

            // Any area data in _viewAreaData or _promptAreaData is parsed first, so the lists
            // written here are complete.
            InitViewAreas();
            InitPromptAreas();
            vaWriter.Write(_viewAreas.Count);
            for (int n = 0; n < _viewAreas.Count; n++) {
                _viewAreas[n].ToBinaryWriter(vaWriter);
            }
            writer.Write((int) vaStream.Length);
            writer.Write(vaStream.ToArray(), 0, (int) vaStream.Length);

            vaStream = new MemoryStream();
            vaWriter = new BinaryWriter(vaStream);

            vaWriter.Write(_promptAreas.Count);
            for (int n = 0; n < _promptAreas.Count; n++) {
                _promptAreas[n].ToBinaryWriter(vaWriter);
            }
            writer.Write((int) vaStream.Length);
            writer.Write(vaStream.ToArray(), 0, (int) vaStream.Length);
            vaWriter.Close();

            // ds is where the header table starts, and origOffset is where the cell buffer starts,
            // one 4-byte slot per cell later. Example: a 3 x 4 grid with ds = 200 puts the buffer
            // at 248.
            long ds = writer.BaseStream.Position;
            long origOffset = ds + (_cells.Length * CellHeaderEntrySize);

            int cOffset = 0;
            long pp = 0;
            int streamPoint = 0;
            writer.BaseStream.Position = origOffset;
            for (int r = 0; r < _cells.GetLength(0); r++) {
                for (int c = 0; c < _cells.GetLength(1); c++) {
                    cOffset = (int) writer.BaseStream.Position - (int)origOffset;

                    if (IsCellDefined(r, c)) {
                        // A defined but unloaded cell is copied byte for byte from the old buffer.
                        // The stored flag byte is skipped and written again as true, and the rest
                        // of its span is copied without being parsed.
                        if (_cells[r, c] == null) {
                            int cOffset2, cLength;
                            GetStoredCellInfo(r, c, out cOffset2, out cLength);
                            cLength--;
                            cOffset2++;
                            _cellReader.BaseStream.Position = cOffset2;
                            writer.Write(true);
                            writer.Write(_cellReader.ReadBytes(cLength));
                        } else if (_cells[r, c].IsDefault()) {
                            System.Console.WriteLine("Saved Cell " + r + "," + c);
                            writer.Write(false);
                            if (!_workingOffCellData) {
                                _cells[r, c] = null;
                            }
                        } else {
                            writer.Write(true);
                            _cells[r, c].ToBinaryWriter(writer);
                        }
                    } else {
                        writer.Write(false);
                    }
                    // Writes this cell's offset into its header slot, then returns to the end of
                    // the buffer for the next cell.
                    pp = writer.BaseStream.Position;
                    writer.BaseStream.Position = ds + streamPoint;
                    writer.Write(cOffset);
                    writer.BaseStream.Position = pp;
                    streamPoint += CellHeaderEntrySize;
                }
            }

            return stream.ToArray();
        }

        internal void UpdatePreview(int row, int column, int style, bool hasFormula) 
        {
        }

        public int ImageCount
        {
            get { if (!_isInited) Init(); return _images.Count; }
        }
        
        public void RemoveImageAt(int index) 
        {
            if (!_isInited) Init();
            _images.RemoveAt(index);
        }
        
        public void AddImage(AthenaImage image)
        {
            if (!_isInited) Init();
            _images.Add(image);
        }
        
        public AthenaImage GetImageAt(int index)
        {
            if (!_isInited) Init();
            return _images[index]; 
        }
        
        /// <summary>
        /// The image is removed before inserting, so newIndex counts positions in the shortened
        /// list. When Insert throws for an index outside that list, the image is appended instead;
        /// a bad oldIndex still throws from the indexer.
        /// </summary>
        public void MoveImage(int oldIndex, int newIndex)
        {
            if (!_isInited) Init();
            AthenaImage img = _images[oldIndex];
            _images.RemoveAt(oldIndex);
            try {
                _images.Insert(newIndex, img);
            } catch (Exception) {
                _images.Add(img);
            }
        }

        public int NamedRangeCount
        {
            get { return _namedRanges.Count; }
        }
        
        /// <summary>
        /// Returns the dictionary's struct enumerator, so adding or removing named ranges while it
        /// is in use makes MoveNext throw.
        /// </summary>
        public Dictionary<string, AthenaNamedRange[]>.Enumerator GetNamedRanges()
        {
            return _namedRanges.GetEnumerator();
        }

        /// <summary>
        /// Throws KeyNotFoundException for an unknown name. Names are matched case-sensitively by
        /// the dictionary's default string comparer.
        /// </summary>
        public AthenaNamedRange[] GetNamedRange(string name)
        {
            return _namedRanges[name];
        }

        public bool ContainsNamedRange(string name)
        {
            return _namedRanges.ContainsKey(name);
        }

        /// <summary>
        /// Converts coordinate ranges to cell-anchored ranges; an empty array adds nothing. The
        /// sheet is grown first so both corner cells exist, and GetCellAt creates them if they are
        /// empty. Example: an area ending at row 19, column 4 makes the sheet at least 20 rows by 5
        /// columns.
        /// </summary>
        public void AddNamedRange(string name, AthenaRange[] namedRanges)
        {
            if (namedRanges.Length == 0)
            {
                return;
            }

            AthenaNamedRange[] namedRange = new AthenaNamedRange[namedRanges.Length];

            for (int n = 0; n < namedRange.Length; n++)
            {
                EnsureSize(namedRanges[n].Row2 + 1, namedRanges[n].Col2 + 1);
                namedRange[n] = new AthenaNamedRange(GetCellAt(namedRanges[n].Row1, namedRanges[n].Col1), GetCellAt(namedRanges[n].Row2, namedRanges[n].Col2));
            }

            AddNamedRange(name, namedRange);
        }

        /// <summary>
        /// Dictionary.Add throws ArgumentException for a name already present. UpdateNamedRange is
        /// the method that replaces an existing entry.
        /// </summary>
        public void AddNamedRange(string name, AthenaNamedRange[] namedRange) 
        {
            if (_undoManagerProvider.UndoManager.IsLoggingUndoEvents) {
                _undoManagerProvider.UndoManager.Add(new AthenaUndoRedoNamedRangeEvent(_sheetID, AthenaUndoRedoNamedRangeEvent.EventTypes.Add, name, namedRange));
            }

            _namedRanges.Add(name, namedRange);  
        }

        /// <summary>
        /// The removed event fires before the entry is deleted, so handlers can still look the
        /// range up. When undo logging is on, the current areas are captured for the undo event,
        /// and GetNamedRange throws for an unknown name.
        /// </summary>
        public void RemoveNamedRange(string name)
        {
            FireAthenaNamedRangeRemoved(name);

            if (_undoManagerProvider.UndoManager.IsLoggingUndoEvents) {
                _undoManagerProvider.UndoManager.Add(new AthenaUndoRedoNamedRangeEvent(_sheetID, AthenaUndoRedoNamedRangeEvent.EventTypes.Remove, name, GetNamedRange(name)));
            }

            _namedRanges.Remove(name); 
        }

        /// <summary>
        /// The previous areas are captured for undo before the indexer overwrites the entry. The
        /// updated event fires afterwards, once the new areas are in place.
        /// </summary>
        public void UpdateNamedRange(string name, AthenaNamedRange[] namedRange) 
        {
            if (_undoManagerProvider.UndoManager.IsLoggingUndoEvents) {
                _undoManagerProvider.UndoManager.Add(new AthenaUndoRedoNamedRangeEvent(_sheetID, name, GetNamedRange(name), namedRange));
            }

            _namedRanges[name] = namedRange;
            FireAthenaNamedRangeUpdated(name);
        }

        /// <summary>
        /// Parses the prompt-area bytes once. With no bytes, or after the first parse, it returns
        /// and leaves the list as it is. Every prompt-area member calls it first, so the list is
        /// never read before parsing.
        /// </summary>
        private void InitPromptAreas() 
        {
            if (!_isInited) Init();
            if (_promptAreaData == null || _promptAreaData.Length == 0) return;
            BinaryReader r = new BinaryReader(new MemoryStream(_promptAreaData));

            int cnt = r.ReadInt32();

            _promptAreas.Clear();

            for (int n = 0; n < cnt; n++) {
                _promptAreas.Add(new AthenaWorksheetViewArea(this, r));
            }
            r.Close();

            _promptAreaData = null;
        }

        public int PromptAreaCount 
        {
            get 
            {
                InitPromptAreas();
                return _promptAreas.Count; 
            }
        }

        /// <summary>
        /// Finds the area through FindPromptArea, ignoring case; a missing name throws a plain
        /// Exception.
        /// </summary>
        public AthenaWorksheetViewArea GetPromptArea(string name) 
        {
            InitPromptAreas();
            int position = FindPromptArea(name);
            if (position > -1) {
                return _promptAreas[position];
            } 
            throw new Exception("View Area Not Found");
        }

        public AthenaWorksheetViewArea GetPromptAreaAt(int index) 
        {
            InitPromptAreas();
            return _promptAreas[index];
        }

        /// <summary>
        /// Compares lowercased names and returns the index of the first match, or -1. Example:
        /// 'Summary' matches an area named 'SUMMARY'.
        /// </summary>
        public int FindPromptArea(string name) 
        {
            InitPromptAreas();
            for (int n = 0; n < _promptAreas.Count; n++) {
                if (_promptAreas[n].Name.ToLower() == name.ToLower()) {
                    return n;
                }
            }
            return -1;
        }

        public bool ContainsPromptArea(string name) 
        {
            InitPromptAreas();
            return FindPromptArea(name) != -1;
        }   

        public void AddPromptArea(AthenaWorksheetViewArea area) 
        {
            InitPromptAreas();
            _promptAreas.Add(area);
        }

        /// <summary>
        /// Replaces the area found under the old name at the same list position, so an area can be
        /// renamed in place. An unknown old name throws.
        /// </summary>
        public void UpdatePromptArea(string previousAreaName, AthenaWorksheetViewArea area) 
        {
            InitPromptAreas();
            int position = FindPromptArea(previousAreaName);
            if (position > -1) {
                _promptAreas[position] = area;
            } else {
                throw new Exception("Previous Prompt Area Not Found");
            }
        }

        public void RemovePromptArea(AthenaWorksheetViewArea area) 
        {
            InitPromptAreas();
            _promptAreas.Remove(area);
        }

        public void RemovePromptAreaAt(int index) 
        {
            InitPromptAreas();
            _promptAreas.RemoveAt(index);
        }

        public void ClearPromptAreas() 
        {
            InitPromptAreas();
            _promptAreas.Clear(); 
        }

        /// <summary>
        /// Same one-time parse as InitPromptAreas, applied to the view-area bytes.
        /// </summary>
        private void InitViewAreas() 
        {
            if (!_isInited) Init();
            if (_viewAreaData == null || _viewAreaData.Length == 0) return;
            BinaryReader r = new BinaryReader(new MemoryStream(_viewAreaData));

            int cnt = r.ReadInt32();

            _viewAreas.Clear();

            for (int n = 0; n < cnt; n++) {
                _viewAreas.Add(new AthenaWorksheetViewArea(this, r));
            }
            r.Close();

            _viewAreaData = null;
        }

        public int ViewAreaCount 
        {
            get 
            { 
                InitViewAreas();
                return _viewAreas.Count; 
            }
        }

        public AthenaWorksheetViewArea GetViewArea(string name) 
        {
            InitViewAreas();
            int position = FindViewArea(name);
            if (position > -1) {
                return _viewAreas[position];
            } 
            throw new Exception("View Area Not Found");
        }

        public AthenaWorksheetViewArea GetViewAreaAt(int index) 
        {
            InitViewAreas();
            return _viewAreas[index];
        }

        /// <summary>
        /// Case-insensitive; the first match wins and -1 means absent.
        /// </summary>
        public int FindViewArea(string name) 
        {
            InitViewAreas();
            for (int n = 0; n < _viewAreas.Count; n++) {
                if (_viewAreas[n].Name.ToLower() == name.ToLower()) {
                    return n;
                }
            }
            return -1;
        }

        public bool ContainsViewArea(string name) 
        {
            InitViewAreas();
            return FindViewArea(name) != -1;
        }   

        public void AddViewArea(AthenaWorksheetViewArea area) 
        {
            InitViewAreas();
            _viewAreas.Add(area);
        }

        /// <summary>
        /// Replaces in place at the position of the old name; throws when that name is not found.
        /// </summary>
        public void UpdateViewArea(string previousAreaName, AthenaWorksheetViewArea area) 
        {
            InitViewAreas();
            int position = FindViewArea(previousAreaName);
            if (position > -1) {
                _viewAreas[position] = area;
            } else {
                throw new Exception("Previous View Area Not Found");
            }
        }

        public void RemoveViewArea(AthenaWorksheetViewArea area) 
        {
            InitViewAreas();
            _viewAreas.Remove(area);
        }

        public void RemoveViewAreaAt(int index) 
        {
            InitViewAreas();
            _viewAreas.RemoveAt(index);
        }

        public void ClearViewAreas() 
        {
            InitViewAreas();
            _viewAreas.Clear(); 
        }

        /// <summary>
        /// For a sheet built from bytes, options exist only after Init, so this getter parses
        /// first.
        /// </summary>
        public AthenaSheetOptions Options 
        {
            get 
            {
                if (!_isInited) Init();
                return _options;
            }
        }
        public AthenaFormatManagerProvider FormatManagerProvider 
        {
            get { return _formatManagerProvider; }
        }
        public AthenaOptionsProvider OptionsProvider 
        {
            get { return _optionsProvider; }
        }

        public AthenaVolatileManagerProvider VolatileManagerProvider 
        {
            get { return _volatileManagerProvider; }
        }

        public AthenaSQSCacheProvider SQSCacheProvider 
        {
            get { return _SQSCacheProvider; }
        }
        
        public AthenaWorksheetProvider WorksheetProvider 
        {
            get { return _worksheetProvider; }
        }

        public int SheetID 
        { 
            get { return _sheetID; } 
        }
        
        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }

        /// <summary>
        /// Resize with updateRowsAndColumns false changes _cells without changing this value until
        /// the caller adjusts the row collection.
        /// </summary>
        public int RowCount 
        { 
            get 
            {
                if (!_isInited) Init();
                return _rows.Count; 
            } 
        }
        
        public int ColumnCount
        {
            get 
            { 
                if (!_isInited) Init();
                return _columns.Count;
            }
        }

        /// <summary>
        /// Prompt codes are matched case-insensitively. A missing code throws here, while
        /// FindPrompt returns -1 instead.
        /// </summary>
        public AthenaPrompt GetPrompt(string code) 
        {
            if (!_isInited) Init();
            for (int n = 0; n < _prompts.Count; n++) {
                if (_prompts[n].Code.ToLower() == code.ToLower()) {
                    return _prompts[n];
                }
            }

            throw new Exception("Prompt Not Found");
        }

        public AthenaPrompt GetPromptAt(int index) 
        {
            if (!_isInited) Init();
            return _prompts[index];
        }

        public int FindPrompt(string code) 
        {
            if (!_isInited) Init();
            for (int n = 0; n < _prompts.Count; n++) {
                if (_prompts[n].Code.ToLower() == code.ToLower()) {
                    return n;
                }
            }
            return -1;
        }

        public bool ContainsPrompt(string code) 
        {
            return FindPrompt(code) != -1;
        }

        public int PromptCount 
        {
            get
            { 
                if (!_isInited) Init();
                return _prompts.Count; 
            }
        }

        public void AddPrompt(AthenaPrompt prompt) 
        {
            if (!_isInited) Init();
            _prompts.Add(prompt);
        }

        /// <summary>
        /// The removed event fires after the prompt leaves the list. It also fires when the prompt
        /// was not in the list.
        /// </summary>
        public void RemovePrompt(AthenaPrompt prompt) 
        {
            if (!_isInited) Init();
            _prompts.Remove(prompt);
            FirePromptRemoved(prompt);
        }

        public void RemovePromptAt(int index) 
        {
            if (!_isInited) Init();
            AthenaPrompt prompt = _prompts[index];
            _prompts.RemoveAt(index);
            FirePromptRemoved(prompt);
        }

        public void ApplyFormat(AthenaRange source, AthenaRange dest) 
        {
        }
        
        /// <summary>
        /// Fills dest from the pattern in source. It picks a direction by comparing the two shapes
        /// and recurses until each call handles a single row or column; the fill type comes from
        /// DetectRangeType.
        /// </summary>
        public void AutoComplete(AthenaRange source, AthenaRange dest) 
        {
            if (!_isInited) Init();
            // When both dimensions differ, the fill runs in two passes. The first fills down or up
            // over the source columns to the destination's rows, giving the middle range; the
            // second fills across from that middle range. Example: source A1:A2 and destination
            // A1:C5 give middle A1:A5, filled first, then copied across to columns B and C.
            if (source.RowCount != dest.RowCount && source.ColumnCount != dest.ColumnCount) {
                AthenaRange middle;
                if (dest.Row1 >= source.Row1) {
                    middle = new AthenaRange(dest.SheetID, source.Row1, source.Col1, dest.Row2, source.Col2);
                } else  {
                    middle = new AthenaRange(dest.SheetID, dest.Row1, source.Col1, source.Row2, source.Col2);
                }
                AutoComplete(source, middle);
                if (dest.Col1 >= source.Col1) {
                    AutoComplete(middle, dest);
                } else  {
                    AutoComplete(middle, dest);
                }
            } else if (dest.ColumnCount > 1 && dest.Row1 == source.Row1 && dest.Row2 == source.Row2) {
                if (source.RowCount > 1) {
                    System.Console.WriteLine("Breaking Up Complete Across Columns");
                    for (int n = source.Row1; n <= source.Row2; n++) {
                        AutoComplete(new AthenaRange(source.SheetID, n, source.Col1, n, source.Col2), new AthenaRange(dest.SheetID, n, dest.Col1, n, dest.Col2));
                    }
                } else {
                    if (source.Col1 != dest.Col1) {
                        System.Console.WriteLine("Copy Back From " + source + " To " + dest); 
                        FillRangeColumns(source, dest.Col1 - source.Col1, DetectRangeType(source));
                    } else {
                        System.Console.WriteLine("Copy Across From " + source + " To " + dest); 
                        FillRangeColumns(source, dest.Col2 - source.Col2, DetectRangeType(source));
                    }
                }
            } else  {
                if (source.ColumnCount > 1) {
                    System.Console.WriteLine("Breaking Up Complete Across Rows");
                    for (int n = source.Col1; n <= source.Col2; n++) {
                        AutoComplete(new AthenaRange(source.SheetID, source.Row1, n, source.Row2, n), new AthenaRange(dest.SheetID, dest.Row1, n, dest.Row2, n));
                    }
                } else {
                    if (source.Row1 != dest.Row1) {
                        System.Console.WriteLine("Copy Up From " + source + " To " + dest); 
                        FillRangeRows(source, dest.Row1 - source.Row1, DetectRangeType(source));
                    } else {
                        System.Console.WriteLine("Copy Down From " + source + " To " + dest); 
                        FillRangeRows(source, dest.Row2 - source.Row2, DetectRangeType(source));
                    }
                }
            }
        }
        
        /// <summary>
        /// Classifies the source for filling. A single cell is a single date or a single value.
        /// Otherwise only the first column of a multi-row source, or the first row, is scanned. Any
        /// formula starting with '=', or two different known value types, gives RangeSelect;
        /// Unknown types are ignored. Example: 1, 2, 3 gives RangeNumberSelection, while 1 followed
        /// by a date gives RangeSelect.
        /// </summary>
        private AthenaAutoCompleteTypes DetectRangeType(AthenaRange source) 
        {
            Identities currentType = Identities.Unknown;
            if (source.RowCount == 1 && source.ColumnCount == 1) {
                if (GetCellAt(source.Row1, source.Col1).GetValueType() == Identities.Date) {
                    return AthenaAutoCompleteTypes.SingleDateSelection;
                } else {
                    return AthenaAutoCompleteTypes.SingleSelection;
                }
            }
            Identities valType;

            if (source.RowCount > 1) {
                for (int i = source.Row1; i <= source.Row2; i++) {
                    if (GetCellAt(i, source.Col1).Formula.StartsWith("=")) {
                        return AthenaAutoCompleteTypes.RangeSelect;
                    } else {
                        valType = GetCellAt(i, source.Col1).GetValueType();
                        
                        if (valType != Identities.Unknown) {
                            if (currentType == Identities.Unknown) {
                                currentType = valType;
                            } else  {
                                if (currentType != valType) {
                                    return AthenaAutoCompleteTypes.RangeSelect;
                                }
                            }
                        }
                    }
                }

                switch (currentType)
                {
                    case Identities.Number:
                        return AthenaAutoCompleteTypes.RangeNumberSelection;
                    case Identities.Date:
                        return AthenaAutoCompleteTypes.RangeDateSelection;
                }
            } else {
                for (int i = source.Col1; i <= source.Col2; i++) {
                    if (GetCellAt(source.Row1, i).Formula.StartsWith("=")) {
                        return AthenaAutoCompleteTypes.RangeSelect;
                    } else {
                        valType = GetCellAt(source.Row1, i).GetValueType();
                        
                        if (valType != Identities.Unknown) {
                            if (currentType == Identities.Unknown) {
                                currentType = valType;
                            } else  {
                                if (currentType != valType) {
                                    return AthenaAutoCompleteTypes.RangeSelect;
                                }
                            }
                        }
                    }
                }
                
                switch (currentType)
                {
                    case Identities.Number:
                        return AthenaAutoCompleteTypes.RangeNumberSelection;
                    case Identities.Date:
                        return AthenaAutoCompleteTypes.RangeDateSelection;
                }
            }

            // Reached when no known value type was found, or the type found was neither Number nor
            // Date.
            return AthenaAutoCompleteTypes.RangeSelect;
        }
        
        /// <summary>
        /// Writes on the source's first row. A positive count fills that many cells to the right,
        /// starting after Col2; a negative count fills outward from the left edge. Formulas copied
        /// from cells are rewritten for their new position by GetDisplayFormulaBasedOnCell. Numbers
        /// and dates are written as their default string form.
        /// </summary>
        private void FillRangeColumns(AthenaRange source, int count, AthenaAutoCompleteTypes completeType) 
        {
            Console.WriteLine("Fill Range Columns From " + source + " For " + count + " Cells Complete Type = " + completeType);
            if (count > 0) {
                switch (completeType) {
                    // Cycles through the source cells from left to right. Example: source A1:B1
                    // with count 3 writes C1, D1 and E1 from A1, B1 and A1.
                    case AthenaAutoCompleteTypes.RangeSelect:
                        int step = 0;
                        for (int n = 1; n <= count; n++) {
                            SetFormulaAt(source.Row1, n + source.Col2, GetCellAt(source.Row1, source.Col1 + step).GetDisplayFormulaBasedOnCell(source.Row1, n + source.Col2));
                            step++;
                            if (step >= source.ColumnCount) {
                                step = 0;
                            }
                        }
                        break;
                    case AthenaAutoCompleteTypes.SingleSelection:
                        for (int n = 1; n <= count; n++) {
                            SetFormulaAt(source.Row1, n + source.Col2, GetCellAt(source.Row1, source.Col1).GetDisplayFormulaBasedOnCell(source.Row1, n + source.Col2));
                        }
                        break;
                    // Extends a fitted line. The n-th new cell takes M * x + B with x = n + source
                    // width, so with a 3-wide source the first new cell uses x = 4.
                    case AthenaAutoCompleteTypes.RangeNumberSelection:
                        double M, B;
                        GetLineOfBestFit(source, out M, out B);
                        for (int n = 1; n <= count; n++) {
                            SetFormulaAt(source.Row1, n + source.Col2, "" + (M * (n + source.Col2 - source.Col1 + 1) + B));
                        }                       
                        break;
                    // Each new cell is the source date plus n days.
                    case AthenaAutoCompleteTypes.SingleDateSelection:
                        for (int n = 1; n <= count; n++) {
                            SetFormulaAt(source.Row1, n + source.Col2, "" + GetCellAt(source.Row1, source.Col1).GetDate().AddDays(n));
                        }                       
                        break;
                    // A whole-number slope continues from the last source date by n times that
                    // slope in days; a fractional slope falls back to cycling the source cells.
                    // Example: a fitted slope of 7 puts the new cells 7, 14 and 21 days after the
                    // last source date.
                    case AthenaAutoCompleteTypes.RangeDateSelection:
                        double DM, DB;
                        GetLineOfBestFit(source, out DM, out DB);
                        if (DM % 1 == 0) {
                            for (int n = 1; n <= count; n++) {
                                SetFormulaAt(source.Row1, n + source.Col2, "" + GetCellAt(source.Row1, source.Col2).GetDate().AddDays(n * DM));
                            }                       
                        } else {
                            step = 0;
                            for (int n = 1; n <= count; n++) {
                                SetFormulaAt(source.Row1, n + source.Col2, GetCellAt(source.Row1, source.Col1 + step).GetDisplayFormulaBasedOnCell(source.Row1, n + source.Col2));
                                step++;
                                if (step >= source.ColumnCount) {
                                    step = 0;
                                }
                            }
                        }
                        break;
                }
            } else {
                switch (completeType) {
                    case AthenaAutoCompleteTypes.SingleSelection:
                        for (int n = -1; n >= count; n--) {
                            SetFormulaAt(source.Row1, n + source.Col2, GetCellAt(source.Row1, source.Col1).GetDisplayFormulaBasedOnCell(source.Row1, n + source.Col2)); 
                        }
                        break;
                    case AthenaAutoCompleteTypes.RangeSelect:
                        // The leftward cycle starts from the rightmost source cell. Example:
                        // source D1:E1 with count -3 writes C1, B1 and A1 from E1, D1 and E1.
                        int step = source.ColumnCount - 1;
                        for (int n = -1; n >= count; n--) {
                            SetFormulaAt(source.Row1, n + source.Col1, GetCellAt(source.Row1, source.Col1 + step).GetDisplayFormulaBasedOnCell(source.Row1, n + source.Col1));
                            step--;
                            if (step < 0) {
                                step = source.ColumnCount - 1;
                            }
                        }
                        break;
                    // Leftward number fill. The source cell checked for each target cycles inward
                    // from the right edge, because C#'s % keeps the sign and (n + 1) % width runs
                    // 0, -1, -2 and so on. Where that cell's formula is empty the target is
                    // cleared. Otherwise the target gets M * offset + B, with offset starting at 0
                    // and dropping by one per value written.
                    case AthenaAutoCompleteTypes.RangeNumberSelection:
                        double M, B, offset;
                        GetLineOfBestFit(source, out M, out B);
                        offset = 0;
                        for (int n = -1; n >= count; n--) {
                            if (GetCellAt(source.Row1, source.Col2 + (n + 1) % source.ColumnCount).Formula.Length == 0) {
                                SetFormulaAt(source.Row1, n + source.Col1, "");
                            } else {
                                SetFormulaAt(source.Row1, n + source.Col1, "" + (M * offset + B));
                                offset--;
                            }
                        }
                        break;
                    case AthenaAutoCompleteTypes.SingleDateSelection:
                        // Counts back from the first source date, so n = -1 is the day before it.
                        for (int n = -1; n >= count; n--) {
                            SetFormulaAt(source.Row1, n + source.Col1, "" + GetCellAt(source.Row1, source.Col1).GetDate().AddDays(n));
                        }                       
                        break;
                    case AthenaAutoCompleteTypes.RangeDateSelection:
                        // Works as in the rightward date case, but anchored on the first source
                        // date and going backward.
                        double DM, DB;
                        GetLineOfBestFit(source, out DM, out DB);
                        if (DM % 1 == 0) {
                            for (int n = -1; n >= count; n--) {
                                SetFormulaAt(source.Row1, n + source.Col1, "" + GetCellAt(source.Row1, source.Col1).GetDate().AddDays(n * DM));
                            }                       
                        } else {
                            step = source.ColumnCount - 1;
                            for (int n = -1; n >= count; n--) {
                                SetFormulaAt(source.Row1, n + source.Col1, GetCellAt(source.Row1, source.Col1 + step).GetDisplayFormulaBasedOnCell(source.Row1, n + source.Col1));
                                step--;
                                if (step < 0) {
                                    step = source.ColumnCount - 1;
                                }
                            }
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Collects the numbers and dates of the source in row-major order; cells of other types
        /// are left out. Dates are converted to their total day count since DateTime.MinValue. The
        /// values go to ExcelFunctions.ResolveLineOfBestFit, which returns slope M and intercept B.
        /// </summary>
        private void GetLineOfBestFit(AthenaRange source, out double M, out double B) 
        {
            List<double> valueList = new List<double>();
            for (int r = source.Row1; r <= source.Row2; r++) {
                for (int c = source.Col1; c <= source.Col2; c++) {
                    if (GetCellAt(r, c).GetValueType() == Identities.Number) {
                        valueList.Add(GetCellAt(r, c).GetNumber());
                    }
                    if (GetCellAt(r, c).GetValueType() == Identities.Date) {
                        valueList.Add(TimeSpan.FromTicks(GetCellAt(r, c).GetDate().Ticks).TotalDays);
                    }
                }
            }
            Agora.Common.ExcelNumberFormat.ExcelFunctions.ResolveLineOfBestFit(valueList, out M, out B);
        }
        
        /// <summary>
        /// Vertical counterpart of FillRangeColumns, working on the source's first column. For a
        /// count below zero only RangeSelect is filled; the other types write nothing upward.
        /// </summary>
        private void FillRangeRows(AthenaRange source, int count, AthenaAutoCompleteTypes completeType) 
        {
            System.Console.WriteLine("Fill Range Rows From " + source + " For " + count + " Cells Complete Type = " + completeType);
            if (count > 0) {
                switch (completeType) {
                    case AthenaAutoCompleteTypes.RangeSelect:
                        int step = 0;
                        for (int n = 1; n <= count; n++) {
                            SetFormulaAt(n + source.Row2, source.Col1, GetCellAt(source.Row1 + step, source.Col1).GetDisplayFormulaBasedOnCell(n + source.Row2, source.Col1));
                            step++;
                            if (step >= source.RowCount) {
                                step = 0;
                            }
                        }
                        break;
                    case AthenaAutoCompleteTypes.SingleSelection:
                        for (int n = 1; n <= count; n++) {
                            SetFormulaAt(n + source.Row2, source.Col1, GetCellAt(source.Row1, source.Col1).GetDisplayFormulaBasedOnCell(n + source.Row2, source.Col1));
                        }
                        break;
                    case AthenaAutoCompleteTypes.RangeNumberSelection:
                        double M, B;
                        GetLineOfBestFit(source, out M, out B);
                        // x = n + source height, so a 4-row source's first new cell uses x = 5.
                        for (int n = 1; n <= count; n++) {
                            SetFormulaAt(n + source.Row2, source.Col1, "" + (M * (n + source.Row2 - source.Row1 + 1) + B));
                        }                       
                        break;
                    case AthenaAutoCompleteTypes.SingleDateSelection:
                        for (int n = 1; n <= count; n++) {
                            SetFormulaAt(source.Row2 + n, source.Col1, "" + GetCellAt(source.Row1, source.Col1).GetDate().AddDays(n));
                        }                       
                        break;
                    case AthenaAutoCompleteTypes.RangeDateSelection:
                        double DM, DB;
                        GetLineOfBestFit(source, out DM, out DB);
                        if (DM % 1 == 0) {
                            for (int n = 1; n <= count; n++) {
                                SetFormulaAt(source.Row2 + n, source.Col1, "" + GetCellAt(source.Row2, source.Col1).GetDate().AddDays(n * DM));
                            }                       
                        } else {
                            step = 0;
                            for (int n = 1; n <= count; n++) {
                                SetFormulaAt(source.Row2 + n, source.Col1, GetCellAt(source.Row1 + step, source.Col1).GetDisplayFormulaBasedOnCell(source.Row2 + n, source.Col1));
                                step++;
                                if (step >= source.RowCount) {
                                    step = 0;
                                }
                            }
                        }
                        break;
                }
            } else {
                switch (completeType) {
                    case AthenaAutoCompleteTypes.RangeSelect:
                        // The upward cycle begins with the bottom source cell. Example: source
                        // A4:A5 with count -2 writes A3 from A5 and A2 from A4.
                        int step = source.RowCount - 1;
                        for (int n = -1; n >= count; n--) {
                            SetFormulaAt(n + source.Row1, source.Col1, GetCellAt(source.Row1 + step, source.Col1).GetDisplayFormulaBasedOnCell(n + source.Row1, source.Col1));
                            step--;
                            if (step < 0) {
                                step = source.RowCount - 1;
                            }
                        }
                        break;
                }
            }
        }

        public void Recalculate(AthenaRange[] ranges) 
        {
            for (int n = 0; n < ranges.Length; n++) {
                Recalculate(ranges[n]);
            }
        }

        /// <summary>
        /// A -1 bound is open and stands for the first or last row or column. Example: Row1 = Row2
        /// = -1 covers every row of the given columns.
        /// </summary>
        public void Recalculate(AthenaRange range) 
        {
            for (int r = (range.Row1 > -1 ? range.Row1 : 0); r <= (range.Row2 > -1 ? range.Row2 : RowCount - 1); r++) {
                for (int c = (range.Col1 > -1 ? range.Col1 : 0); c <= (range.Col2 > -1 ? range.Col2 : ColumnCount - 1); c++) {
                    Recalculate(r, c);
                }
            }                             
        }

        /// <summary>
        /// Undefined positions are skipped, so no blank cell is created for them.
        /// </summary>
        public void Recalculate(int row, int column)
        {
            if (!_isInited) Init();
            if (IsCellDefined(row, column)) {
                EnsureCellLoaded(row, column);
                _cells[row, column].FlagAsDirtyRecr();
            }
        }

        /// <summary>
        /// Full-sheet pass that loads every defined cell and flags as dirty only the cells whose
        /// ContainsSQSQueries is set.
        /// </summary>
        public void Recalculate() 
        {
            if (!_isInited) Init();
            for (int r = 0; r < RowCount; r++) {
                for (int c = 0; c < ColumnCount; c++) {
                    if (IsCellDefined(r, c)) {
                        EnsureCellLoaded(r, c);
                        if (_cells[r, c].ContainsSQSQueries) {
                            _cells[r, c].FlagAsDirty();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Creates the row entry on first access, so callers always get an object whose Size,
        /// Format or Style they can set.
        /// </summary>
        public AthenaRowColumn GetRowAt(int row) 
        {
            if (!_isInited) Init();
            if (_rows[row] == null) {
                _rows[row] = new AthenaRowColumn();
            }
            return _rows[row];
        }

        public AthenaRowColumn GetColumnAt(int column) 
        {
            if (!_isInited) Init();
            if (_columns[column] == null) {
                _columns[column] = new AthenaRowColumn();
            }
            return _columns[column];
        }

        /// <summary>
        /// Never returns null for an in-range position. An empty position gets a new blank cell,
        /// which from then on counts as defined.
        /// </summary>
        public AthenaCell GetCellAt(int row, int column) 
        {
            EnsureCellLoaded(row, column);
            return _cells[row, column];
        }

        /// <summary>
        /// Bounds test only; unlike IsCellDefined, it says nothing about content.
        /// </summary>
        public bool Contains(int row, int column)
        {
            if (row < 0 || column < 0) {
                return false; 
            } 
            if (row >= RowCount || column >= ColumnCount) {
                return false; 
            } 
            return true;
        }
        
        /// <summary>
        /// Sets formula and value first, then format, then style; the last two raise format-changed
        /// and style-changed events.
        /// </summary>
        internal void SetCellAt(int row, int column, string formula, int style, int format, object value)
        {
            if (!_isInited) Init();
            SetFormulaAt(row, column, formula, value);
            SetFormatAt(row, column, format);
            SetStyleAt(row, column, style);
        }

        internal void GetCellAt(int row, int column, out string formula, out int style, out int format)
        {
            if (!_isInited) Init();
            AthenaCell thisCell = GetCellAt(row, column);
            formula = thisCell.Formula;
            style = thisCell.Style;
            format = thisCell.Format;
        }
        
        internal void SetSettingCell(int row, int column) 
        {
            _settingRow = row;
            _settingCol = column;
        }
        
        internal void SetSettingCell(AthenaCell cell) 
        {
            SetSettingCell(cell.Row, cell.Column);
        }
        
        /// <summary>
        /// The undo event records the width before the change. The sheet grows to include the
        /// column, so widths can be set past the current right edge.
        /// </summary>
        public void SetColumnWidthAt(int column, int size)
        {
            if (_undoManagerProvider.UndoManager.IsLoggingUndoEvents) {
                _undoManagerProvider.UndoManager.Add(new AthenaUndoRedoColumnResizeEvent(_sheetID, column, GetColumnWidthAt(column), size));
            }
            EnsureSize(0, column + 1);
            GetColumnAt(column).Size = size;
        }

        /// <summary>
        /// Only defined cells get a format-changed event, so empty positions are not turned into
        /// cells.
        /// </summary>
        internal void SetColumnFormatAt(int col, int format)
        {
            if (!_isInited) Init();
            EnsureSize(0, col + 1);
            GetColumnAt(col).Format = format;
            for (int r = 0; r < RowCount; r++) {
                if (IsCellDefined(r, col)) {
                    FireAthenaCellFormatChanged(GetCellAt(r, col));
                }
            }
        }

        /// <summary>
        /// Unlike the format case, every row gets a style event, and GetCellAt creates a cell at
        /// each empty position of the column.
        /// </summary>
        internal void SetColumnStyleAt(int col, int style)
        {
            if (!_isInited) Init();
            EnsureSize(0, col + 1);
            GetColumnAt(col).Style = style;
            for (int r = 0; r < RowCount; r++) {
                FireAthenaCellStyleChanged(GetCellAt(r, col));
            }
        }

        /// <summary>
        /// Logs the old height for undo, then grows the sheet to include the row before setting it.
        /// </summary>
        public void SetRowHeightAt(int row, int size)
        {
            if (_undoManagerProvider.UndoManager.IsLoggingUndoEvents) {
                _undoManagerProvider.UndoManager.Add(new AthenaUndoRedoRowResizeEvent(_sheetID, row, GetRowHeightAt(row), size));
            }

            EnsureSize(row + 1, 0);
            GetRowAt(row).Size = size;
        }

        /// <summary>
        /// Only defined cells in the row receive the format-changed event.
        /// </summary>
        internal void SetRowFormatAt(int row, int format)
        {
            if (!_isInited) Init();
            EnsureSize(row + 1, 0);
            GetRowAt(row).Format = format;
            for (int c = 0; c < ColumnCount; c++) {
                if (IsCellDefined(row, c)) {
                    FireAthenaCellFormatChanged(GetCellAt(row, c));
                }
            }
        }

        /// <summary>
        /// Every column gets a style event, creating cells at empty positions of the row.
        /// </summary>
        internal void SetRowStyleAt(int row, int style)
        {
            if (!_isInited) Init();
            EnsureSize(row + 1, 0);
            GetRowAt(row).Style = style;
            for (int c = 0; c < ColumnCount; c++) {
                FireAthenaCellStyleChanged(GetCellAt(row, c));
            }
        }

        /// <summary>
        /// Turns typed text into a formula or a value. Text starting with '=', and empty text, are
        /// stored as formulas unchanged. A leading apostrophe keeps the text as text with no parsed
        /// value. Anything else goes through ExcelValueDeformatter, which returns the value and a
        /// detected kind. For currency, percent, fraction, date, date-time and time, the matching
        /// default format from the options is applied; other kinds leave the format as it is.
        /// </summary>
        public void DecodeFormulaAt(int row, int column, string formula, AthenaFormatManager formatManager) 
        {
            EnsureSize(row + 1, column + 1);
            if (formula.StartsWith("=") || formula.Length == 0) {
                SetFormulaAt(row, column, formula);
                return;
            }
            ExcelDeformattedFormats deformatedFormats = ExcelDeformattedFormats.General;
            object value = null;
            
            if (!formula.StartsWith("'")) {
                value = ExcelValueDeformatter.ToValue(formula, out deformatedFormats);
            }
            else {
                deformatedFormats = ExcelDeformattedFormats.Text;
            }
            
            SetFormulaAt(row, column, formula, value);
            switch (deformatedFormats) {
                case ExcelDeformattedFormats.Currency:
                    SetFormatAt(row, column, formatManager.Formats.Find(_optionsProvider.AthenaOptions.DefaultCurrencyFormat));
                    break;
                case ExcelDeformattedFormats.Percent:
                    SetFormatAt(row, column, formatManager.Formats.Find(_optionsProvider.AthenaOptions.DefaultPercentageFormat));
                    break;
                case ExcelDeformattedFormats.Fraction:
                    SetFormatAt(row, column, formatManager.Formats.Find(_optionsProvider.AthenaOptions.DefaultFractionFormat));
                    break;
                case ExcelDeformattedFormats.Date:
                    SetFormatAt(row, column, formatManager.Formats.Find(_optionsProvider.AthenaOptions.DefaultDateFormat));
                    break;
                case ExcelDeformattedFormats.DateTime:
                    SetFormatAt(row, column, formatManager.Formats.Find(_optionsProvider.AthenaOptions.DefaultDateTimeFormat));
                    break;
                case ExcelDeformattedFormats.Time:
                    SetFormatAt(row, column, formatManager.Formats.Find(_optionsProvider.AthenaOptions.DefaultTimeFormat));
                    break;
            }   
        }
        
        /// <summary>
        /// Resolves an A1-style reference to a zero-based row and column; text that does not
        /// resolve throws.
        /// </summary>
        public void SetFormulaAt(string cellRef, string formula)
        {
            int row, col;
            bool rowLocked, colLocked;
       
            if (ExcelFunctions.TryResolveCellReference(cellRef, out row, out col, out rowLocked, out colLocked, false)) { 
                SetFormulaAt(row, col, formula);
            } else {
                throw new Exception("Invalid Cell Reference '" + cellRef + "'");
            }
        }

        public void SetFormulaAt(int row, int column, string formula) 
        {
            SetFormulaAt(row, column, formula, null);
        }
        
        /// <summary>
        /// Each range is walked inclusively, cell by cell, and each cell grows the sheet as needed.
        /// </summary>
        public void SetLinkURLAt(AthenaRange[] Ranges, string url)
        {
            for (int i = 0; i < Ranges.Length; i++) {
                for (int r = Ranges[i].Row1; r <= Ranges[i].Row2; r++) {
                    for (int c = Ranges[i].Col1; c <= Ranges[i].Col2; c++) {
                        SetLinkURLAt(r, c, url);
                    }
                }
            }
        }
        
        public void SetLinkURLAt(int row, int column, string url)
        {
            if (!_isInited) Init(); 
            EnsureSize(row + 1, column + 1);
            GetCellAt(row, column).SetLinkURL(url);
        }

        public void RemoveLinkURLAt(int row, int column)
        {
            if (!_isInited) Init(); 
            GetCellAt(row, column).RemoveLinkURL();
        }

        /// <summary>
        /// Positions outside the grid are ignored silently because this method does not grow the
        /// sheet. Callers that may write past the edge call EnsureSize first, as DecodeFormulaAt
        /// and AddAutoFunction do.
        /// </summary>
        public void SetFormulaAt(int row, int column, string formula, object value) 
        {
            if (!_isInited) Init();
            if (row < 0 || row >= RowCount) {
                return;
            }
            if (column < 0 || column >= ColumnCount) {
                return;
            }
            // Recorded before SetFormula, so that ResolveFunction, if called while the formula is
            // processed, gets this cell as its context.
            SetSettingCell(row, column);
            GetCellAt(row, column).SetFormula(formula, value);
        }
        
        /// <summary>
        /// Grows the sheet to reach the cell, unlike SetFormulaAt.
        /// </summary>
        public void SetFormatAt(int row, int column, int format) 
        {
            if (!_isInited) Init();
            EnsureSize(row + 1, column + 1);
            GetCellAt(row, column).Format = format; 
            FireAthenaCellFormatChanged(GetCellAt(row, column));
        }

        public void SetStyleAt(int row, int column, int style) 
        {
            if (!_isInited) Init();
            EnsureSize(row + 1, column + 1);
            GetCellAt(row, column).Style = style;
            FireAthenaCellStyleChanged(GetCellAt(row, column)); 
        }

        /// <summary>
        /// Moves the range's top-left corner to A1, then shrinks the grid to the range's size,
        /// dropping everything outside it.
        /// </summary>
        public void Crop(AthenaRange range) 
        {
            MoveRange(range, 0, 0);
            Resize(range.RowCount, range.ColumnCount);                           
        }

        public void RemoveCellAt(AthenaRange[] ranges) 
        {
            if (!_isInited) Init();
            for (int n = 0; n < ranges.Length; n++) {
                RemoveCellAt(ranges[n]);
            }
        }

        /// <summary>
        /// -1 bounds stand for the full row or column extent, as in Recalculate.
        /// </summary>
        public void RemoveCellAt(AthenaRange range) 
        {
            if (!_isInited) Init();
            for (int r = (range.Row1 > -1 ? range.Row1 : 0); r <= (range.Row2 > -1 ? range.Row2 : RowCount - 1); r++) {
                for (int c = (range.Col1 > -1 ? range.Col1 : 0); c <= (range.Col2 > -1 ? range.Col2 : ColumnCount - 1); c++) {
                    RemoveCellAt(r, c);
                }
            }                             
        }

        public void RemoveCellAt(int row, int column)
        {
            if (!_isInited) Init();
            RemoveCellAt(row, column, true);
        }

        /// <summary>
        /// Only the formula is cleared. The cell object stays with its style and format, and the
        /// deleted event receives that cell.
        /// </summary>
        public void RemoveCellAt(int row, int column, bool fireChange) 
        {
            if (!_isInited) Init();
            SetFormulaAt(row, column, "");
            if (fireChange) {
                FireAthenaCellDeleted(GetCellAt(row, column));
            }
        }
        
        public void AddAutoFunction(AthenaRange[] ranges, string functionName) 
        {
            for (int n = 0; n < ranges.Length; n++) {
                AddAutoFunction(ranges[n], functionName);
            }
        }

        /// <summary>
        /// Walks from the neighbour of (row, column) in direction (dr, dc), which is -1 along one
        /// axis. Blank cells before the first value are skipped. After a value is found, the walk
        /// stops at the first blank, non-number or undefined cell, or past index 0. The target then
        /// gets =function(reference), with the reference running from the cell before the stop back
        /// to the neighbour. Corners are passed 1-based. Returns false, writing nothing, when no
        /// value is found.
        /// </summary>
        private bool AddAutoFunction(int row, int column, int dr, int dc, string functionName)
        {
            int r = row + dr;
            int c = column + dc;

            bool ValueFound = false;

            if (r < 0 || c < 0) return false;

            do {
                if (IsCellDefined(r, c) == true) {
                    if (GetCellAt(r, c).IsBlankFormula == false) {
                        ValueFound = true;
                        if (GetCellAt(r, c).GetValueType() != Identities.Number) {
                            r -= dr;
                            c -= dc;
                            EnsureSize(row + 1, column + 1);
                            SetFormulaAt(row, column, "=" + functionName + "(" + ExcelFunctions.ToCellReference(r + 1, c + 1, row + dr + 1, column + dc + 1) + ")");
                            return true;
                        }
                    } else {
                        // Example: target C6 (row 5, column 2) walking up over numbers in C5, C4
                        // and C3 to a blank C2 steps back to C3 and writes the function over
                        // 1-based rows 3 to 5 of column 3.
                        if (ValueFound) {
                            r -= dr;
                            c -= dc;
                            EnsureSize(row + 1, column + 1); 
                            SetFormulaAt(row, column, "=" + functionName + "(" + ExcelFunctions.ToCellReference(r + 1, c + 1, row + dr + 1, column + dc + 1) + ")"); 
                            return true;
                        }
                    }
                } else {
                    if (ValueFound) {
                        r -= dr;
                        c -= dc;
                        EnsureSize(row + 1, column + 1);
                        SetFormulaAt(row, column, "=" + functionName + "(" + ExcelFunctions.ToCellReference(r + 1, c + 1, row + dr + 1, column + dc + 1) + ")");                    
                        return true;
                    }
                }
                r += dr;
                c += dc;
            } while (r >= 0 && c >= 0);

            // The walk ran past index 0, and stepping back puts the far end of the run on row or
            // column 0.
            if (ValueFound) {
                r -= dr;
                c -= dc;
                EnsureSize(row + 1, column + 1);
                SetFormulaAt(row, column, "=" + functionName + "(" + ExcelFunctions.ToCellReference(r + 1, c + 1, row + dr + 1, column + dc + 1) + ")");
                return true;
            }
            return false;            
        }
        
        /// <summary>
        /// Places =functionName(...) formulas next to a selection, choosing where from the shape of
        /// the selection and the values around it.
        /// </summary>
        internal void AddAutoFunction(AthenaRange range, string functionName)
        {
            if (!_isInited) Init();

            string formula = "";

            EnsureSize(range.Row2 + 1, range.Col2 + 1);
        
            //Attempt To Create Function To The Left
            if (range.ColumnCount == 1 & range.RowCount == 1) {
                // For a single cell, the left run is tried first only when the cell to the left
                // has a value and the cell above is empty or undefined. After that the column
                // above is tried, then the row to the left. Row1 - 1 may be -1, which
                // IsCellDefined treats as undefined.
                if (range.Col1 > 0) {
                    if (IsCellDefined(range.Row1 - 1, range.Col1)) {
                        if ((GetCellAt(range.Row1 - 1, range.Col1).IsBlankFormula && IsCellDefined(range.Row1, range.Col1 - 1) && !GetCellAt(range.Row1, range.Col1 - 1).IsBlankFormula)) {
                            if (AddAutoFunction(range.Row1, range.Col1, 0, -1, functionName)) {
                                return;
                            }
                        }
                        
                    } else {
                        if (IsCellDefined(range.Row1, range.Col1 - 1) && !GetCellAt(range.Row1, range.Col1 - 1).IsBlankFormula) {
                            if (AddAutoFunction(range.Row1, range.Col1, 0, -1, functionName)) {
                                return;
                            }
                        }
                    }
                }                   

                //Attempt To Create Function Above
                if (AddAutoFunction(range.Row1, range.Col1, -1, 0, functionName)) {
                    return;
                }

                if (AddAutoFunction(range.Row1, range.Col1, 0, -1, functionName)) {
                    return;
                }
                return;
            }

            // A single row with no values anywhere is handled as a set of single-cell targets. A
            // row that has values falls through to the across case below.
            if (range.RowCount == 1 && range.ColumnCount != 1) {
                bool valFound = false;
                for (int i = range.Col1; i <= range.Col2; i++) {
                    if (IsCellDefined(range.Row1, i) && GetCellAt(range.Row1, i).IsBlankFormula == false) {
                        valFound = true;
                        break;
                    }
                }

                if (!valFound) {
                    for (int i = range.Col1; i <= range.Col2; i++) {
                        AddAutoFunction(new AthenaRange(range.SheetID, range.Row1, i),functionName);
                    }
                    return;
                }
            }

            // A single column with no values is handled cell by cell in the same way; otherwise it
            // falls through to the downward case.
            if (range.ColumnCount == 1 && range.RowCount != 1) {
                bool valFound = false;
                for (int i = range.Row1; i <= range.Row2; i++) {
                    if (IsCellDefined(i, range.Col1) && GetCellAt(i, range.Col1).IsBlankFormula == false) {
                        valFound = true;
                        break;
                    }
                }

                if (!valFound) {
                    for (int i = range.Row1; i <= range.Row2; i++) {
                        AddAutoFunction(new AthenaRange(range.SheetID, i, range.Col1),functionName);
                    }
                    return;
                }
            }

            // Tall or square selections get one formula per column, placed in the first row from
            // Row2 downward whose cells in those columns all have empty formulas; formulasFound
            // counts those empty cells. Scanning starts at the selection's own last row, so an
            // empty last row is used directly. When no such row exists, the grid grows by one row
            // and the new last row is used. Scanned cells are created by GetCellAt.
            if (range.RowCount >= range.ColumnCount) {
                //Look Below
                int depthRow = -1;
                int formulasFound = 0;
                for (int i = range.Row2; i < RowCount; i++) {
                    formulasFound = 0;
                    for (int n = 0; n < range.ColumnCount; n++) {
                        if (GetCellAt(i, n + range.Col1).Formula.Length == 0) {
                            formulasFound ++;
                        } 
                    }
                    
                    if (formulasFound == (range.Col2 - range.Col1) + 1) {
                        depthRow = i;
                        break;
                    }
                }
                
                if (depthRow == -1) {
                    Resize(RowCount + 1, ColumnCount);
                    depthRow = RowCount - 1;
                }
                
                for (int n = 0; n < range.ColumnCount; n++) {
                    // The AthenaRange with sheet ID 0 is built here for its text form inside the
                    // formula.
                    formula = "=" + functionName + "(" + new AthenaRange(0,range.Row1, n + range.Col1, range.Row2, n + range.Col1) + ")";
                    SetFormulaAt(depthRow, n + range.Col1, formula);
                }
            } else {
                //Look Right
                int depthColumn = -1;
                int formulasFound = 0;
                for (int i = range.Col2; i < ColumnCount; i++) {
                    formulasFound = 0;
                    for (int n = 0; n < range.RowCount; n++) {
                        if (GetCellAt(n + range.Row1, i).Formula.Length == 0) {
                            formulasFound ++;
                        } 
                    }
                    
                    if (formulasFound == range.RowCount) {
                        depthColumn = i;
                        break;
                    }
                }
                
                if (depthColumn == -1) {
                    Resize(RowCount, ColumnCount + 1);
                    depthColumn = ColumnCount - 1;
                }
                
                for (int n = 0; n < range.RowCount; n++) {
                    formula = "=" + functionName + "(" + new AthenaRange(0, n + range.Row1, range.Col1, n + range.Row1, range.Col2) + ")";
                    SetFormulaAt(n + range.Row1, depthColumn, formula);
                }
            }
        }

        /// <summary>
        /// Empties the sheet but keeps its size, prompts, options, and view and prompt areas.
        /// Formulas of defined cells are cleared first through SetFormulaAt. Then the arrays and
        /// row and column settings are replaced and images are dropped. A removed event fires for
        /// each named range before the dictionary is emptied.
        /// </summary>
        public void Clear() 
        {
            int r = RowCount;
            int c = ColumnCount;
            for (int y = 0; y < r; y++) {
                for (int x = 0; x < c; x++) {
                    if (IsCellDefined(y, x)) {
                        SetFormulaAt(y, x, "", false);
                    }
                }
            }

            _cells = new AthenaCell[r, c];
            _rows = new AthenaRowColumnCollection(r);
            _columns = new AthenaRowColumnCollection(c);
            _images.Clear();
         
            Dictionary<string, AthenaNamedRange[]>.Enumerator en = _namedRanges.GetEnumerator();
            while (en.MoveNext()) {
                FireAthenaNamedRangeRemoved(en.Current.Key);
            }
            _namedRanges.Clear();
            _workingOffCellData = false; 
        }

        public void ClearCells(AthenaRange[] ranges, AthenaClearOptions options) 
        {
            for (int n = 0; n < ranges.Length; n++) {
                ClearCells(ranges[n], options);
            }
        }

        public void ClearCells(AthenaRange range, AthenaClearOptions options) 
        {
            for (int r = (range.Row1 > -1 ? range.Row1 : 0); r <= (range.Row2 > -1 ? range.Row2 : RowCount - 1); r++) {
                for (int c = (range.Col1 > -1 ? range.Col1 : 0); c <= (range.Col2 > -1 ? range.Col2 : ColumnCount - 1); c++) {
                    ClearCell(r, c, options);
                }
            } 
        }

        /// <summary>
        /// All resets formula, style and format to 0 through SetCellAt. Contents clears only the
        /// formula, Format resets only style and format, and Comments changes nothing.
        /// </summary>
        public void ClearCell(int row, int column, AthenaClearOptions options) 
        {
            switch (options) {
                case AthenaClearOptions.All:
                    SetCellAt(row, column, "", 0, 0, null);
                    break;
                case AthenaClearOptions.Contents:
                    SetFormulaAt(row, column, "", null);
                    break;
                case AthenaClearOptions.Format:
                    SetStyleAt(row, column, 0);
                    SetFormatAt(row, column, 0);
                    break;
                case AthenaClearOptions.Comments:
                    break;
            }
        }
        
        /// <summary>
        /// Closes the gap by moving what lies right of (or below) the range onto the range's
        /// top-left corner, within the range's rows (or columns). The removed cells are
        /// overwritten, and the trailing strip at the far edge is left empty. Example: removing
        /// B2:C2 with shift left in a 6-column sheet moves D2:F2 to B2, leaving E2 and F2 empty.
        /// </summary>
        public void RemoveCells(AthenaRange range, bool shiftCellsLeft) 
        {
            ForceToMemory();
            if (shiftCellsLeft) {
                MoveRange(new AthenaRange(_sheetID, range.Row1, range.Col2 + 1, range.Row2, ColumnCount - 1), range.Row1, range.Col1);
            } else {
                MoveRange(new AthenaRange(_sheetID, range.Row2 + 1, range.Col1, RowCount - 1, range.Col2), range.Row1, range.Col1);
            }
        }
        
        /// <summary>
        /// Grows only: each dimension becomes the larger of the request and the current size. When
        /// both already fit, Resize returns at once.
        /// </summary>
        public void EnsureSize(int rows, int columns)
        {
            Resize(Math.Max(rows, RowCount), Math.Max(columns, ColumnCount));
        }
        
        /// <summary>
        /// Scans rows from the bottom, and in each row scans columns from the right down to just
        /// past the widest column found so far. lastRow ends as the bottom-most defined row and
        /// lastCol as the right-most defined column. The grid then shrinks to that size; a sheet
        /// with no defined cell is left as it is.
        /// </summary>
        public void Trim() 
        {
            int lastRow = -1;
            int lastCol = -1;
            for (int r = RowCount - 1; r >= 0; r--) {
                for (int c = ColumnCount - 1; c > lastCol; c--) {
                    if (IsCellDefined(r, c)) {
                        if (lastRow < 0) lastRow = r;
                        lastCol = c;
                        break;
                    }
                }
            }
            if (lastRow >= 0) {
                Resize(lastRow + 1, lastCol + 1);
            }
        }

        public void Resize(int rows, int columns)
        {
            Resize(rows, columns, true);
        }
        
        /// <summary>
        /// Changes the cell array to rows x columns, keeping the overlapping top-left block and
        /// dropping cells outside it; the undo event records both sizes. With updateRowsAndColumns
        /// false, the row and column collections and the resized event are left to the caller.
        /// RowCount and ColumnCount then keep their old values until the caller adjusts the
        /// collections, as RemoveColumns and InsertRows do with RemoveAt and InsertAt.
        /// </summary>
        public void Resize(int rows, int columns, bool updateRowsAndColumns)
        {
            if (!_isInited) Init();
            if (rows == RowCount && columns == ColumnCount) {
                return;
            }

            if (_undoManagerProvider.UndoManager.IsLoggingUndoEvents) {
                _undoManagerProvider.UndoManager.Add(new AthenaUndoRedoResizeEvent(_sheetID, RowCount, ColumnCount, rows, columns));
            }
            // Runs before the copy because the header offsets are tied to the old column count.
            ForceToMemory();
            
            int r = Math.Min(rows, RowCount);
            int c = Math.Min(columns, ColumnCount);

            AthenaCell[,] newCells = new AthenaCell[rows, columns];
            for (int y = 0; y < r; y++) {
                for (int x = 0; x < c; x++) {
                    newCells[y, x] = _cells[y, x];
                    _cells[y, x] = null;
                }
            }
            _cells = newCells;
            newCells = null;

            if (updateRowsAndColumns) {
                if (rows != RowCount) {
                    _rows.Resize(rows);
                }
                if (columns != ColumnCount) {
                    _columns.Resize(columns);
                }
                FireAthenaSheetResized();
            }
        }

        /// <summary>
        /// After the move, refills the source positions from serialized cells, one entry per source
        /// position in row-major order; a null entry leaves the position empty. Example: a 2 x 2
        /// source takes entries 0 and 1 for its first row and entries 2 and 3 for its second.
        /// </summary>
        internal void MoveRange(AthenaRange source, int destRow, int destColumn, List<Byte[]> cells) 
        {
            MoveRange(source, destRow, destColumn);  
            int cell = 0;
            for (int r = source.Row1; r <= source.Row2; r++) {
                for (int c = source.Col1; c <= source.Col2; c++) {
                    if (cells[cell] == null) {
                        _cells[r, c] = null;
                    } else {
                        _cells[r, c] = new AthenaCell(r, c, this, new BinaryReader(new MemoryStream(cells[cell])));
                    }
                    cell++;
                }
            }
        }

        /// <summary>
        /// Moves the source block so its top-left lands at (destRow, destColumn), growing the sheet
        /// to fit. All source cells are lifted into a buffer and their slots cleared before any is
        /// placed, so overlapping moves work. Example: moving A1:C1 to B1 puts A, B and C into B, C
        /// and D and leaves A1 empty. Each moved cell's Row and Column are updated, and a moved
        /// event reports its old position.
        /// </summary>
        public void MoveRange(AthenaRange source, int destRow, int destColumn) 
        {
            ForceToMemory();
            bool logging = _undoManagerProvider.UndoManager.IsLoggingUndoEvents;
            AthenaUndoRedoMoveEvent undoEvent = null;

            EnsureSize(destRow + source.RowCount, destColumn + source.ColumnCount);

            if (logging) {
                undoEvent = new AthenaUndoRedoMoveEvent(_sheetID, source.Row1, source.Col1, source.RowCount, source.ColumnCount, destRow, destColumn);
                // For undo, the cells about to be overwritten at the destination are captured
                // before the move, null entries included.
                for (int r = 0; r < source.RowCount; r++) {
                    for (int c = 0; c < source.ColumnCount; c++) {
                        undoEvent.AddCell(_cells[destRow + r, destColumn + c]);
                    }
                }                    
            }

            AthenaCell[,] swap = new AthenaCell[source.RowCount, source.ColumnCount];
            for (int r = 0; r < source.RowCount; r++)  {
                for (int c = 0; c < source.ColumnCount; c++) {
                    swap[r, c] = _cells[r + source.Row1, c + source.Col1];
                    _cells[r + source.Row1, c + source.Col1] = null;
                }
            }
            
            for (int r = 0; r < source.RowCount; r++)  {
                for (int c = 0; c < source.ColumnCount; c++) {
                    // Fires for whatever occupied the destination slot, so handlers receive null
                    // when the slot was empty. Source slots were already cleared, so moved cells
                    // are not reported as deleted where the ranges overlap.
                    FireAthenaCellDeleted(_cells[destRow + r, destColumn + c]);
                    _cells[destRow + r, destColumn + c] = swap[r, c];
                    if (swap[r, c] != null) { 
                        swap[r, c].Row = destRow + r;
                        swap[r, c].Column = destColumn + c;
                        FireAthenaCellMoved(source.Row1 + r, source.Col1 + c, _cells[destRow + r, destColumn + c]);
                    }
                }
            }

            if (logging) {
                _undoManagerProvider.UndoManager.Add(undoEvent);
            }                    
        }
        
        /// <summary>
        /// Snapshot of one source cell, taken before any destination cell is written. The
        /// no-argument form marks a source position that had no cell, with style and format 0.
        /// </summary>
        private class AthenaCopyCellStorage 
        {
            public int Style;
            public int Format;
            public string Formula;
            public object Value;
            public bool IsDefined;

            public AthenaCopyCellStorage(int Style, int Format)
            {
                this.Style = Style;
                this.Format = Format;
                IsDefined = true;
            }
            
            public AthenaCopyCellStorage()
            {
                Style = 0;
                Format = 0;
                IsDefined = false;
            }
        }
        
        public void PasteSpecial(AthenaRange source, AthenaRange destination, AthenaPasteSpecialOptions options, AthenaPasteSpecialOperations operations, bool skipBlanks, bool transpose) 
        {
            AthenaCopyCellStorage[,] storage = new AthenaCopyCellStorage[source.RowCount, source.ColumnCount];
            
            // The snapshot grid takes the destination's size when the destination is an exact
            // multiple of the source in both directions, and the source's size otherwise.
            if (destination.RowCount % source.RowCount != 0 || destination.ColumnCount % source.ColumnCount != 0) {
                storage = new AthenaCopyCellStorage[source.RowCount, source.ColumnCount];
            } else {
                storage = new AthenaCopyCellStorage[destination.RowCount, destination.ColumnCount];
            }

            int sourceRow = 0;
            int sourceCol = 0;
            
            // Widths are all read before any is written, so overlapping source and destination
            // columns read their original widths. They are then applied tiled across the snapshot
            // grid's columns. Example: a 2-column source over a 6-column destination sets widths
            // w0, w1, w0, w1, w0, w1.
            if (options == AthenaPasteSpecialOptions.ColumnWidths) {
                int[] widths = new int[source.ColumnCount];

                for (int n = 0; n < source.ColumnCount; n++) {
                    widths[n] = GetColumnWidthAt(source.Col1 + n);
                }

                for (int c = 0; c < storage.GetLength(1); c++) {
                    SetColumnWidthAt(destination.Col1 + c, widths[sourceCol]);
                    sourceCol++;
                    if (sourceCol >= source.ColumnCount) {
                        sourceCol = 0;
                    }
                }
            } else {
                AthenaCell cell;
                for (int r = 0; r < storage.GetLength(0); r++) {
                    sourceCol = 0;
                    for (int c = 0; c < storage.GetLength(1); c++) {
                        if (IsCellDefined(sourceRow + source.Row1, sourceCol + source.Col1)) {
                            cell = GetCellAt(sourceRow + source.Row1, sourceCol + source.Col1);
                            storage[r, c] = new AthenaCopyCellStorage(cell.Style, cell.Format);
                            storage[r, c].Formula = cell.GetDisplayFormulaBasedOnCell(destination.Row1 + r, destination.Col1 + c);
                            storage[r, c].Value = cell.StoredObject;
                        } else {
                            storage[r, c] = new AthenaCopyCellStorage();
                        }
                        sourceCol ++;
                        if (sourceCol >= source.ColumnCount) {
                            sourceCol = 0;
                        }
                    }
                    sourceRow++;
                    if (sourceRow >= source.RowCount) {
                        sourceRow = 0;
                    }
                }
            }
        }
        
        /// <summary>
        /// Copies style and format only. All source formats are captured before any write, so
        /// overlapping ranges read their originals, and the source is tiled over the destination.
        /// An empty source position resets a defined destination cell to style and format 0 and
        /// leaves an empty one untouched. Example: source A1:B1 over A3:E3 gives the pattern A, B,
        /// A, B, A.
        /// </summary>
        public void FormatCopy(AthenaRange source, AthenaRange destination) 
        {
            AthenaCopyCellStorage[,] storage = new AthenaCopyCellStorage[source.RowCount, source.ColumnCount];
            
            AthenaCell cell;
            for (int r = 0; r < source.RowCount; r++) {
                for (int c = 0; c < source.ColumnCount; c++) {
                    if (IsCellDefined(r + source.Row1, c + source.Col1)) {
                        cell = GetCellAt(r + source.Row1, c + source.Col1);
                        storage[r, c] = new AthenaCopyCellStorage(cell.Style, cell.Format);
                    } else {
                        storage[r, c] = new AthenaCopyCellStorage();
                    }
                }
            }

            int sourceRow = 0;
            int sourceCol = 0;
            
            for (int r = destination.Row1; r <= destination.Row2; r++) {
                sourceCol = 0;
                for (int c = destination.Col1; c <= destination.Col2; c++) {
                    if (storage[sourceRow, sourceCol].IsDefined) {
                        SetFormatAt(r, c, storage[sourceRow, sourceCol].Format);
                        SetStyleAt(r, c, storage[sourceRow, sourceCol].Style);
                    } else if (IsCellDefined(r, c)) {
                        SetFormatAt(r, c, 0);
                        SetStyleAt(r, c, 0);
                    }
                    sourceCol ++;
                    if (sourceCol >= source.ColumnCount) {
                        sourceCol = 0;
                    }
                }
                sourceRow++;
                if (sourceRow >= source.RowCount) {
                    sourceRow = 0;
                }
            }
        }

        /// <summary>
        /// Copies formulas, styles, formats and values to each destination, tiling the source.
        /// Every destination is captured before any cell is written, so a destination that overlaps
        /// the source still receives the original contents.
        /// </summary>
        public void CopyRange(AthenaRange source, AthenaRange[] destinations) 
        {
            if (!_isInited) Init();
            List<AthenaCopyDataRange> datas = new List<AthenaCopyDataRange>();
            AthenaCopyDataRange data;
            AthenaRange dest;
            bool jump = false;
            for (int m = 0; m < destinations.Length; m++) {
                dest = destinations[m];
                jump = false;
                // A destination that is not a whole multiple of the source in some direction is
                // reshaped. A single-row source into a single column keeps the destination's rows
                // and takes the source's width, so the row repeats downward; a single-column
                // source into a single row does the same sideways. Anything else becomes a block
                // of exactly the source's size at the destination's top-left. Example: source
                // A1:C1 into E1:E4 becomes E1:G4.
                if (destinations[m].RowCount % source.RowCount != 0) {
                    jump = true;
                } else if (destinations[m].ColumnCount % source.ColumnCount != 0) {
                    jump = true;
                }
                
                if (jump) {
                    if (source.RowCount == 1 && destinations[m].ColumnCount == 1) { 
                        dest = new AthenaRange(destinations[m].SheetID, destinations[m].Row1, destinations[m].Col1, destinations[m].Row2,destinations[m].Col1 + (source.ColumnCount - 1));
                    } else if (source.ColumnCount == 1 && destinations[m].RowCount == 1) {
                        dest = new AthenaRange(destinations[m].SheetID, destinations[m].Row1, destinations[m].Col1, destinations[m].Row1 + (source.RowCount - 1),destinations[m].Col2);
                    } else {
                        dest = new AthenaRange(destinations[m].SheetID, destinations[m].Row1, destinations[m].Col1, destinations[m].Row1 + (source.Row2 - source.Row1), destinations[m].Col1 + (source.Col2 - source.Col1));
                    }
                }

                data = new AthenaCopyDataRange(dest.RowCount, dest.ColumnCount);
                AthenaCell cell;
                string displayFormula;
                
                int sy = 0, sx = 0;
                for (int y = 0; y < dest.RowCount; y++) {
                    sx = 0;
                    for (int x = 0; x < dest.ColumnCount; x++) {
                        if (IsCellDefined(sy + source.Row1, sx + source.Col1)) {
                            cell = GetCellAt(sy + source.Row1, sx + source.Col1);
                            // The formula is rewritten for the target cell. The stored value is
                            // carried over only when the rewrite leaves the formula unchanged;
                            // otherwise null is passed, so the old value is not reused.
                            displayFormula = cell.GetDisplayFormulaBasedOnCell(y + dest.Row1, x + dest.Col1);
                            data.Data[y, x] = new AthenaCopyData(cell.GetDisplayFormulaBasedOnCell(y + dest.Row1, x + dest.Col1), cell.Style, cell.Format, (cell.Formula == displayFormula)? cell.StoredObject : null);
                        } else {
                            data.Data[y, x] = null;
                        }
                        sx++;
                        if (sx >= source.ColumnCount) {
                            sx = 0;
                        }
                    }
                    sy++;
                    if (sy >= source.RowCount) {
                        sy = 0;
                    }
                }
                
                datas.Add(data);
            }
            
            for (int h = 0; h < datas.Count; h++) {
                for (int y = 0; y < datas[h].Data.GetLength(0); y++) {
                    for (int x = 0; x < datas[h].Data.GetLength(1); x++) {
                        // Null entries come from empty source positions; their destination cells
                        // are left as they are.
                        if (datas[h].Data[y, x] != null) {
                            SetCellAt(y + destinations[h].Row1, x + destinations[h].Col1, datas[h].Data[y, x].Formula, datas[h].Data[y, x].Style, datas[h].Data[y, x].Format, datas[h].Data[y, x].Value);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Deletes count columns starting at column. After the pre-removal event, named ranges from
        /// the provider with an area on this sheet lying wholly inside the removed columns are
        /// deleted. The cells are cleared without deleted events, everything to the right shifts
        /// left by count, and the grid and column collection shrink. Example: removing 2 columns at
        /// 3 from 10 moves columns 5 to 9 onto 3 to 7, leaving 8 columns.
        /// </summary>
        public void RemoveColumns(int column, int count) 
        {
            if (column < 0 || column >= ColumnCount) {
                return;
            }
            if (count <= 0) {
                return;
            }
            ForceToMemory();
            FireAthenaSheetColumnWillBeRemoved(column, count);
            Dictionary<string, AthenaNamedRange[]>.Enumerator nmEnum = _namedRangeProvider.GetNamedRanges();

            List<string> namedRangesAfected = new List<string>();
            // Names are collected first and removed afterwards, because removing entries while
            // enumerating a Dictionary makes the enumerator throw. Only the column bounds of each
            // area are tested.
            while (nmEnum.MoveNext()) {
                for (int i = 0; i < nmEnum.Current.Value.Length; i++) {
                    if (nmEnum.Current.Value[i].StartCell.Sheet == this) {
                        if (nmEnum.Current.Value[i].StartCell.Column >= column) {
                            if (nmEnum.Current.Value[i].EndCell.Column <= (column + count) -1 ) {
                                namedRangesAfected.Add(nmEnum.Current.Key);
                                break;
                            }
                        }
                    }
                }
            }
            
            for (int n = 0; n < namedRangesAfected.Count; n++) {
                if (_namedRangeProvider.ContainsNamedRange(namedRangesAfected[n])) {
                    _namedRangeProvider.RemoveNamedRange(namedRangesAfected[n]);
                }           
            }
            namedRangesAfected.Clear();

            for (int r = 0; r < RowCount; r++) {
                for (int c = 0; c < count; c++) {
                    RemoveCellAt(r, column + c, false);
                }
            }
            
            MoveRange(new AthenaRange(0, 0, column + count, RowCount - 1, ColumnCount - 1), 0, column);
            // false here because the column collection is shrunk by RemoveAt below, so the entries
            // removed are those at column, not the last ones.
            Resize(RowCount, ColumnCount - count, false);
            for (int n = 0; n < count; n++) {
                _columns.RemoveAt(column);
            }
            FireAthenaSheetColumnRemoved(column, count);
        }
        
        /// <summary>
        /// The row counterpart of RemoveColumns.
        /// </summary>
        public void RemoveRows(int row, int count) 
        {
            if (row < 0 || row >= RowCount) {
                return;
            }
            if (count <= 0) {
                return;
            }
            ForceToMemory();
            FireAthenaSheetRowWillBeRemoved(row, count);
            Dictionary<string, AthenaNamedRange[]>.Enumerator nmEnum = _namedRangeProvider.GetNamedRanges();

            List<string> namedRangesAfected = new List<string>();
            while (nmEnum.MoveNext()) {
                for (int i = 0; i < nmEnum.Current.Value.Length; i++) {
                    if (nmEnum.Current.Value[i].StartCell.Sheet == this) {
                        if (nmEnum.Current.Value[i].StartCell.Row >= row) {
                            if (nmEnum.Current.Value[i].EndCell.Row <= (row + count) -1 ) {
                                namedRangesAfected.Add(nmEnum.Current.Key);
                                break;
                            }
                        }
                    }
                }
            }
            
            for (int n = 0; n < namedRangesAfected.Count; n++) {
                if (_namedRangeProvider.ContainsNamedRange(namedRangesAfected[n])) {
                    _namedRangeProvider.RemoveNamedRange(namedRangesAfected[n]);
                }
            }
            namedRangesAfected.Clear();
            
            for (int c = 0; c < ColumnCount; c++) {
                for (int r = 0; r < count; r++) {
                    RemoveCellAt(row + r, c, false);
                }
            }
            
            // Example: removing 3 rows at row 2 from 10 moves rows 5 to 9 onto 2 to 6, and the
            // grid then shrinks to 7 rows.
            MoveRange(new AthenaRange(0, row + count, 0, RowCount - 1, ColumnCount - 1), row, 0);
            Resize(RowCount - count, ColumnCount, false);
            for (int n = 0; n < count; n++) {
                _rows.RemoveAt(row);
            }
            FireAthenaSheetRowRemoved(row, count);
        }

        /// <summary>
        /// Opens a gap the size of the range. Everything from the range to the far edge moves right
        /// by the range's width, or down by its height, and MoveRange grows the sheet so nothing is
        /// lost. Example: inserting B2:C2 with shift right in a 6-column sheet moves B2:F2 to D2
        /// and the grid grows to 8 columns.
        /// </summary>
        public void InsertCells(AthenaRange range, bool shiftCellsRight) 
        {
            ForceToMemory();
            if (shiftCellsRight) {
                MoveRange(new AthenaRange(_sheetID, range.Row1, range.Col1, range.Row2, ColumnCount - 1), range.Row1, range.Col2 + 1);
            } else {
                MoveRange(new AthenaRange(_sheetID, range.Row1, range.Col1, RowCount - 1, range.Col2), range.Row2 + 1, range.Col1);
            }
        }
        
        /// <summary>
        /// row may equal RowCount, which appends at the bottom. The cell array and row collection
        /// are grown first, then rows from row onward move down by count. The inserted cells take
        /// the style and format of the cell at the insertion row in each column.
        /// </summary>
        public void InsertRows(int row, int count) 
        {
            if (row < 0 || row > RowCount) {
                return;
            }
            if (count <= 0) {
                return;
            }
            ForceToMemory();

            Resize(RowCount + count, ColumnCount, false);
            for (int n = 0; n < count; n++) {
                _rows.InsertAt(row);
            }

            // Example: with RowCount at 12 after inserting 2 rows at row 3 into 10, rows 3 to 9
            // move onto 5 to 11.
            MoveRange(new AthenaRange(0, row, 0, RowCount - 1 - count, ColumnCount - 1), row + count, 0); 

            AthenaCell cell;
            for (int c = 0; c < ColumnCount; c++) {
                cell = GetCellAt(row, c);
                for (int r = 0; r < count; r++) {
                    SetStyleAt(row + r, c, cell.Style);
                    SetFormatAt(row + r, c, cell.Format);
                }
            }
            FireAthenaSheetRowInserted(row, count);
        }
        
        /// <summary>
        /// Column counterpart of InsertRows. It grows the array and the column collection, shifts
        /// columns from column onward right by count, and gives inserted cells the style and format
        /// of the cell at the insertion column in each row.
        /// </summary>
        public void InsertColumns(int column, int count) 
        {
            if (column < 0) {
                return;
            }
            if (count <= 0) {
                return;
            }
            ForceToMemory();

            Resize(RowCount, ColumnCount + count, false);
            for (int n = 0; n < count; n++) {
                _columns.InsertAt(column);
            }

            MoveRange(new AthenaRange(0, 0, column, RowCount - 1, ColumnCount - 1 - count), 0, column + count); 

            AthenaCell cell;
            for (int r = 0; r < RowCount; r++) {
                cell = GetCellAt(r, column);
                for (int c = 0; c < count; c++) {
                    SetStyleAt(r, column + c, cell.Style);
                    SetFormatAt(r, column + c, cell.Format);
                }
            }
            
            FireAthenaSheetColumnInserted(column, count);
        }
        
        internal ReferenceProvider ParentReferenceProvider 
        { 
            get { return _parentReferenceProvider; }
        }

        public AthenaUndoControlProvider UndoManagerProvider 
        {
            get { return _undoManagerProvider; } 
        }
        
        internal AthenaNamedRangeProvider NamedRangeProvider 
        { 
            get { return _namedRangeProvider; }
        }
        
        internal AthenaPromptProvider PromptProvider 
        { 
            get { return _promptProvider; }
        }

        internal AthenaPresedentManagerProvider PresedentManagerProvider 
        {
            get { return _presedentManager; } 
        }
        
        /// <summary>
        /// Resolution order: a cell or range address that fits inside the grid, then a named range
        /// on this sheet, then a prompt code, then 'code.to' or 'code.from' for a prompt, and
        /// finally the parent provider. A -1 row or column from the parser marks a whole column or
        /// row, and both -1 means the whole sheet. A bare prompt code and the .from form pass true
        /// to AthenaReferencePrompt, the .to form false. The suffix test ignores case, and the
        /// prompt code is taken up to the first dot.
        /// </summary>
        public CalculationReference ResolveReference(string code, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender) 
        {
            AthenaRange range;

            // Addresses past the grid's edge are not resolved here and fall through to the name,
            // prompt and parent checks.
            if (AthenaRange.TryParse(code, out range) && range.Col1 < ColumnCount && range.Col2 < ColumnCount && range.Row1 < RowCount && range.Row2 < RowCount) {
                wasResolved = true;
                if (range.Row1 == -1 || range.Col1 == -1) {
                    //ENTIRE ROW OR COLUMN OR BOTH
                    if (range.Row1 == -1 && range.Col1 == -1)  {
                        return new AthenaReferenceRange(GetCellAt(0, 0), GetCellAt(RowCount - 1, ColumnCount - 1), range.Row1Locked, range.Col1Locked, range.Row2Locked, range.Col2Locked).SetFullRowColumnFlags(true, true);
                    } else if (range.Row1 == -1) {
                        return new AthenaReferenceRange(GetCellAt(0, range.Col1), GetCellAt(RowCount - 1, range.Col2), range.Row1Locked, range.Col1Locked, range.Row2Locked, range.Col2Locked).SetFullRowColumnFlags(true, false);
                    } else {
                        return new AthenaReferenceRange(GetCellAt(range.Row1, 0), GetCellAt(range.Row2, ColumnCount - 1), range.Row1Locked, range.Col1Locked, range.Row2Locked, range.Col2Locked).SetFullRowColumnFlags(false, true);                    
                    }
                } else {
                    if (range.isRange) {
                        return new AthenaReferenceRange(GetCellAt(range.Row1, range.Col1), GetCellAt(range.Row2, range.Col2), range.Row1Locked, range.Col1Locked, range.Row2Locked, range.Col2Locked);
                    } else {
                        return new AthenaReferenceCell(GetCellAt(range.Row1, range.Col1), range.Row1Locked, range.Col1Locked);
                    }
                }
            } else if (ContainsNamedRange(code)) {
                wasResolved = true;
                return new AthenaReferenceNamedRange(code, this);        
            } else if (ContainsPrompt(code)) {
                wasResolved = true;
                return new AthenaReferencePrompt(code, true, this);
            } else if (code.ToLower().EndsWith(".to") && ContainsPrompt(code.Substring(0, code.IndexOf('.')))) {
                wasResolved = true;
                return new AthenaReferencePrompt(code.Substring(0, code.IndexOf('.')), false, this);
            } else if (code.ToLower().EndsWith(".from") && ContainsPrompt(code.Substring(0, code.IndexOf('.')))) {
                wasResolved = true;
                return new AthenaReferencePrompt(code.Substring(0, code.IndexOf('.')), true, this);
            }                      
          
            return _parentReferenceProvider.ResolveReference(code, ref wasResolved, providers, sender);
        }

        /// <summary>
        /// The cell last recorded by SetSettingCell is passed as the calling cell; GetCellAt
        /// creates it if that position is empty.
        /// </summary>
        public Calculatable ResolveFunction(string functionName, string parameters, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
        {
            return AthenaFunctionFactory.ResolveFunction(functionName, parameters, ref wasResolved, providers, GetCellAt(_settingRow, _settingCol), sender);
        }

        /// <summary>
        /// Dates, booleans and strings are returned unchanged, and neither returnType nor
        /// wasHandled is set.
        /// </summary>
        public object ResolveDate(DateTime value, ref Identities returnType, ref bool wasHandled)
        {
            return value;
        }

        public object ResolveBool(bool value, ref Identities returnType, ref bool wasHandled)
        {
            return value;
        }

        public object ResolveString(string value, ref Identities returnType, ref bool wasHandled)
        {
            return value;
        }
    
        public static int GetColumnRangeWidth(AthenaWorksheet Sheet, int Col1)
        {
            return GetColumnRangeWidth(Sheet, Col1, Col1);
        }
    
        /// <summary>
        /// Sums the widths of columns Col1 to Col2 inclusive. An undefined column counts
        /// DefaultColumnWidth, and a defined hidden column counts 0. Example: columns 2 to 4 with
        /// column 3 hidden give the widths of columns 2 and 4 added together.
        /// </summary>
        public static int GetColumnRangeWidth(AthenaWorksheet Sheet, int Col1, int Col2)
        {
            int width = 0;
            for (int i = Col1; i <= Col2; i++) {
                if (!Sheet.IsColumnDefined(i)) {
                    width += AthenaRowColumnCollection.DefaultColumnWidth;
                } else {
                    if (Sheet.GetColumnAt(i).IsVisible) {
                        width += Sheet.GetColumnWidthAt(i);
                    }
                }
            }
            return width;
        }

        public static int GetRowRangeHeight(AthenaWorksheet Sheet, int Row1)
        {
            return GetRowRangeHeight(Sheet, Row1, Row1);
        }
    
        /// <summary>
        /// Row counterpart: undefined rows count DefaultRowHeight, and hidden defined rows count
        /// nothing.
        /// </summary>
        public static int GetRowRangeHeight(AthenaWorksheet Sheet, int Row1, int Row2)
        {
            int height = 0;
            for (int i = Row1; i <= Row2; i++) {
                if (!Sheet.IsRowDefined(i)) {
                    height += AthenaRowColumnCollection.DefaultRowHeight;
                } else {
                    if (Sheet.GetRowAt(i).IsVisible) {
                        height += Sheet.GetRowHeightAt(i);
                    }
                }
            }
            return height;
        }

        /// <summary>
        /// Left pixel edge of a cell: the widths of all columns before it, with each run of
        /// consecutive hidden columns counting as 1 pixel. Example: columns 0 and 1 defined and
        /// hidden, with column 2 at width 50, give 51 for a cell in column 3.
        /// </summary>
        public static int FindCellPixelPositionX(AthenaCell Cell)
        {
            int PixelPosition = 0;
            int serialInvisibleColumnCount = 0;
            for (int i = 0; i < Cell.Column; i ++) {
                if (!Cell.Sheet.IsColumnDefined(i)) {
                    PixelPosition += AthenaRowColumnCollection.DefaultColumnWidth;
                    serialInvisibleColumnCount = 0;
                } else {
                    if (Cell.Sheet.GetColumnAt(i).IsVisible) {
                        PixelPosition += Cell.Sheet.GetColumnWidthAt(i);
                        serialInvisibleColumnCount = 0;
                    } else {
                        serialInvisibleColumnCount++;
                        if (serialInvisibleColumnCount == 1) {
                            PixelPosition++;
                        }
                    }
                }
            }
            return PixelPosition;
        }
    
        /// <summary>
        /// Top pixel edge, computed the same way over the rows above the cell.
        /// </summary>
        public static int FindCellPixelPositionY(AthenaCell Cell)
        {
            int PixelPosition = 0;
            int serialInvisibleRowCount = 0;
            for (int i = 0; i < Cell.Row; i ++) {
                if (!Cell.Sheet.IsRowDefined(i)) {
                    PixelPosition += AthenaRowColumnCollection.DefaultRowHeight;
                    serialInvisibleRowCount = 0;
                } else { 
                    if (Cell.Sheet.GetRowAt(i).IsVisible) {
                        PixelPosition += Cell.Sheet.GetRowHeightAt(i);
                        serialInvisibleRowCount = 0;
                    } else {
                        serialInvisibleRowCount++;
                        if (serialInvisibleRowCount == 1) {
                            PixelPosition++;
                        }
                    }
                }
            }
            return PixelPosition;
        }

        /// <summary>
        /// Walks the columns, adding each GetColumnWidthAt with hidden columns included, until the
        /// pixel falls inside a column, and returns that column's index. Example: widths 50 and 50
        /// with pixel 70 give 1. A pixel beyond the last column gives 0.
        /// </summary>
        public static float FindCellXCoordinateByPixel(AthenaWorksheet Sheet, int PixelPosition)
        {
            float CellCoordinate = 0;
            int CurrentPixelPosition = 0;

            for (int i = 0; i < Sheet.ColumnCount; i ++) 
            {
                if (CurrentPixelPosition + Sheet.GetColumnWidthAt(i) > PixelPosition)
                {
                    CellCoordinate = i + ((PixelPosition - CurrentPixelPosition) / Sheet.GetColumnWidthAt(i));
                    break;
                } else {
                    CurrentPixelPosition += Sheet.GetColumnWidthAt(i);
                }
            }
            return CellCoordinate;
        }

        /// <summary>
        /// Row counterpart, using GetRowHeightAt for every row.
        /// </summary>
        public static float FindCellYCoordinateByPixel(AthenaWorksheet Sheet, int PixelPosition)
        {
            float CellCoordinate = 0;
            int CurrentPixelPosition = 0;

            for (int i = 0; i < Sheet.RowCount; i ++) 
            {
                if (CurrentPixelPosition + Sheet.GetRowHeightAt(i) > PixelPosition)
                {
                    CellCoordinate = i + ((PixelPosition - CurrentPixelPosition) / Sheet.GetRowHeightAt(i));
                    break;
                } else {
                    CurrentPixelPosition += Sheet.GetRowHeightAt(i);
                }
            }
            return CellCoordinate;
        }
    }
}
