/*
 * Holds a workbook's sheets, named ranges and prompts, resolves formula references across them,
 * and reads and writes the whole workbook as one binary stream. Sheets are stored in a dictionary
 * keyed by sheet ID, while a separate list of IDs gives display order. Index-based methods go
 * through that list and ID-based ones through the dictionary, so the two must be changed together.
 * The workbook passes itself as every provider to each sheet it builds, so sheets call back into
 * it for named ranges, prompts, undo, formatting, options and the SQS cache. Saving writes fields
 * in a fixed order that loading reads back in the same order after a version check, and ToCopy
 * clones by a round trip through that byte form.
 */
using Agora.Common.Calculon;
using Agora.Athena.Functions.SQS;
using System;
using System.IO;
using System.Collections.Generic;
using Agora.Common.ExcelNumberFormat;
using Agora.Athena.References;
using Agora.Athena.Formatting;
using Agora.Athena.UndoControl;
using Agora.Athena.Logging;
using Agora.Athena.Options;

namespace Agora.Athena.Datasources
{
    /// <summary>
    /// Implements every provider interface itself, which is why sheet construction passes this for
    /// each provider argument.
    /// </summary>
    public class AthenaWorkbook : ReferenceProvider, AthenaNamedRangeProvider, AthenaPromptProvider, AthenaUndoControlProvider, AthenaWorksheetProvider, AthenaSQSCacheProvider, AthenaVolatileManagerProvider, AthenaOptionsProvider, AthenaPresedentManagerProvider, AthenaFormatManagerProvider
    {
        /// <summary>
        /// Owns the sheets, keyed by SheetID, and gives ID lookups in constant time.
        /// </summary>
        private Dictionary<int,AthenaWorksheet> _sheets = new Dictionary<int,AthenaWorksheet>();
        /// <summary>
        /// Sheet IDs in display order. Recalculate and ToBinaryWriter both assume it holds exactly
        /// one entry per sheet in _sheets.
        /// </summary>
        private List<int> _displayOrder = new List<int>();
        /// <summary>
        /// Keyed with the default string comparer, so named-range names are case-sensitive, unlike
        /// prompt codes.
        /// </summary>
        private Dictionary<string,AthenaNamedRange[]> _namedRanges = new Dictionary<string,AthenaNamedRange[]>();
        private List<AthenaPrompt> _prompts = new List<AthenaPrompt>();
        /// <summary>
        /// Starts at 1, and NextSheetID increments before returning, so the first generated ID is
        /// 2.
        /// </summary>
        private int _sheetIDCounter = 1;
        private string _filename = "";
        private string _title = "Unnamed Workbook";
        private AthenaFormatManager _formatting;
        private AthenaUndoRedoManager _undoManager;
        private AthenaVolatileManager _volatileManager;
        /// <summary>
        /// Becomes true through SaveAs or when a loaded stream carries the flag, and decides
        /// whether the filename is written to and read from the stream.
        /// </summary>
        private bool _saved = false;
        private AthenaFunctionSQSCache _sqsCache;
        /// <summary>
        /// Both constructors reach SetSQSLogonDetails, so this is true once construction finishes.
        /// </summary>
        private bool _SQSCacheEnabled = false;
        private string _SQSUserName = "";
        private string _SQSPassword = "";
        private AthenaOptions _options = new AthenaOptions();

        /// <summary>
        /// Must equal the string ToBinaryWriter writes first, otherwise FromBinaryReader rejects
        /// the stream, including bytes this class just produced.
        /// </summary>
        private const string VersionLoad = "0.4.0";
        private const string VersionSave = "0.4.0";

        /// <summary>
        /// Builds an empty workbook with no sheets. The managers get a reference back to the
        /// workbook, and FromBinaryReader fills in everything else.
        /// </summary>
        public AthenaWorkbook(string SQSUsername, string SQSPassword)
        {
            _formatting = new AthenaFormatManager(this);
            _undoManager = new AthenaUndoRedoManager(this);
            _volatileManager = new AthenaVolatileManager(this);
            SetSQSLogonDetails(SQSUsername,SQSPassword);
        }

        /// <summary>
        /// Adds one default sheet, which is named "Sheet 1" and given ID 2 because of how the
        /// counter is read and then incremented.
        /// </summary>
        public AthenaWorkbook(int rows, int columns, string SQSUsername, string SQSPassword):this(SQSUsername, SQSPassword)
        {
            AddSheet(rows, columns);
        }

        /// <summary>
        /// Clones by serialising to bytes and reading them back, so the copy gets its own sheets
        /// and managers but the same credentials, title, filename and saved flag. The lock only
        /// keeps out other code that locks on this same workbook while the snapshot is taken.
        /// </summary>
        public AthenaWorkbook ToCopy()
        {
            lock(this)
            {
                return FromBytes(ToBytes(),this._SQSUserName, this._SQSPassword);
            }
        }

        /// <summary>
        /// Each call creates a fresh cache object, so anything held by the previous cache is no
        /// longer reachable through this workbook.
        /// </summary>
        public void SetSQSLogonDetails(string SQSUsername, string SQSPassword)
        {
            _sqsCache = new AthenaFunctionSQSCache(SQSUsername, SQSPassword);
            _SQSPassword = SQSPassword;
            _SQSUserName = SQSUsername;
            _SQSCacheEnabled = true;
        }

        /// <summary>
        /// Passes the call to every sheet in dictionary order, not display order.
        /// </summary>
        internal void ForceToMemory()
        {
            foreach(KeyValuePair<int,AthenaWorksheet> sheet in _sheets)
            {
                sheet.Value.ForceToMemory();
            }
        }
        #region EventHandlers
        /// <summary>
        /// Each Fire method checks for subscribers first, so raising an event with no handlers
        /// attached does nothing.
        /// </summary>
        public event AthenaCellRequestDisplayHandler AthenaCellRequestDisplay;
        public void FireAthenaCellRequestDisplay(AthenaCell cell)
        {
            if(AthenaCellRequestDisplay != null)
                AthenaCellRequestDisplay(cell);
        }
        public event AthenaNamedRangeRemovedHandler AthenaNamedRangeRemoved;
        internal void FireNamedRangeRemoved(string name)
        {
            if(AthenaNamedRangeRemoved != null)
                AthenaNamedRangeRemoved(name);
        }
        public event AthenaNamedRangeUpdatedHandler AthenaNamedRangeUpdated;
        internal void FireNamedRangeUpdated(string name)
        {
            if(AthenaNamedRangeUpdated != null)
                AthenaNamedRangeUpdated(name);
        }
        public event AthenaPromptRemovedHandler AthenaPromptRemoved;
        internal void FirePromptRemoved(AthenaPrompt prompt)
        {
            if (AthenaPromptRemoved != null)
                AthenaPromptRemoved(prompt);
        }
        public event AthenaWorksheetRemovedHandler AthenaWorksheetRemoved;
        internal void FireWorksheetRemoved(AthenaWorksheet sheet)
        {
            if (AthenaWorksheetRemoved != null)
                AthenaWorksheetRemoved(sheet);
        }
        public event AthenaPromptPresedentChangedHandler AthenaPromptPresedentChanged;
        public void FireAthenaPromptPresedentChanged(AthenaPrompt prompt)
        {
            if(AthenaPromptPresedentChanged != null)
                AthenaPromptPresedentChanged(prompt);
        }
        public event AthenaCellPresedentChangedHandler AthenaCellPresedentChanged;
        public void FireAthenaCellPresedentChanged(AthenaCell cell)
        {
            if(AthenaCellPresedentChanged != null)
                AthenaCellPresedentChanged(cell);
        }
        #endregion

        public AthenaVolatileManager VolatileManager
        {
            get { return _volatileManager; }
        }

        #region Properties
        public string Title
        {
            get { return _title; }
            set { _title = value; }
        }

        /// <summary>
        /// False until SaveAs runs or a loaded stream says the workbook was saved, and Save refuses
        /// to run while it is false.
        /// </summary>
        public bool Saved
        {
            get { return _saved; }
        }

        /// <summary>
        /// Empty until SaveAs sets it or a loaded stream that was saved supplies it.
        /// </summary>
        public string Filename
        {
            get { return _filename; }
        }
        
        public AthenaUndoRedoManager UndoManager
        {
            get
            {
                return _undoManager;
            }
        }

        public AthenaFormatManager FormatManager
        {
            get
            {
                return _formatting;
            }
        }
        #endregion

        /// <summary>
        /// Walks the sheets in display order. The loop bound comes from _sheets while the IDs come
        /// from _displayOrder, so the two counts must match.
        /// </summary>
        public void Recalculate()
        {
            for(int i=0;i<_sheets.Count;i++)
            {
                _sheets[_displayOrder[i]].Recalculate();
            }
        }

        #region Sheet Manipulation
        /// <summary>
        /// The default name uses the counter before NextSheetID increments it. A fresh workbook
        /// therefore gets "Sheet 1" with ID 2, and the next call gives "Sheet 2" with ID 3.
        /// </summary>
        public AthenaWorksheet AddSheet(int rows, int columns)
        {
            return AddSheet("Sheet " + _sheetIDCounter, rows, columns);
        }

        public AthenaWorksheet AddSheet(string name, int rows, int columns)
        {
            // The new ID comes from NextSheetID, so IDs created here never repeat an earlier
            // generated one.
            AthenaWorksheet sheet = new AthenaWorksheet(name, rows, columns, NextSheetID(), this, this, this, this, this, this, this, this, this, this);
            AddSheet(sheet);
            return sheet;
        }

        /// <summary>
        /// Pre-increments, so the value returned is always greater than any ID this counter
        /// produced before.
        /// </summary>
        public int NextSheetID()
        {
            _sheetIDCounter++;
            return _sheetIDCounter;
        }

        /// <summary>
        /// Dictionary.Add throws on a duplicate SheetID before the display list is touched, so a
        /// rejected sheet leaves both collections unchanged.
        /// </summary>
        public void AddSheet(AthenaWorksheet sheet)
        {
            _sheets.Add(sheet.SheetID, sheet);
            _displayOrder.Add(sheet.SheetID);
        }

        public AthenaWorksheet InsertSheet(int rows, int columns, int index)
        {
            // Same naming rule as AddSheet: the name takes the counter's value before the
            // increment that supplies the ID.
            return InsertSheet("Sheet " + _sheetIDCounter, rows, columns, index);
        }

        public AthenaWorksheet InsertSheet(string name, int rows, int columns, int index)
        {
            AthenaWorksheet sheet = new AthenaWorksheet(name, rows, columns, NextSheetID(), this, this, this, this, this, this, this, this, this, this);
            InsertSheet(sheet, index);
            return sheet;
        }

        /// <summary>
        /// The index is a position in display order and must be between 0 and the current sheet
        /// count inclusive.
        /// </summary>
        public void InsertSheet(AthenaWorksheet sheet, int index)
        {
            _sheets.Add(sheet.SheetID,sheet);
            _displayOrder.Insert(index,sheet.SheetID);
        }

        /// <summary>
        /// Turns a display position into an ID and then removes by ID.
        /// </summary>
        public void RemoveSheetAt(int index)
        {
            RemoveSheet(_displayOrder[index]);
        }

        /// <summary>
        /// An unknown ID makes the dictionary indexer throw KeyNotFoundException.
        /// </summary>
        public void RemoveSheet(int ID)
        {
            RemoveSheet(_sheets[ID]);
        }

        /// <summary>
        /// Removes the sheet from both collections before raising the event, so handlers see the
        /// workbook without it.
        /// </summary>
        public void RemoveSheet(AthenaWorksheet sheet)
        {
            _sheets.Remove(sheet.SheetID);
            _displayOrder.Remove(sheet.SheetID);
            FireWorksheetRemoved(sheet);
        }

        public int GetSheetDisplayIndex(AthenaWorksheet sheet)
        {
            return GetSheetDisplayIndex(sheet.SheetID);
        }

        /// <summary>
        /// Returns -1 when the ID is not in the display order.
        /// </summary>
        public int GetSheetDisplayIndex(int ID)
        {
            return _displayOrder.IndexOf(ID);
        }

        /// <summary>
        /// The index is a display position, not a sheet ID.
        /// </summary>
        public AthenaWorksheet GetSheetAt(int index)
        {
            return _sheets[_displayOrder[index]];
        }

        /// <summary>
        /// Linear search with case-sensitive, exact name matching. It returns the first match in
        /// dictionary enumeration order and throws when nothing matches.
        /// </summary>
        public AthenaWorksheet GetSheet(string name)
        {
            foreach(KeyValuePair<int,AthenaWorksheet> Pair in _sheets)
            {
                if(Pair.Value.Name == name)
                    return Pair.Value;
            }
            throw new Exception("Cannot Find Sheet '"+name+"'");
        }

        /// <summary>
        /// Only the parsed sheet name, start row and start column are used. A range's end cell and
        /// the fixed-row and fixed-column flags are discarded.
        /// </summary>
        public AthenaCell GetCell(string cell)
        {
            string sheetname;
            int row,col,col2,row2;
            bool fr,fc,f2r,f2c;
            if(ExcelFunctions.TryResolveCellReference(cell,out sheetname,out row,out col,out row2,out col2, out fr, out f2r, out fc, out f2c))
            {
                return GetSheet(sheetname).GetCellAt(row,col);
            }
            else
                throw new Exception("Invalid Cell Reference");
        }

        /// <summary>
        /// Scans the keys instead of indexing the dictionary, so a missing ID raises this message
        /// rather than KeyNotFoundException.
        /// </summary>
        public AthenaWorksheet GetSheet(int ID)
        {
            foreach(KeyValuePair<int,AthenaWorksheet> Pair in _sheets)
            {
                if(Pair.Key == ID)
                    return Pair.Value;
            }
            throw new Exception("Invalid Sheet ID");
        }

        public int SheetsCount
        {
            get{return _sheets.Count;}
        }

        public bool ContainsSheet(int ID)
        {
            return _sheets.ContainsKey(ID);
        }

        /// <summary>
        /// Case-sensitive, matching GetSheet(string).
        /// </summary>
        public bool ContainsSheet(string name)
        {
            foreach ( KeyValuePair<int, AthenaWorksheet> Pair in _sheets )
            {
                if ( Pair.Value.Name == name )
                    return true;
            }
            return false;
        }

        /// <summary>
        /// The index applies to the list after the ID is taken out. For example, the order [2,3,4]
        /// with MoveSheetTo(2,2) becomes [3,4] and then [3,4,2].
        /// </summary>
        public void MoveSheetTo(int ID, int index)
        {
            _displayOrder.Remove(ID);
            _displayOrder.Insert(index,ID);
        }

        #endregion

        #region Reference Provider
        
        /// <summary>
        /// A code with '!' is split at the first '!' and the rest goes to that sheet's resolver.
        /// For example, "'My Sheet'!A1" sends "A1" to the sheet named My Sheet. An unqualified code
        /// is tried as a named range first (case-sensitive), then as a prompt (case-insensitive),
        /// then as a prompt with a ".to" or ".from" suffix. The method returns null and leaves
        /// wasResolved unchanged when nothing matches.
        /// </summary>
        public CalculationReference ResolveReference(string code, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
        {
            if(code.IndexOf('!')!=-1)
            {
                string sheetName = code.Substring(0,code.IndexOf('!'));
                // Quotes are stripped only when the name both starts and ends with one.
                if(sheetName.StartsWith("'")&&sheetName.EndsWith("'"))
                    sheetName = sheetName.Substring(1,sheetName.Length-2);
                // GetSheet throws when the named sheet does not exist, so a bad sheet prefix ends
                // in an exception rather than a null result.
                AthenaWorksheet sheet = GetSheet(sheetName);
                return sheet.ResolveReference(code.Substring(code.IndexOf('!')+1),ref wasResolved, providers, sender);
            }
            else
            {
                if(ContainsNamedRange(code))
                {
                    wasResolved = true;
                    return new AthenaReferenceNamedRange(code, this);
                }
                if(ContainsPrompt(code))
                {
                    wasResolved = true;
                    // A bare prompt code gets the same true flag as the ".from" form.
                    return new AthenaReferencePrompt(code, true, this);
                }
                // The prompt code is cut at the first '.', so "Region.To" resolves to prompt
                // "Region" with the false flag.
                if(code.ToLower().EndsWith(".to") && ContainsPrompt(code.Substring(0,code.IndexOf('.'))))
                {
                    wasResolved = true;
                    return new AthenaReferencePrompt(code.Substring(0,code.IndexOf('.')), false, this);
                }
                if(code.ToLower().EndsWith(".from") && ContainsPrompt(code.Substring(0,code.IndexOf('.'))))
                {
                    wasResolved = true;
                    return new AthenaReferencePrompt(code.Substring(0,code.IndexOf('.')), true, this);
                }
            }
            return null;
        }

        /// <summary>
        /// Supplies no functions: it always returns null and never sets wasResolved.
        /// </summary>
        public Calculatable ResolveFunction(string functionName, string parameters, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
        {
            return null;
        }
        #endregion

        #region File Operations
        /// <summary>
        /// Works only after a SaveAs, or after loading a stream whose saved flag was set, because
        /// it reuses the stored filename.
        /// </summary>
        public void Save()
        {
            if(!_saved)
                throw new Exception("Not saved before. Use SaveAs");
            SaveAs(_filename);
        }

        public void SaveAs(string filename)
        {
            // The filename and flag are set before writing so that the stream records the workbook
            // as saved under this name.
            this._filename = filename;
            _saved = true;
            // File.OpenWrite does not truncate an existing file, so deleting it first stops
            // trailing bytes from a longer earlier save from surviving. File.Delete does not throw
            // when the file is absent.
            File.Delete(filename);
            BinaryWriter bw = new BinaryWriter(File.OpenWrite(filename));
            ToBinaryWriter(bw);
            bw.Close();
        }
                
        public static AthenaWorkbook FromFile(string filename, string SQSUserName, string SQSPassword)
        {
            // The using block disposes the reader and its file stream even when loading throws.
            using (BinaryReader br = new BinaryReader(File.OpenRead(filename)))
            {
                return FromBinaryReader(br, SQSUserName, SQSPassword);
            }
        }

        public static AthenaWorkbook FromBytes(byte[] data, string SQSUserName, string SQSPassword)
        {
            BinaryReader br = new BinaryReader(new MemoryStream(data));
            AthenaWorkbook wb = FromBinaryReader(br, SQSUserName, SQSPassword);
            br.Close();
            return wb;
        }

        /// <summary>
        /// The credentials come from the caller because the stream never contains them. A version
        /// mismatch throws before any workbook content is read.
        /// </summary>
        public static AthenaWorkbook FromBinaryReader(BinaryReader br, string SQSUserName, string SQSPassword)
        {
            AthenaWorkbook book = new AthenaWorkbook(SQSUserName, SQSPassword);
            string version = br.ReadString();
            if (version != VersionLoad)
            {
                throw new Exception("Invalid File Format. Please re-publish.");
            }
            else
            {
                book.PopulateFromBinaryReader(br);
            }
            return book;
        }

        /// <summary>
        /// Reads fields in exactly the order ToBinaryWriter writes them. Any change to one method's
        /// layout must be made in the other as well.
        /// </summary>
        private void PopulateFromBinaryReader(BinaryReader br)
        {
            _title = br.ReadString();
            _sheetIDCounter = br.ReadInt32();
            _saved = br.ReadBoolean();
            if(_saved)
                _filename = br.ReadString();
            // This one count serves both the display-order list and the sheet blocks, which is why
            // the writer stores the sheet count once.
            int count = br.ReadInt32();
            _displayOrder.Clear();
            for(int i=0;i<count;i++)
            {
                _displayOrder.Add(br.ReadInt32());
            }
            
            int ID,length;
            string name;
            for(int i=0;i<count;i++)
            {
                name = br.ReadString();
                ID = br.ReadInt32();
                length = br.ReadInt32();
                // Sheets go straight into _sheets rather than through AddSheet, because their
                // display order has already been read. Each sheet is built from its own
                // length-prefixed byte block.
                _sheets.Add(ID, new AthenaWorksheet(name, ID, this, this, this, this, this, this, this, this, this, this, br.ReadBytes(length)));
            }


            // Named ranges point at cells, so they can only be rebuilt after every sheet has been
            // loaded.
            int sheetID,row1,col1,row2,col2;
            bool fr,fc;
            count = br.ReadInt32();
            AthenaNamedRange[] namedRanges;
            _namedRanges.Clear();
            for(int i=0;i<count;i++)
            {
                name = br.ReadString();
                namedRanges = new AthenaNamedRange[br.ReadInt32()];
                for(int j=0;j<namedRanges.Length;j++)
                {
                    sheetID = br.ReadInt32();
                    row1 = br.ReadInt32();
                    col1 = br.ReadInt32();
                    row2 = br.ReadInt32();
                    col2 = br.ReadInt32();
                    fc = br.ReadBoolean();
                    fr = br.ReadBoolean();
                    // Only one sheet ID is stored per range, so both the start and end cells are
                    // looked up on that sheet.
                    namedRanges[j] = new AthenaNamedRange(GetSheet(sheetID).GetCellAt(row1,col1),GetSheet(sheetID).GetCellAt(row2,col2), fc, fr);
                }
                _namedRanges.Add(name,namedRanges);
            }
            namedRanges = null;

            count = br.ReadInt32();
            _prompts.Clear();
            for(int i=0;i<count;i++)
                _prompts.Add(new AthenaPrompt(this, this, br));
            // The formatting, undo, options and volatile managers each consume their own section,
            // in the same order ToBinaryWriter writes them.
            _formatting.FromBinaryReader(br);
            _undoManager.Load(br);
            _options.Load(br);
            _volatileManager.Load(br, this);
        }

        /// <summary>
        /// Closing the writer flushes it, and MemoryStream.ToArray still returns the contents after
        /// the stream is closed.
        /// </summary>
        public byte[] ToBytes()
        {
            MemoryStream ms = new MemoryStream();
            BinaryWriter bw = new BinaryWriter(ms);
            ToBinaryWriter(bw);
            bw.Close();
            return ms.ToArray();
        }

        /// <summary>
        /// Layout: version, title, ID counter, saved flag, the filename if saved, sheet count,
        /// display-order IDs, then per sheet its name, ID, byte length and bytes, then named
        /// ranges, prompts, formatting, undo, options and volatile state.
        /// </summary>
        public void ToBinaryWriter(BinaryWriter bw)
        {
            bw.Write(VersionSave);
            bw.Write(_title);
            bw.Write(_sheetIDCounter);
            bw.Write(_saved);
            if(_saved)
                bw.Write(_filename);

            // The loader uses this count to read the display-order entries, so it must equal
            // _displayOrder.Count.
            bw.Write(_sheets.Count);
            for(int i=0;i<_displayOrder.Count;i++)
            {
                bw.Write(_displayOrder[i]);
            }

            foreach(KeyValuePair<int,AthenaWorksheet> sheet in _sheets)
            {
                bw.Write(sheet.Value.Name);
                bw.Write(sheet.Value.SheetID);
                byte[] data = sheet.Value.ToByteArray();
                // The length prefix lets the loader take exactly this sheet's bytes with
                // ReadBytes.
                bw.Write(data.Length);
                bw.Write(data);
            }

            bw.Write(_namedRanges.Count);
            foreach(KeyValuePair<string,AthenaNamedRange[]> namedRange in _namedRanges)
            {
                bw.Write(namedRange.Key);
                bw.Write(namedRange.Value.Length);
                for(int i=0;i<namedRange.Value.Length;i++)
                {
                    // Only the start cell's sheet ID is written, and the loader places the end
                    // cell on that same sheet.
                    bw.Write(namedRange.Value[i].StartCell.Sheet.SheetID);
                    bw.Write(namedRange.Value[i].StartCell.Row);
                    bw.Write(namedRange.Value[i].StartCell.Column);
                    bw.Write(namedRange.Value[i].EndCell.Row);
                    bw.Write(namedRange.Value[i].EndCell.Column);
                    bw.Write(namedRange.Value[i].IsFullRowSelection);
                    bw.Write(namedRange.Value[i].IsFullColumnSelection);
                }
            }

            bw.Write(_prompts.Count);
            for(int i=0;i<_prompts.Count;i++)
                _prompts[i].ToBinaryWriter(bw);
            _formatting.ToBinaryWriter(bw);
            _undoManager.Save(bw);
            _options.Save(bw);
            _volatileManager.Save(bw);
        }

        /// <summary>
        /// Rebuilds the font, style and format tables from what the cells use, and remaps each
        /// cell's style and format index to the index returned by the new collection's Find. It
        /// visits every row and column position of each sheet in display order.
        /// </summary>
        public void CleanUpWorkbook()
        {
            //Format Managers
            AthenaStyles newStyles = new AthenaStyles();
            AthenaFonts newFonts = new AthenaFonts();
            AthenaFormats newFormats = new AthenaFormats();

            AthenaWorksheet sheet = null;
            AthenaStyle newStyle;
            for(int i=0; i<_sheets.Count; i++)
            {
                //Go through each sheet
                sheet = this.GetSheetAt(i);                
                for(int j=0; j<sheet.RowCount; j++)
                {
                    for(int k=0; k<sheet.ColumnCount; k++)
                    {
                        // The style's font index is switched to the new font table before the
                        // style is looked up, so the style stored in newStyles refers to positions
                        // in newFonts.
                        newStyle = _formatting.Styles[sheet.GetCellAt(j,k).Style];                                //Recopy the styles
                        newStyle.FontIndex = newFonts.Find(_formatting.Fonts[newStyle.FontIndex]);                //Recopy the fonts
                        sheet.GetCellAt(j, k).Style = newStyles.Find(newStyle);                                   //Recalculate style       
                        newFormats.Add(_formatting.Formats[sheet.GetCellAt(j, k).Format]);
                        // The format is looked up in the old table through the cell's current
                        // index, which is why the cell's Format is overwritten only as the last
                        // step.
                        sheet.GetCellAt(j, k).Format = newFormats.Find(_formatting.Formats[sheet.GetCellAt(j,k).Format]);   //Recalculate Format                        
                    }
                }
            }

            // The old tables are cleared only after the loop, because every remapping step reads
            // old indices.
            _formatting.Fonts.Clear();
            _formatting.Fonts = newFonts;

            _formatting.Styles.Clear();
            _formatting.Styles = newStyles;

            _formatting.Formats.Clear();
            _formatting.Formats = newFormats;
        }
        #endregion

        #region Named Ranges and Prompts

        public int NamedRangeCount
        {
            get{return _namedRanges.Count;}
        }

        /// <summary>
        /// Returns the dictionary's struct enumerator, which becomes invalid if named ranges are
        /// added or removed while it is in use.
        /// </summary>
        public Dictionary<string,AthenaNamedRange[]>.Enumerator GetNamedRanges()
        {
            return _namedRanges.GetEnumerator();
        }

        /// <summary>
        /// Throws KeyNotFoundException for an unknown name, because lookup is exact and
        /// case-sensitive.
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
        /// An empty array adds nothing. Every range is placed on the sheet of the first range.
        /// EnsureSize receives counts, not indices, so Row2 = 9 requires at least 10 rows.
        /// </summary>
        public void AddNamedRange(string name, AthenaRange[] namedRanges)
        {
            if(namedRanges.Length > 0)
            {
                AthenaNamedRange[] newRange = new AthenaNamedRange[namedRanges.Length];
                AthenaWorksheet sheet = GetSheet(namedRanges[0].SheetID);
                for(int i=0;i<newRange.Length;i++)
                {
                    sheet.EnsureSize(namedRanges[i].Row2 + 1, namedRanges[i].Col2 + 1);
                    newRange[i] = new AthenaNamedRange(sheet.GetCellAt(namedRanges[i].Row1, namedRanges[i].Col1), sheet.GetCellAt(namedRanges[i].Row2, namedRanges[i].Col2));
                }
                AddNamedRange(name, newRange);
            }
        }

        /// <summary>
        /// Logs the undo event before storing the range. Dictionary.Add throws if the name already
        /// exists, so replacing a range has to go through UpdateNamedRange.
        /// </summary>
        public void AddNamedRange(string name, AthenaNamedRange[] namedRange)
        {
            //Undo
            if(_undoManager.IsLoggingUndoEvents)
            {
                _undoManager.Add(new AthenaUndoRedoNamedRangeEvent(-1, AthenaUndoRedoNamedRangeEvent.EventTypes.Add, name,namedRange));
            }

            _namedRanges.Add(name,namedRange);
        }

        public void RemoveNamedRange(string name)
        {
            // The event is raised and the current ranges are captured for undo while the entry
            // still exists. GetNamedRange would throw once it is gone.
            FireNamedRangeRemoved(name);
            if(_undoManager.IsLoggingUndoEvents)
            {
                _undoManager.Add(new AthenaUndoRedoNamedRangeEvent(-1, AthenaUndoRedoNamedRangeEvent.EventTypes.Remove, name, GetNamedRange(name)));
            }
            _namedRanges.Remove(name);
        }
        
        public void UpdateNamedRange(string name, AthenaNamedRange[] namedRange)
        {
            //Undo
            if(_undoManager.IsLoggingUndoEvents)
            {
                // Records both the old and the new arrays so undo and redo can swap between them.
                _undoManager.Add(new AthenaUndoRedoNamedRangeEvent(-1, name, GetNamedRange(name), namedRange));
            }

            _namedRanges[name] = namedRange;
            FireNamedRangeUpdated(name);
        }
        
        /// <summary>
        /// Compares codes case-insensitively through ToLower and returns the first match, throwing
        /// if none is found.
        /// </summary>
        public AthenaPrompt GetPrompt(string code)
        {
            for(int i=0;i<_prompts.Count;i++)
            {
                if(_prompts[i].Code.ToLower() == code.ToLower())
                    return _prompts[i];
            }
            throw new Exception("Prompt Not Found");
        }

        public AthenaPrompt GetPromptAt(int index)
        {
            return _prompts[index];
        }

        /// <summary>
        /// Same case-insensitive matching as GetPrompt, but returns -1 instead of throwing.
        /// </summary>
        public int FindPrompt(string code)
        {
            for(int i=0;i<_prompts.Count;i++)
            {
                if(_prompts[i].Code.ToLower() == code.ToLower())
                    return i;
            }
            return -1;
        }

        public bool ContainsPrompt(string code)
        {
            return FindPrompt(code) != -1;
        }

        public int PromptCount
        {
            get{return _prompts.Count;}
        }

        /// <summary>
        /// Duplicate codes are not checked. Lookups by code only ever find the first of them.
        /// </summary>
        public void AddPrompt(AthenaPrompt prompt)
        {
            _prompts.Add(prompt);
        }

        /// <summary>
        /// The removal event is raised even when the prompt was not in the list.
        /// </summary>
        public void RemovePrompt(AthenaPrompt prompt)
        {
            _prompts.Remove(prompt);
            FirePromptRemoved(prompt);
        }

        public void RemovePromptAt(int index)
        {
            AthenaPrompt removedPrompt = _prompts[index];
            _prompts.RemoveAt(index);
            FirePromptRemoved(removedPrompt);
        }
        #endregion

        #region SQSCache
        /// <summary>
        /// Throws when the cache has not been enabled, rather than returning null.
        /// </summary>
        public AthenaFunctionSQSCache SQSCache
        {
            get
            {
                if(!_SQSCacheEnabled)
                    throw new Exception("SQS Cache Is Not Enabled.\r\nProvide Logon Details When Creating The Workbook");
                return _sqsCache;
            }
        }

        public bool IsSQSCacheEnabled
        {
            get{return _SQSCacheEnabled;}
        }

        public string SQSUserName
        {
            get { return _SQSUserName;}
        }

        public string SQSPassword
        {
            get { return _SQSPassword; }
        }
        #endregion

        public AthenaOptions AthenaOptions
        {
            get { return this._options; }
        }

        #region Conversion
        /// <summary>
        /// Each of these returns the value unchanged and leaves returnType and wasHandled
        /// untouched.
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
        #endregion

        #region Errors
        /// <summary>
        /// Clears the logger first, so it only ever holds the result of this scan. Only defined
        /// cells are checked. Every non-None error type is logged at Error level; the calculation
        /// engine has no warning kind.
        /// </summary>
        public void ScanForErrors(AthenaLogger logger)
        {
            logger.Clear();
            AthenaWorksheet sheet;
            LoggingLevels log;
            for( int i = 0; i < this.SheetsCount; i++ )
            {
                sheet = this.GetSheetAt(i);
                for( int j = 0; j < sheet.RowCount; j++ )
                {
                    for( int k = 0; k < sheet.ColumnCount; k++ )
                    {
                        // IsCellDefined is tested first, and short-circuiting means undefined
                        // positions are never fetched to read their error state.
                        if(sheet.IsCellDefined(j,k) && sheet.GetCellAt(j,k).ErrorType != ErrorType.None)
                        {
                            log = LoggingLevels.Error;
                            logger.Add(new AthenaCellErrorLog(sheet.GetCellAt(j,k).ErrorMessage,"Error With Formula '"+sheet.GetCellAt(j,k).Formula+"'",sheet.GetCellAt(j,k),log));
                        }
                    }
                }
            }
        }
        #endregion

        #region QS
        /// <summary>
        /// Counts distinct formula strings, meaning cell text that starts with "=", with exact
        /// case-sensitive matching. storedDataSize is the character total of the first occurrence
        /// of each formula and savedData the total of the repeats. For example, "=A1+1" in three
        /// cells gives count 1, stored 5 and saved 10. The incoming values of the ref parameters
        /// are ignored and overwritten.
        /// </summary>
        public void ScanForFormulas(ref int count, ref long storedDataSize, ref long savedData)
        {
            Dictionary<string, int> _formulaStore = new Dictionary<string, int>();
            AthenaWorksheet sheet;
            long storedData = 0, removedData = 0;
            string f = "";
            for ( int i = 0; i < SheetsCount; i++ )
            {
                sheet = GetSheetAt(i);
                for ( int j = 0; j < sheet.RowCount; j++)
                {
                    for ( int k = 0; k < sheet.ColumnCount; k++ )
                    {
                        if ( sheet.IsCellDefined(j, k) )
                        {
                            f = sheet.GetCellAt(j, k).Formula;
                            if ( f.StartsWith("=") )
                            {
                                if ( _formulaStore.ContainsKey(f) )
                                {
                                    _formulaStore[f]++;
                                    removedData += f.Length;
                                }
                                else
                                {
                                    storedData += f.Length;
                                    _formulaStore.Add(f, 1);
                                }
                            }
                        }
                    }
                }
            }
            count = _formulaStore.Count;
            storedDataSize = storedData;
            savedData = removedData;
        }
        #endregion
    }
}
