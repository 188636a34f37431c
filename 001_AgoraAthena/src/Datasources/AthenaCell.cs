using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;
using Agora.Common.Calculon;
using Agora.Common.ExcelNumberFormat;
using ExcelFunctions = Agora.Common.ExcelNumberFormat.ExcelFunctions;
using Agora.Athena.References;
using Agora.Athena.UndoControl;
using Agora.Athena.AutoFilterLookups;
using Agora.Athena.Functions.SQS;

namespace Agora.Athena.Datasources
{
    public delegate void AthenaCellCleanUpHandler(string newFormula);

    /// <summary>
    /// Represents a cell in a spreadsheet
    /// </summary>
    public sealed class AthenaCell : ReferenceProvider
    {
        #region Members

        public enum StoreOptions
        {
            IsBlank = 0,
            HasFormula = 1,
            HasStyle = 2,
            HasFormat = 4,
            HasQueris = 8,
            IsDrillable = 16,
            IsStoredDisplay = 32,
            IsStoredObject = 64,
            HasToolTip = 128,
            HasError = 256,
            HasPresedents = 512,
            HasReferences = 1024,
            HasBinaryData = 2048,
            RequiresClean = 4096,
            FormulaJustSet = 8192,
            HasDisplayReferenceError = 16384,
            HasDisplayNumberError = 32768,
            HasLinkURL = 65536,
            IsColorOverride = 131072
        }

        // fires AthenaCellCleanUp
        internal event AthenaCellCleanUpHandler AthenaCellCleanUp;
        internal void FireAthenaCellCleanUp(string newFormula)
        {
            if (AthenaCellCleanUp != null) 
                AthenaCellCleanUp( newFormula);
        }

        private string _formula;
        private int _style;
        private int _format;

        private string _storedDisplay;
        private bool _isStoredDisplay;
        private object _storedObject;
        private Identities _storedObjectType = Identities.Number;
        private bool _isStoredObject;

        private List<AthenaCell> _presedents;
        private List<AthenaReferenceHolder> _references;

        private string _errorMessage;
        private string _toolTip;

        private string _linkURL;
        private bool _hasLink;

        private ErrorType _errorType;
        private bool _hasDisplayReferenceError;
        private bool _hasDisplayNumberError;

        private bool _containsSQSQueries;
        private Dictionary<string, byte[]> _binaryStorage;
        private bool _requiredCleanEvent;
        private bool _isDrillable;
        private AthenaCell _drillerCell;

        private bool _formulaJustSet;

        private bool _isColorOverride;
        private Color _overrideColor;

        #endregion

        #region Constructor

        internal AthenaCell(int row, int column, AthenaWorksheet sheet)
        {
            _row = row;
            _column = column;
            _sheet = sheet;

            _formula = "";
            _style = 0;
            _format = 0;

            _storedDisplay = "";
            _isStoredDisplay = true;
            _storedObject = 0.0;
            _isStoredObject = true;
            _storedObjectType = Identities.Number;

            _presedents = new List<AthenaCell>();
            _references = new List<AthenaReferenceHolder>();

            _errorMessage = "";
            _toolTip = "";

            _hasLink = false;
            _linkURL = "";

            _errorType = ErrorType.None;

            _containsSQSQueries = false;

            _binaryStorage = new Dictionary<string,byte[]>();
            _requiredCleanEvent = false;
            _isDrillable = false;
            _drillerCell = null;

            _settingCell = false;
            _precachingSQS = false;
            _gettingValue = false;

            calc = null;
            _hitCount = 0;
            _isDirty = false; 
            
            _XLBImportBuffer = "";
        }

        internal AthenaCell(int row, int column, AthenaWorksheet sheet, BinaryReader br)
            : this(row, column, sheet)
        {
            this.FromBinaryReader(br);
        }

        #endregion
        #region Members 2.0

        #region Hyperlinks

        /// <summary>
        /// Checks to see if the cell is a hyperlink
        /// </summary>
        public bool HasLink
        {
            get
            {
                return _hasLink;
            }
        }

        /// <summary>
        /// Returns the URL for the cell
        /// </summary>
        public string LinkURL
        {
            get
            {
                return _linkURL;
            }
        }

        #endregion

        #region SQS AFL

        /// <summary>
        /// Returns the AFL result
        /// </summary>
        /// <returns></returns>
        public AthenaAFLResult GetAFLResult()
        {
            // A driver cell has precedents but no references of its own; anything else is
            // rejected.
            if (_presedents.Count == 0) throw new Exception("Not a driver cell");
            if (_references.Count > 0) throw new Exception("Not a driver cell");

            AthenaCell sourceCell = null;
            // The first precedent with SQS queries is used as the AFL source; later ones are
            // ignored.
            for (int i = 0; i < _presedents.Count; i++)
            {
                if (_presedents[i].ContainsSQSQueries)
                {
                    sourceCell = _presedents[i];
                    break;
                }
            }

            if (sourceCell == null) throw new Exception("No SQS Querys Found");

            return AthenaAFLFactory.CreateAFL(sourceCell, this);
        }

        #endregion

        #region Setting cell structures

        /// <summary>
        /// Sets the URL for the hyperlink
        /// </summary>
        /// <param name="url">the URL to set it to</param>
        internal void SetLinkURL(string url)
        {
            if (_sheet.UndoManagerProvider.UndoManager.IsLoggingUndoEvents)
            {
                _sheet.UndoManagerProvider.UndoManager.Add(
                    new AthenaUndoRedoHyperlinkEvent(_sheet.SheetID, _row, _column, _linkURL, url));
            }

            // An empty URL clears the link flag but still logs an undo step and marks the cell
            // dirty.
            _hasLink = (url != "");
            _linkURL = url;

            _sheet.FireAthenaCellDirty(this._row, this._column);
        }

        /// <summary>
        /// Removes the current URL for the cell
        /// </summary>
        internal void RemoveLinkURL()
        {
            // Unlike SetLinkURL, no undo step is recorded here.
            _hasLink = false;
            _linkURL = "";

            _sheet.FireAthenaCellDirty(this._row, this._column);
        }

        #endregion



        /// <summary>
        /// Returns if the cell contains a predefined value
        /// </summary>
        public bool IsStoredDisplay
        {
            get
            {
                return _isStoredDisplay;
            }
        }

        /// <summary>
        /// Returns if the cell contains a stored value
        /// </summary>
        public bool IsStoredObject
        {
            get
            {
                return _isStoredObject;
            }
        }

        /// <summary>
        /// Returns the stored display string
        /// </summary>
        public string StoredDisplay
        {
            get
            {
                return _storedDisplay;
            }
        }

        /// <summary>
        /// Gets the stored object that the cell contains
        /// </summary>
        public object StoredObject
        {
            get
            {
                return _storedObject;
            }
        }

        /// <summary>
        /// Sets a predefined value for the cell, this value is useful for setting currency,
        /// percentage, and more generic display values.
        /// </summary>
        /// <param name="value">The predefined value</param>
        internal void SetStoredObject(object value, Identities objectType)
        {
            this._isStoredDisplay = false;
            this._storedDisplay = "";
            this._storedObject = value;
            this._storedObjectType = objectType;
            // A null value leaves the cell without a stored object, so the next read re-evaluates
            // the formula.
            this._isStoredObject = this._storedObject != null;

            this._sheet.FireAthenaCellDirty(this._row, this._column);
        }

        /// <summary>
        /// Checks to see if the cell has a actual formula associated with it
        /// </summary>
        public bool IsFormulaCell
        {
            get
            {
                return _formula.StartsWith("=");
            }
        }

        /// <summary>
        /// Checks to see if the cell has any formula associated with it
        /// </summary>
        public bool IsBlankFormula
        {
            get
            {
                return _formula.Length == 0;
            }
        }

        /// <summary>
        /// Returns the format of the first cell this cell references
        /// </summary>
        /// <returns>This function is useful for copying and pasting formula</returns>
        internal int FindReferenceCellFormat()
        {
            for (int i = 0; i < _references.Count; i++)
            {
                switch (_references[i].ReferenceType)
                {
                    case AthenaReferenceTypes.Cell:
                        return (_references[i] as AthenaReferenceCell).Cell.Format;
                    case AthenaReferenceTypes.NamedRange:
                        return (_references[i] as AthenaReferenceNamedRange).GetFirstCell().Format;
                    case AthenaReferenceTypes.Range:
                        return (_references[i] as AthenaReferenceRange).StartCell.Format;
                }
            }

            return 0;
        }

        /// <summary>
        /// Checks to see if the cell is a default cell -- meaning we don't need to store certain information.
        /// </summary>
        internal bool IsDefault()
        {
            // A cell is default only when it has no formula, value, binary data, format,
            // precedents, style or tooltip.
            if (_formula.Length > 0) return false;
            if (_isStoredObject) return false;

            if (_binaryStorage.Count > 0) return false;
            // Returns false when there is no error, so a cell reports default only while it holds
            // an error.
            if (_errorType == ErrorType.None) return false;

            if (_format > 0) return false;
            if (_presedents.Count > 0) return false;
            if (_style > 0) return false;
            if (_toolTip.Length > 0) return false;

            return true;
        }

        /// <summary>
        /// Returns the drillers cell if the cell is drillable
        /// </summary>
        public AthenaCell DrillerCell
        {
            get
            {
                return _drillerCell;
            }
        }

        public string XLBImportBuffer
        {
            get { return _XLBImportBuffer; }
            set { _XLBImportBuffer = value; }
        }
        #endregion

        #region Binary Data Storage 

        /// <summary>
        /// Checks to see if the cell contains certain binary data
        /// </summary>
        /// <param name="key">the key to look for</param>
        public bool ContainsBinaryData(string key)
        {
            return _binaryStorage.ContainsKey(key);
        }

        /// <summary>
        /// Stores the provided object in the cell
        /// </summary>
        /// <param name="data">the structure to store</param>
        public void Store(AthenaBinaryStorageObject data)
        {
            // Storing with an existing key replaces the earlier bytes.
            _binaryStorage[data.Key] = data.ToBytes();
        }

        /// <summary>
        /// Gets the structure identified from the specified key
        /// </summary>
        /// <param name="data">the key to retreive</param>
        public bool Retreive(AthenaBinaryStorageObject data)
        {
            if (_binaryStorage.ContainsKey(data.Key))
            {
                data.FromBytes(_binaryStorage[data.Key]);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Remove the specified structure from being stored
        /// </summary>
        /// <param name="data">the structure to remove</param>
        public void Remove(AthenaBinaryStorageObject data)
        {
            _binaryStorage.Remove(data.Key);
        }

        /// <summary>
        /// Remove the specified key from being stored
        /// </summary>
        /// <param name="dataKey">the key to remove</param>
        public void Remove(string dataKey)
        {
            _binaryStorage.Remove(dataKey);
        }

        /// <summary>
        /// Clears all the binary data currently stored
        /// </summary>
        internal void ClearBinaryData()
        {
            _binaryStorage.Clear();
        }

        /// <summary>
        /// Gets the size of the stored binary structures
        /// </summary>
        public int BinaryStorageSize
        {
            get
            {
                return _binaryStorage.Count;
            }
        }

      

        /// <summary>
        /// Checks to see if the cell requires a cleanup event
        /// </summary>
        public bool RequiresCleanEvent
        {
            get
            {
                return _requiredCleanEvent;
            }

            internal set
            {
                _requiredCleanEvent = value;
            }
        }

      

        #endregion

        #region Importing / Exporting

        /// <summary>
        /// Reads the cell from a binary file
        /// </summary>
        internal void FromBinaryReader(BinaryReader br)
        {
            try
            {
                // The leading Int32 is a bit set of StoreOptions; each later field is present only
                // when its flag is set, and fields must be read in exactly the order
                // ToBinaryWriter writes them.
                StoreOptions so = (StoreOptions)br.ReadInt32();

                _formulaJustSet = (so & StoreOptions.FormulaJustSet) != 0;
                _hasDisplayReferenceError = (so & StoreOptions.HasDisplayReferenceError) != 0;
                _hasDisplayNumberError = (so & StoreOptions.HasDisplayNumberError) != 0;

                _hasLink = (so & StoreOptions.HasLinkURL) != 0;

                if (_hasLink) 
                    _linkURL = br.ReadString();

                // has formula?
                if ((so & StoreOptions.HasFormula) != 0) _formula = br.ReadString();

                // has style?
                if ((so & StoreOptions.HasStyle) != 0) _style = br.ReadInt16();

                // has format?
                if ((so & StoreOptions.HasFormat) != 0) _format = br.ReadInt16();

                // has SQS Queries?
                _containsSQSQueries = (so & StoreOptions.HasQueris) != 0;

                // is drillable?
                _isDrillable = (so & StoreOptions.IsDrillable) != 0;

                int sheetIndex;
                int cellRow;
                int cellCol;

                if (_isDrillable)
                {
                    sheetIndex = br.ReadInt32();
                    cellRow = br.ReadInt32();
                    cellCol = br.ReadInt32();
                    // The driller cell is looked up on the target sheet now, so that sheet must
                    // already exist when this cell is read.
                    _drillerCell = _sheet.WorksheetProvider.GetSheet(sheetIndex).GetCellAt(cellRow, cellCol);
                }

                // is stored display?
                _isStoredDisplay = (so & StoreOptions.IsStoredDisplay) != 0;

                // has string?
                if (_isStoredDisplay) _storedDisplay = br.ReadString();

                _isColorOverride = (so & StoreOptions.IsColorOverride) != 0;

                if (_isColorOverride)
                {
                    _overrideColor = Color.FromArgb(br.ReadInt32());
                }

                _isStoredObject = (so & StoreOptions.IsStoredObject) != 0;

                if (_isStoredObject)
                {
                    _storedObjectType = (Identities)br.ReadInt16();
                    switch (_storedObjectType)
                    {
                        case Identities.Boolean:
                            _storedObject = br.ReadBoolean();
                            break;
                        case Identities.Date:
                            _storedObject = new DateTime(br.ReadInt64());
                            break;
                        case Identities.String:
                            _storedObject = br.ReadString();
                            break;
                        case Identities.Unknown:
                            _storedObject = null;
                            break;
                        default:
                            _storedObject = br.ReadDouble();
                            break;
                    }
                }

                // has tooltip?
                if ((so & StoreOptions.HasToolTip) != 0) _toolTip = br.ReadString();

                // has error?
                if ((so & StoreOptions.HasError) != 0)
                {
                    _errorMessage = br.ReadString();
                    _errorType = (ErrorType)br.ReadInt16();
                }
                else { _errorType = ErrorType.None; }

                // has presedents?
                if ((so & StoreOptions.HasPresedents) != 0)
                {
                    int count = br.ReadInt32();
                    // Existing precedents are replaced only when the flag is present; otherwise
                    // the current list is kept.
                    _presedents.Clear();

                    for (int t = 0; t < count; t++)
                    {
                        sheetIndex = br.ReadInt32();
                        cellRow = br.ReadInt32();
                        cellCol = br.ReadInt32();
                        _presedents.Add(_sheet.WorksheetProvider.GetSheet(sheetIndex).GetCellAt(cellRow, cellCol));    
                    }
                }

                // has references?
                _references.Clear();
                if ((so & StoreOptions.HasReferences) != 0)
                {
                    int count = br.ReadInt32();

                    for (int t = 0; t < count; t++)
                    {
                        AthenaReferenceTypes refType = (AthenaReferenceTypes)br.ReadInt16();

                        switch (refType)
                        {
                            case AthenaReferenceTypes.Cell:
                                _references.Add(new AthenaReferenceCell(br, this));
                                break;
                            case AthenaReferenceTypes.NamedRange:
                                _references.Add(new AthenaReferenceNamedRange(br, this, _sheet.NamedRangeProvider));
                                break;
                            case AthenaReferenceTypes.Prompt:
                                _references.Add(new AthenaReferencePrompt(br, this, _sheet.PromptProvider));
                                break;
                            case AthenaReferenceTypes.Range:
                                _references.Add(new AthenaReferenceRange(br, this));
                                break;
                        }
                    }
                }

                // has binary data?
                _binaryStorage.Clear();

                if ((so & StoreOptions.HasBinaryData) != 0)
                {
                    int count = br.ReadInt32();
                    string key;
                    int length;

                    for (int t = 0; t < count; t++)
                    {
                        key = br.ReadString();
                        length = br.ReadInt32();
                        _binaryStorage.Add(key, br.ReadBytes(length));
                    }
                }

                // check to see if we need to do a cleanup
                _requiredCleanEvent = (so & StoreOptions.RequiresClean) != 0;
            }
            catch (Exception ex)
            {
                // Rethrowing this way resets the stack trace to this method.
                throw ex;
            }
        }

        /// <summary>
        /// Exports the cell to binary format
        /// </summary>
        /// <returns>byte array</returns>
        internal byte[] ToBytes()
        {
            MemoryStream ms = new MemoryStream();

            this.ToBinaryWriter(new BinaryWriter(ms));

            return ms.ToArray();
        }

        /// <summary>
        /// Exports the cell to binary format
        /// </summary>
        /// <param name="bw">the binary writer object</param>
        internal void ToBinaryWriter(BinaryWriter bw)
        {
            StoreOptions so = StoreOptions.IsBlank;

            if (_formulaJustSet) so |= StoreOptions.FormulaJustSet;
            if (_hasDisplayReferenceError) so |= StoreOptions.HasDisplayReferenceError;
            if (_hasDisplayNumberError) so |= StoreOptions.HasDisplayNumberError;

            // Remember where the flag word goes so it can be back-patched once all optional fields
            // are written and the final flag set is known.
            long p = bw.BaseStream.Position;

            // Placeholder for the StoreOptions word; it is overwritten at the end of this method,
            // so nothing may be written before this line.
            bw.Write(0);

            if (_hasLink)
            {
                so |= StoreOptions.HasLinkURL;
                bw.Write(_linkURL);
            }

            // has formula?
            if (_formula.Length > 0)
            {
                so |= StoreOptions.HasFormula;
                bw.Write(_formula);
            }

            // has style?
            if (_style > 0)
            {
                so |= StoreOptions.HasStyle;
                bw.Write((short)_style);
            }

            // has format?
            if (_format > 0)
            {
                so |= StoreOptions.HasFormat;
                bw.Write((short)_format);
            }

            // has SQS Queries
            if (_containsSQSQueries)
            {
                so |= StoreOptions.HasQueris;
            }
            // is drillable?
            if (_isDrillable && _drillerCell != null)
            {
                so |= StoreOptions.IsDrillable;
                bw.Write(_drillerCell.Sheet.SheetID);
                bw.Write(_drillerCell.Row);
                bw.Write(_drillerCell.Column);
            }

            // is stored display?
            if (_isStoredDisplay)
            {
                so |= StoreOptions.IsStoredDisplay;
                bw.Write(_storedDisplay);
            }

            if (_isColorOverride)
            {
                so |= StoreOptions.IsColorOverride;
                bw.Write(_overrideColor.ToArgb());
            }

            // Cells in a reference or number display error are saved without a stored value; the
            // getters used below would throw AthenaDisplayReferenceException for these states.
            if (_errorType == ErrorType.Reference || _hasDisplayReferenceError || _hasDisplayNumberError)
            {
                // This changes the live cell as well as the saved form: after saving, the cell no
                // longer reports a stored object and will re-evaluate on next read.
                _isStoredObject = false;
            }

            if (_isStoredObject)
            {
                so |= StoreOptions.IsStoredObject;

                bw.Write((short)_storedObjectType);

                switch (_storedObjectType)
                {
                    case Identities.Boolean:
                        // Values are written through the typed getters rather than raw; these call
                        // EnsureValueLoaded, so saving can trigger evaluation.
                        bw.Write(this.GetBoolean());
                        break;
                    case Identities.Date:
                        bw.Write(this.GetDate().Ticks);
                        break;
                    case Identities.String:
                        bw.Write(this.GetString());
                        break;
                    case Identities.Unknown:
                        break;
                    default:
                        bw.Write(this.GetNumber());
                        break;
                }
            }

            // has tooltip?
            if (_toolTip.Length > 0) 
            {
                so |= StoreOptions.HasToolTip;
                bw.Write(_toolTip);
            }

            // has error?
            if (_errorType != ErrorType.None)
            {
                so |= StoreOptions.HasError;
                bw.Write(this._errorMessage);
                bw.Write((short)_errorType);
            }

            // has presedents?
            if (_presedents.Count > 0)
            {
                so |= StoreOptions.HasPresedents;
                bw.Write(_presedents.Count);
                for (int t = 0; t < _presedents.Count; t++)
                {
                    bw.Write(_presedents[t].Sheet.SheetID);
                    bw.Write(_presedents[t].Row);
                    bw.Write(_presedents[t].Column);
                }
            }

            if (_references.Count > 0)
            {
                so |= StoreOptions.HasReferences;

                bw.Write(_references.Count);
                for (int t = 0; t < _references.Count; t++)
                {
                    bw.Write((short)_references[t].ReferenceType);
                    _references[t].ToBinaryWriter(bw);
                }

            }

            // has binary data?
            if (_binaryStorage.Count > 0)
            {
                so |= StoreOptions.HasBinaryData;

                bw.Write(_binaryStorage.Count);
                Dictionary<string, byte[]>.Enumerator ie = _binaryStorage.GetEnumerator();
                byte[] temp;

                while (ie.MoveNext())
                {
                    temp = ie.Current.Value;

                    bw.Write(ie.Current.Key);
                    bw.Write(temp.Length);
                    bw.Write(temp);
                }
            }

            // check to see if we need to do a cleanup
            if (_requiredCleanEvent) so |= StoreOptions.RequiresClean;

            // Seek back, write the real flags over the placeholder, then restore the position so
            // the caller's next write lands after this cell's data.
            long endPosition = bw.BaseStream.Position;

            bw.BaseStream.Position = p;
            bw.Write((int)so);
            bw.BaseStream.Position = endPosition;
        }

        #endregion

        #region Manipulation

        /// <summary>
        /// Gets the error type
        /// </summary>
        public ErrorType ErrorType
        {
            get
            {
                EnsureValueLoaded();
                return _errorType;
            }
        }

        /// <summary>
        /// Sets a error message for the cell and gives it a error type
        /// </summary>
        /// <param name="message"></param>
        internal void SetErrorMessage(string message)
        {
            _errorType = ErrorType.Value;
            _errorMessage = message;
        }

        /// <summary>
        /// Clears the current error message if any
        /// </summary>
        internal void ClearErrorMessage()
        {
            _errorType = ErrorType.None;
            _errorMessage = "";
        }

        /// <summary>
        /// Gets or sets the tool tip
        /// </summary>
        public string ToolTip
        {
            get
            {
                return _toolTip;
            }
            set
            {
                _toolTip = value;
            }
        }

        /// <summary>
        /// Gets the current error message if any
        /// </summary>
        public string ErrorMessage
        {
            get
            {
                return _errorMessage.Replace("\0", "Char(0)");
            }
        }

        #endregion

        #region Precident manipulation

        /// <summary>
        /// Returns a list of cells that depends on this cels data
        /// </summary>
        public List<AthenaCell> Presedents
        {
            get
            {
                return _presedents;
            }
        }

        /// <summary>
        /// Returns the number of precendents this cell has
        /// </summary>
        public int PresedentCount
        {
            get
            {
                return _presedents.Count;
            }
        }

        /// <summary>
        /// Gets the precendent cell at the specified index
        /// </summary>
        /// <param name="index">index of precendent to get</param>
        /// <returns></returns>
        public AthenaCell GetPresedentAt(int index)
        {
            return _presedents[index];
        }

        public void PresedentAdd(AthenaCell cell)
        {
            _presedents.Add(cell);
            _sheet.PresedentManagerProvider.FireAthenaCellPresedentChanged(this);
        }

        public void PresedentRemove(AthenaCell cell)
        {
            _presedents.Remove(cell);
            _sheet.PresedentManagerProvider.FireAthenaCellPresedentChanged(this);
        }

        /// <summary>
        /// Returns a list of cells that this cell depends on
        /// </summary>
        public List<AthenaReferenceHolder> Dependants
        {
            get
            {
                return _references;
            }
        }

        /// <summary>
        /// Adds a cell to the presedents list
        /// </summary>
        /// <param name="cell">the cell to add</param>
        internal void AddAsPresedent(AthenaCell cell)
        {
            if (cell == this) return;

            if (_presedents.Contains(cell)) return;

            this.PresedentAdd(cell);
        }

        /// <summary>
        /// Removes the specified cell from the presedents list
        /// </summary>
        /// <param name="cell">the cell to remove</param>
        internal void RemoveAsPresedent(AthenaCell cell)
        {
            this.PresedentRemove(cell);
        }

        #endregion

        #region SQS

        /// <summary>
        /// Contains SQS queries
        /// </summary>
        public bool ContainsSQSQueries
        {
            get
            {
                return _containsSQSQueries;
            }

            internal set
            {
                _containsSQSQueries = value;
            }
        }

        #endregion



        #region Cell Management

        /// <summary>
        /// Cleans up the cell when we want to re-use it for a different forumla
        /// </summary>
        private void CleanUpCell(string newFormula)
        {
            if (_requiredCleanEvent)
            {
                // Cells needing a clean event have their calculation rebuilt from the old formula
                // only to recollect references; parse errors are ignored.
                if (calc == null && _formula.StartsWith("="))
                {
                    try
                    {
                        if (list == null)
                        {
                         
                            list = new ReferenceProviderList(this);
                            list.UseExcelStyleNegPowers = _sheet.OptionsProvider.AthenaOptions.UseExcelStyleNegPowers;
                        }
                        calc = Factory.ResolveCalculation(Formula, list);
                    }
                    catch (Exception)
                    {
                        //if the forumula is not understood this will result in errors
                        //we don't care, we just want the references
                    }
                }

                // Handlers receive the new formula while this cell still holds the old one.
                FireAthenaCellCleanUp(newFormula);
            }

            // All cached value, error and drill state is reset, so the cell behaves as freshly
            // created apart from formula, style and format.
            _hasDisplayReferenceError = false;
            _hasDisplayNumberError = false;
            _requiredCleanEvent = false;
            _hitCount = 0;
            _containsSQSQueries = false;
            _isDrillable = false;
            _drillerCell = null;

            _errorType = ErrorType.None;
            _errorMessage = "";
            _storedDisplay = "";
            _storedObject = 0.0;
            _storedObjectType = Identities.Number;
            _isStoredDisplay = false;
            _isStoredObject = false;

            this.RemoveFromReferences();

            this.CleanUpCommonBinaryStorage();

            calc = null;
        }

        /// <summary>
        /// Clears the common storage items that may be populated by a user via xlsb or something
        /// </summary>
        public void CleanUpCommonBinaryStorage()
        {
            Remove("CellHTML");

            Remove("CellStyleStr");

            Remove("CellDivStyleStr");
            Remove("CellDivStyleStr2");
            Remove("CellSpanStyleStr");

            Remove("CellJSONDataHolder");
        }

        /// <summary>
        /// Checks to see if a cell contains a number
        /// </summary>
        public bool IsNumber
        {
            get
            {
                return _storedObjectType == Identities.Number && _formula.Length > 0;
            }
        }

        /// <summary>
        /// Sets the formula for this cell
        /// </summary>
        /// <param name="formula"></param>
        internal void SetFormula(string formula)
        {
            SetFormula(formula, null);
        }
        internal void SetFormula(object value)
        {
            SetFormula(value.ToString(), value);
        }

        internal void SetFormula(string formula, object value)
        {
            if (_sheet.UndoManagerProvider.UndoManager.IsLoggingUndoEvents)
            {
                Identities valueType = Identities.Unknown;

                _sheet.UndoManagerProvider.UndoManager.Add(
                    new AthenaUndoRedoChangeEvent(_sheet.SheetID, _row, _column, this.Formula, _storedObject,
                    formula, ToObject(value, ref valueType)));
            }

            // Clean-up must run before the new formula is stored, because it needs the old formula
            // to rebuild references and then detaches them.
            CleanUpCell(formula);

            // Uses the incoming formula's length because _formula still holds the old text at this
            // point.
            _sheet.UpdatePreview(_row, _column, _style, formula.Length > 0);

            _formulaJustSet = true;
            _isDirty = true;
            _settingCell = true;
            _formula = formula;
            try
            {

                // An empty formula resets the cell to an empty stored value; the finally block
                // still fires dirty notifications.
                if (formula.Length == 0)
                {
                    _isDirty = false;
                    _formula = "";
                    _storedDisplay = "";
                    _storedObject = 0.0;
                    _storedObjectType = Identities.Number;
                    _isStoredDisplay = true;
                    _isStoredObject = true;
                    return;
                }

                // can use the value parameter
                if (value != null)
                {
                    _isDirty = false;
                    _isStoredObject = true;
                    _storedObject = ToObject(value, ref _storedObjectType);
                }

                // Non-formula text with no explicit value is parsed into a number, date, bool or
                // string; a formula starting with "=" is parsed as a calculation even if a value
                // was given.
                if (formula[0] != '=' && !_isStoredObject)
                {
                    _storedObject = ToObject(_formula, out _storedObjectType);
                    _isStoredObject = true;
                    _isDirty = false;
                }
                else if (formula[0] == '=')
                {
                    try
                    {
                        // Function numbering restarts for each parse so SQS link functions get the
                        // same index every time the formula is resolved.
                        _resolvedFunctionIndex = 0;

                        if (list == null)
                        {
                            list = new ReferenceProviderList(this);
                            list.UseExcelStyleNegPowers = _sheet.OptionsProvider.AthenaOptions.UseExcelStyleNegPowers;
                        }
                        calc = Factory.ResolveCalculation(_formula, list);

                        if (calc.IsVolatile)
                        {
                            _sheet.VolatileManagerProvider.VolatileManager.Add(this);
                        }

                        // References collected during parsing register this cell with their
                        // targets; SetIndexMode(i) makes each one display as its placeholder while
                        // calc.Display builds the stored formula text.
                        for (int i = 0; i < _references.Count; i++)
                        {
                            _references[i].AddReferences(this);
                            _references[i].SetIndexMode(i);
                        }

                        _formula = "=" + calc.Display();
                        if (!_isStoredObject)
                        {
                            _storedObjectType = calc.ReturnType;
                        }
                        // Switch references back to normal display once the placeholder form of
                        // the formula is stored.
                        for (int i = 0; i < _references.Count; i++)
                        {
                            _references[i].SetIndexMode(-1);
                        }

                        if (list.ExceptionCount > 0)
                        {
                            StringBuilder sb = new StringBuilder();
                            for (int i = 0; i < list.ExceptionCount; i++)
                            {
                                sb.AppendLine(list.GetExceptionAt(i).Message);
                            }
                            SetErrorCell(sb.ToString(), "#VALUE!", false, false, ErrorType.Value);
                            list.ClearExceptions();
                        }
                    }
                    catch (InvalidFunctionParameterException ex)
                    {
                        SetErrorCell(ex.Message, "#NAME?", false, true, ErrorType.Name);
                    }
                    catch (UnknownReferenceException ex)
                    {
                        SetErrorCell(ex.Message, "#NAME?", false, true, ErrorType.Name);
                    }
                    catch (Exception ex)
                    {
                        SetErrorCell(ex.Message, "#NAME?", false, true, ErrorType.Name);
                    }
                }
            }
            catch (Exception ex)
            {
                SetErrorCell(ex.Message, "#ERR!", false, true, ErrorType.Value);
            }
            finally
            {
                if (!_sheet.DontFireDirty)
                {
                    _sheet.FireAthenaCellDirty(this._row, this._column);
                    // Dependants are not flagged during undo or redo; those operations restore
                    // each affected cell themselves.
                    if (!this._sheet.UndoManagerProvider.UndoManager.IsUndingOrRedoing)
                    {
                        for (int i = 0; i < this._presedents.Count; i++)
                        {
                            this._presedents[i].FlagAsDirtyRecr();
                        }
                    }
                }
                _hitCount = 0;
                _settingCell = false;
            }
        }

        #endregion

        #region Setters

        /// <summary>
        /// Puts the cell into a displayed error with a zero stored value; an empty message clears
        /// the error type while still showing the display text.
        /// </summary>
        private void SetErrorCell(string message, string display, bool isReferenceError, bool removeFromReferences, ErrorType errorType)
        {
            _storedDisplay = display;
            _storedObject = 0.0;
            _storedObjectType = Identities.Number;
            _isStoredDisplay = true;
            _isStoredObject = true;
            _isDirty = false;
            _isDrillable = false;
            _containsSQSQueries = false;

            if (message.Length > 0)
            {
                _errorType = errorType;
            }
            else
                _errorType = ErrorType.None;

            _errorMessage = message;

            // Parse failures detach references so the broken cell is not notified of changes in
            // cells it named.
            if (removeFromReferences)
                this.RemoveFromReferences();
        }

        #endregion

        #region Getters

        /// <summary>
        /// Gets the formula for the cell -- relative has no meaning to this object
        /// THIS IS NOT A VALUE!
        /// </summary>
        public string Formula
        {
            get
            {
                // While SetFormula is running, readers see "0" instead of the partially built
                // formula, which may still contain reference placeholders.
                if (_settingCell) return "0";

                if (_formula.Length == 0) return "";

                return BuildFormula(false);
            }
        }

        private string BuildFormula(bool ignoreReferenceError)
        {
            string f = _formula;
            for (int i = 0; i < _references.Count; i++)
            {
                // Stored formulas keep references as "\0" + index + "\0" placeholders; e.g.
                // "=\00\0+1" with reference 0 displaying as A1 becomes "=A1+1".
                f = f.Replace("\0" + i + "\0", _references[i].Display(_sheet, ignoreReferenceError));
            }

            return f;
        }

        /// <summary>
        /// Returns the native cell's value type
        /// </summary>
        public Identities GetValueType()
        {
            return _storedObjectType;
        }

        /// <summary>
        /// Gets the cell's contained number -- if it cannot cast to number 0 is returned.
        /// </summary>
        public double GetNumber()
        {
            // Error states are raised as exceptions so dependent formulas propagate #REF! rather
            // than reading a zero.
            if (_hasDisplayReferenceError || _errorType == ErrorType.Reference)
            {
                throw new AthenaDisplayReferenceException();
            }
            if (_hasDisplayNumberError || _errorType == ErrorType.Number)
            {
                // Number errors also raise AthenaDisplayReferenceException here, while GetValue
                // raises AthenaDisplayNumberException for the same state.
                throw new AthenaDisplayReferenceException();
            }

            EnsureValueLoaded();

            // Null comes from error or null results; it reads as 0 rather than throwing.
            if (_storedObject == null) return 0.0;

            if (_storedObjectType == Identities.Number)
            {
                return (double)_storedObject;
            }
            else if (_storedObjectType == Identities.Boolean)
            {
                return (bool)_storedObject ? 1.0 : 0.0;
            }
            else if (_storedObjectType == Identities.Date)
            {
                // Dates convert to spreadsheet serial numbers, honouring the workbook's 1904 date
                // mode.
                return ExcelFunctions.GetDateAsDouble((DateTime)_storedObject, _sheet.OptionsProvider.AthenaOptions.Is1904DateMode);
            }

            return 0.0;
        }

        /// <summary>
        /// Gets the cells contained boolean, if it cannont cast it returns false
        /// </summary>
        public bool GetBoolean()
        {
            if (_hasDisplayReferenceError || _errorType == ErrorType.Reference)
            {
                throw new AthenaDisplayReferenceException();
            }
            if (_hasDisplayNumberError || _errorType == ErrorType.Number)
            {
                throw new AthenaDisplayReferenceException();
            }

            EnsureValueLoaded();

            if (_storedObject == null) return false;

            if (_storedObjectType == Identities.Boolean)
            {
                return (bool)_storedObject;
            }
            else if (_storedObjectType == Identities.Number)
            {
                return (double)_storedObject != 0.0;
            }
            else if (_storedObjectType == Identities.Date)
            {
                return ExcelFunctions.GetDateAsDouble((DateTime)_storedObject, _sheet.OptionsProvider.AthenaOptions.Is1904DateMode) != 0.0;
            }

            return false;
        }

        /// <summary>
        /// Gets the cells contained string, if it cannont cast it returns an empty string
        /// </summary>
        public string GetString()
        {
            if (_hasDisplayReferenceError || _errorType == ErrorType.Reference)
            {
                throw new AthenaDisplayReferenceException();
            }
            if (_hasDisplayNumberError || _errorType == ErrorType.Number)
            {
                throw new AthenaDisplayReferenceException();
            }

            EnsureValueLoaded();

            if (_storedObject == null) return "";

            if (_storedObjectType == Identities.String)
            {
                return (string)_storedObject;
            }

            return "";
        }

        /// <summary>
        /// Gets the source date of the cell, if it cannot convert to a date it returns the min value
        /// </summary>
        public DateTime GetDate()
        {
            if (_hasDisplayReferenceError || _errorType == ErrorType.Reference)
            {
                throw new AthenaDisplayReferenceException();
            }
            if (_hasDisplayNumberError || _errorType == ErrorType.Number)
            {
                throw new AthenaDisplayReferenceException();
            }

            EnsureValueLoaded();

            // Tick zero, DateTime.MinValue, stands for "no date".
            if (_storedObject == null) return new DateTime(0);

            if (_storedObjectType == Identities.Date)
            {
                return (DateTime)_storedObject;
            }
            else if (_storedObjectType == Identities.Number)
            {
                return ExcelFunctions.GetDoubleAsDate((double)_storedObject, _sheet.OptionsProvider.AthenaOptions.Is1904DateMode);
            }

            return new DateTime(0);
        }
        #endregion

        #region Manipulation Functions

        /// <summary>
        /// This function evaluates the cell formula, if the cell
        /// has already been resolved this function does nothing.
        /// </summary>
        public void EnsureValueLoaded()
        {
            _isDirty = false;

            // Evaluate only when no value is cached; a reference or number error set directly,
            // without its display flag, is left as is rather than recomputed.
            if (!_isStoredObject
                && (_errorType != ErrorType.Reference || _hasDisplayReferenceError)
                && (_errorType != ErrorType.Number || _hasDisplayNumberError))
            {
                // Counts re-entries during one evaluation; a circular reference re-enters this
                // method through its references and raises the count each time.
                _hitCount++;

                AthenaUndoRedoRecalculationEvent undoEvent = null;
                // Recalculation undo steps are skipped right after a formula is set, since the
                // formula change already logged its own undo step, and for volatile cells, which
                // recalculate every time.
                if (!_formulaJustSet && _sheet.UndoManagerProvider.UndoManager.IsLoggingUndoEvents
                    && !this.IsVolatile)
                {
                    undoEvent = new AthenaUndoRedoRecalculationEvent(_sheet.SheetID, _row, _column);
                    undoEvent.SetOldDetails(_storedObject, _storedObjectType, _errorType != ErrorType.None, _errorMessage);
                }

                try
                {

                    // Circular guard: with CircularReferenceIterations of 2, the third nested
                    // entry stops recursion and yields a type-appropriate zero instead of
                    // evaluating again.
                    if (_hitCount >= _sheet.OptionsProvider.AthenaOptions.CircularReferenceIterations + 1)
                    {
                        _isStoredObject = true;
                        switch (_storedObjectType)
                        {
                            case Identities.Boolean:
                                _storedObject = false;
                                // Returning from inside the try still runs the finally, so the
                                // undo step records the fallback value.
                                return;
                            case Identities.String:
                                _storedObject = "0";
                                return;
                            case Identities.Date:
                                _storedObject = new DateTime(0);
                                return;
                            case Identities.Number:
                            case Identities.Unknown:
                                _storedObjectType = Identities.Number;
                                _storedObject = 0.0;
                                return;
                        }
                    }


                    try
                    {
                        //sets the resovled function count to zero, we need to reset the counter before
                        //we hit the objects -- as the expresion engine doesnt evaluate them in order
                        //so we need to allow the engine to destirminlistically set it first.

                        _hasDisplayReferenceError = false;
                        _hasDisplayNumberError = false;
                        _errorType = ErrorType.None;
                        _resolvedFunctionIndex = 0;

                        // While set, ResolveReference does not add to _references, so re-parsing
                        // during evaluation cannot duplicate references collected when the formula
                        // was set.
                        _gettingValue = true;

                        // The parsed calculation is reused; calc is cleared by CleanUpCell and
                        // rebuilt here only when missing.
                        if (calc == null)
                        {
                            if (list == null)
                            {
                                list = new ReferenceProviderList(this);
                                list.UseExcelStyleNegPowers = _sheet.OptionsProvider.AthenaOptions.UseExcelStyleNegPowers;
                            }
                            calc = Factory.ResolveCalculation(this.Formula, list);
                        }
                        _gettingValue = false;

                        if (list.ExceptionCount > 0)
                        {
                            StringBuilder sb = new StringBuilder();
                            for (int i = 0; i < list.ExceptionCount; i++)
                            {
                                sb.AppendLine(list.GetExceptionAt(i).Message);
                            }
                            throw new Exception(sb.ToString());
                        }
                        _storedObject = calc.ToValue();
                        _storedObjectType = calc.ReturnType;

                        // The calculation engine returns doubles as decimal; unboxing requires the
                        // decimal cast before converting, or the cast throws InvalidCastException.
                        if (_storedObjectType == Identities.Number) _storedObject = (double)((decimal)_storedObject);

                        _errorType = ErrorType.None;
                        _errorMessage = "";

                    }
                    catch (FunctionHasNullResultException e)
                    {
                        _storedObject = null;
                        _storedObjectType = Identities.Unknown;
                        _errorType = ErrorType.Null;
                        _errorMessage = e.Message;
                        _storedDisplay = "#NULL!";
                        _isStoredDisplay = true;
                    }
                    catch (System.DivideByZeroException e)
                    {
                        _storedObject = null;
                        _errorType = ErrorType.DivisionByZero;
                        _errorMessage = e.Message;
                        _storedDisplay = "#DIV/0!";
                        _isStoredDisplay = true;
                    }
                    catch (AthenaDisplayReferenceException)
                    {
                        _storedObject = null;
                        _storedObjectType = Identities.Unknown;
                        _errorType = ErrorType.Reference;
                        _hasDisplayReferenceError = true;
                        _errorMessage = "";
                        _storedDisplay = "#REF!";
                        _isStoredDisplay = true;
                    }
                    catch (AthenaDisplayNumberException)
                    {
                        _storedObject = null;
                        _storedObjectType = Identities.Unknown;
                        _errorType = ErrorType.Number;
                        _hasDisplayNumberError = true;
                        _errorMessage = "There is a problem with a number used in the formula.";
                        _storedDisplay = "#NUM!";
                        _isStoredDisplay = true;
                    }
                    catch (OverflowException)
                    {
                        _storedObject = null;
                        _storedObjectType = Identities.Unknown;
                        _errorType = ErrorType.Number;
                        _hasDisplayNumberError = true;
                        _errorMessage = "There is a problem with a number used in the formula.";
                        _storedDisplay = "#NUM!";
                        _isStoredDisplay = true;
                    }
                    catch (FunctionHasNotApplicableException e)
                    {
                        _storedObject = null;
                        _storedObjectType = Identities.Unknown;
                        _errorType = ErrorType.NotApplicable;
                        _errorMessage = e.Message;
                        _storedDisplay = "#N/A";
                        _isStoredDisplay = true;
                    }
                    catch (Exception e)
                    {
                        _errorType = ErrorType.Value;
                        _errorMessage = e.Message;
                        _storedObject = null;
                        _storedDisplay = "#VALUE!";
                        _isStoredDisplay = true;
                    }

                    // Marks the value as cached for success and every caught error alike, so a
                    // failing formula is not re-evaluated on each read.
                    _isStoredObject = true;
                    _gettingValue = false;

                }
                finally
                {
                    if (undoEvent != null)
                    {
                        undoEvent.SetCurrentDetails(_storedObject, _storedObjectType, _errorType != ErrorType.None, _errorMessage);
                        _sheet.UndoManagerProvider.UndoManager.Add(undoEvent);
                    }

                }
            }
            _formulaJustSet = false;
        }

        /// <summary>
        /// Gets the raw cell value
        /// </summary>
        public object GetValue()
        {
            if (_hasDisplayReferenceError || _errorType == ErrorType.Reference)
            {
                throw new AthenaDisplayReferenceException();
            }
            if (_hasDisplayNumberError || _errorType == ErrorType.Number)
            {
                throw new AthenaDisplayNumberException();
            }

            EnsureValueLoaded();
            return _storedObject;
        }

        /// <summary>
        /// Sets this cells reference error -- used to define a reference error state compared to a bad calculation
        /// </summary>
        internal void SetHasReferenceError()
        {
            if (_sheet.UndoManagerProvider.UndoManager.IsLoggingUndoEvents && _errorType != ErrorType.Reference)
            {
                _sheet.UndoManagerProvider.UndoManager.Add(
                    new AthenaUndoRedoReferenceErrorEvent(_sheet.SheetID, _row, _column, BuildFormula(true)));
            }
            _errorType = ErrorType.Reference;
            // Freezes the current displayed formula text into _formula before references are
            // removed, since the placeholders could no longer be resolved afterwards.
            _formula = Formula;

            this.RemoveFromReferences();

            // Dependants must recompute so they pick up the reference error.
            for (int i = 0; i < _presedents.Count; i++)
            {
                _presedents[i].FlagAsDirtyRecr();
            }

            _sheet.FireAthenaCellDirty(this._row, this._column);
        }

        /// <summary>
        /// Removes the reference error and corrects it to the supplied formula
        /// </summary>
        /// <param name="formula">the formula to set</param>
        internal void RemoveReferenceError(string formula)
        {
            // Passing the current stored value makes SetFormula keep it instead of recomputing.
            this.SetFormula(formula, this._storedObject);
        }

        #endregion

        #region Formating

        /// <summary>
        /// Gets the cells actual display value -- this is the string representation of the
        /// value provided from the formula and should be displayed in a cell
        /// </summary>
        /// <returns>string representation</returns>
        public string GetDisplay()
        {
            return GetDisplay(ExcelFormatDisplayModes.Normal);
        }

        /// <summary>
        /// Gets the cells actual display value -- this is the string representation of the
        /// value provided from the formula and should be displayed in a cell, the mode is used to determine how we display a string
        /// </summary>
        /// <returns>string representation</returns>
        public string GetDisplay(ExcelFormatDisplayModes displayMode)
        {
            _isDirty = false;
            // A reference error short-circuits before evaluation, since reading the value would
            // throw.
            if (_errorType == ErrorType.Reference)
            {
                return "#REF!";
            }

            EnsureValueLoaded();

            if (!_isStoredDisplay)
            {
                // A null value or empty formula displays as blank and is cached as such.
                if (_storedObject == null || _formula.Length == 0)
                {
                    _isStoredDisplay = true;
                    _storedDisplay = "";
                    return "";
                }

                ExcelValueFormatter value = new ExcelValueFormatter(_sheet.FormatManagerProvider.FormatManager.Formats[_format], displayMode);
                // Formatting uses the column width, so the same value can display differently in
                // narrower columns.
                ExcelValue data = value.ToValue(_storedObject, _sheet.GetColumnAt(_column).Size, null);

                // Colour override is taken from the number format each time the display is
                // rebuilt.
                _isColorOverride = data.OverriddenColor;
                _overrideColor = data.Color;

                _storedDisplay = data.Value;

                _isStoredDisplay = true;
            }

            return _storedDisplay;
        }

        /// <summary>
        /// Checks to see if this cell wants to override the default Athena color, by
        /// default if the cell has a negitive number, it will be colored red. If this
        /// cell has a color code in the display it will override the negitive number standards.
        /// </summary>
        public bool IsOverrideColor
        {
            get
            {
                return _isColorOverride;
            }
        }

        /// <summary>
        /// Gets the color that the cell wants to override with
        /// </summary>
        public Color OverrideColor
        {
            get
            {
                return _overrideColor;
            }
        }

        #endregion

        #region Utility Functions

        /// <summary>
        /// Static function to determine the type and return the object
        /// </summary>
        /// <param name="value"></param>
        /// <param name="valueType"></param>
        /// <returns></returns>
        private static object ToObject(object value, ref Identities valueType)
        {
            // The Unknown type marks values this method does not recognise as well as null itself.
            if (value == null)
            {
                valueType = Identities.Unknown;
                return value;
            }

            // Decimals from the calculation engine are stored as double for the Number type.
            if (value.GetType() == typeof(decimal))
            {
                valueType = Identities.Number;
                decimal val2 = (decimal)value;

                return (double)val2;
            }

            if (value.GetType() == typeof(string))
            {
                valueType = Identities.String;
                return value;
            }

            if (value.GetType() == typeof(DateTime))
            {
                valueType = Identities.Date;
                return value;
            }

            if (value.GetType() == typeof(bool))
            {
                valueType = Identities.Boolean;
                return value;
            }

            if (value.GetType() == typeof(double))
            {
                valueType = Identities.Number;
                return value;
            }

            if (value.GetType() == typeof(int))
            {
                valueType = Identities.Number;
                return (double)(int)value;
            }

            if (value.GetType() == typeof(Int16))
            {
                valueType = Identities.Number;
                return (double)((Int16)value);
            }

            if (value.GetType() == typeof(Int64))
            {
                valueType = Identities.Number;
                return (double)((Int64)value);
            }

            // catch all
            valueType = Identities.Unknown;
            return value;
        }


        /// <summary>
        /// function to determine type from a string and return the object
        /// </summary>
        /// <param name="value"></param>
        /// <param name="valueType"></param>
        /// <returns></returns>
        private static object ToObject(string value, out Identities valueType)
        {
            double val1;

            // Order matters: number is tried before date and bool, so "1" becomes a number, not a
            // date or true.
            if (double.TryParse(value, out val1))
            {
                valueType = Identities.Number;
                return val1;
            }

            DateTime val2;
            if (DateTime.TryParse(value, out val2))
            {
                valueType = Identities.Date;
                return val2;
            }

            bool val3;
            if (bool.TryParse(value, out val3))
            {
                valueType = Identities.Boolean;
                return val3;
            }

            valueType = Identities.String;
            // A leading apostrophe forces text and is stripped; e.g. "'123" stores the string
            // "123".
            if (value.StartsWith("'")) return value.Substring(1,value.Length-1);
            return value;
        }

        /// <summary>
        /// Flags the cell as dirty, all precents will be flagged as well
        /// </summary>
        internal void FlagAsDirtyRecr()
        {
            // Stops at cells already dirty, which prevents endless recursion through circular
            // precedent chains and avoids re-flagging shared precedents.
            if (_isDirty) return;

            this.FlagAsDirty();

            for (int i = 0; i < _presedents.Count; i++)
            {
                _presedents[i].FlagAsDirtyRecr();
            }
        }

        /// <summary>
        /// Flags the cell as dirty
        /// </summary>
        internal void FlagAsDirty()
        {
            // Only formula cells lose their cached value; constant cells just have their hit count
            // reset.
            if (_formula.StartsWith("="))
            {
                _isDirty = true;
                _isStoredDisplay = false;
                _isStoredObject = false;
                _sheet.FireAthenaCellDirty(this._row, this._column);

                // SQS queries are re-resolved immediately so query errors show up as "#SQS!"
                // before evaluation.
                this.PrecacheSQSQuery();
                this.CleanUpCommonBinaryStorage();
            }

            _hitCount = 0;
        }

        /// <summary>
        /// Precache the SQS queries so that we can detect if any errors occur with them before
        /// doing the actual analysis
        /// </summary>
        private void PrecacheSQSQuery()
        {
            if (_containsSQSQueries)
            {
                _resolvedFunctionIndex = 0;
                // While set, ResolveReference skips recording references and ResolveFunction
                // registers SQS links in the cache.
                _precachingSQS = true;
                try
                {
                    if (list == null)
                    {
                        list = new ReferenceProviderList(this);
                        list.UseExcelStyleNegPowers = _sheet.OptionsProvider.AthenaOptions.UseExcelStyleNegPowers;
                    }
                    calc = Factory.ResolveCalculation(Formula, list);
                }
                catch (Exception ex)
                {
                    _errorType = ErrorType.Value;
                    _errorMessage = ex.Message;
                    _storedDisplay = "#SQS!";
                    _storedObject = "#SQS!";
                    _storedObjectType = Identities.String;
                    _isDirty = false;
                    _isStoredDisplay = true;
                    _isStoredObject = true;
                }
                _precachingSQS = false;
            }
        }




        #region Clearing of cells

        /// <summary>
        /// this function removes any references this cell may have to other parts of the
        /// spreadsheet
        /// </summary>
        private void RemoveFromReferences()
        {
            _sheet.VolatileManagerProvider.VolatileManager.Remove(this);

            for (int i = 0; i < _references.Count; i++)
            {
                _references[i].RemoveReferences(this);
            }
            _references.Clear();
        }
        #endregion

        #endregion

        #region Styling / Formatting

        /// <summary>
        /// Gets or sets the cells display format.
        /// That return's the number of a cached number format from the Athena Format manager.
        /// Setting the value results in an undoable command being added to the undo stack.
        /// </summary>
        public int Format
        {
            get
            {
                return _format;
            }

            set
            {
                // Setting the same format is a no-op and logs no undo step.
                if (_format == value) return;

                if (_sheet.UndoManagerProvider.UndoManager.IsLoggingUndoEvents)
                {
                    _sheet.UndoManagerProvider.UndoManager.Add(
                        new AthenaUndoRedoFormatEvent(_sheet.SheetID, _row, _column, _format, value));
                }

                _format = value;
                // Clearing the cached display forces GetDisplay to reformat with the new format.
                _isStoredDisplay = false;
                _storedDisplay = "";
            }
        }

        /// <summary>
        /// Gets or sets the cells style. 
        /// That returns the number of a cached Athena style from the Athena Style manager.
        /// Setting the value results in an undoable command being added to the undo stack.
        /// </summary>
        public int Style
        {
            get
            {
                return _style;
            }

            set
            {
                if (_style == value) return;

                if (_sheet.UndoManagerProvider.UndoManager.IsLoggingUndoEvents)
                {
                    _sheet.UndoManagerProvider.UndoManager.Add(
                        new AthenaUndoRedoStyleEvent(_sheet.SheetID, _row, _column, _style, value));
                }

                _style = value;
                _sheet.UpdatePreview(_row, _column, _style, _formula.Length > 0);
            }
        }
        #endregion

        #region Positioning Functions

        /// <summary>
        /// Gets the worksheet that this cell belings to
        /// </summary>
        public AthenaWorksheet Sheet
        {
            get
            {
                return _sheet;
            }
        }

        /// <summary>
        /// Gets the row number of the cell
        /// </summary>
        public int Row
        {
            get
            {
                return _row;
            }
            internal set
            {
                _row = value;
            }
        }

        /// <summary>
        /// Gets the column number of the cell
        /// </summary>
        public int Column
        {
            get
            {
                return _column;
            }
            internal set
            {
                _column = value;
            }
        }

        #endregion
        #region Reference Resolvers

        /// <summary>
        /// This function is called to resolve the Column:Row formulas in a cell, for example "A9".
        /// This cell should return an AthenaReference class
        /// </summary>
        /// <param name="code">the code that need to be parsed in a reference for example, "Sheet1!A1" would contain Sheet1!A1</param>
        /// <param name="wasResolved">returns if the code was resolved</param>
        /// <returns>CalculationReference</returns>
        public CalculationReference ResolveReference(string code, ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
        {
            CalculationReference rf =
                _sheet.ResolveReference(code, ref wasResolved, providers, sender);
            // References are recorded only during a normal parse, not during evaluation or SQS
            // precaching, to avoid duplicate entries.
            if (wasResolved && !_gettingValue && !_precachingSQS)
                _references.Add(rf as AthenaReferenceHolder);

            return rf;
        }

        /// <summary>
        /// This function is used to resolve a excel function, for example "sum(A1:A2)".
        /// This cell should return a AthenaFunction object, or any object that inherits
        /// AthenaFunction
        /// </summary>
        /// <param name="functionName">The excel function name</param>
        /// <param name="parameters">the attached parameters</param>
        /// <param name="wasResolved">if the function was resolved</param>
        /// <returns></returns>
        public Calculatable ResolveFunction(string functionName, string parameters, 
            ref bool wasResolved, ReferenceProviderList providers, Calculatable sender)
        {
            _sheet.SetSettingCell(this);
            Calculatable calc =
                _sheet.ResolveFunction(functionName, parameters, ref wasResolved, providers, sender);
            if (_sheet.SQSCacheProvider.IsSQSCacheEnabled)
            {
                if (wasResolved)
                {
                    // Counts resolved functions only while the SQS cache is enabled; the counter
                    // is reset before each parse.
                    _resolvedFunctionIndex++;
                    if (calc.GetType() == typeof(AthenaFunctionSQSLink) && _precachingSQS)
                    {
                        string key =
                            _sheet.SQSCacheProvider.SQSCache.AddQuery((calc as AthenaFunctionSQSLink).GetSQSQuery());
                        (calc as AthenaFunctionSQSLink).SetCacheKey(key);
                    }
                }
            }
            return calc;
        }
        #endregion

      

        #region Checkers / Getters

        /// <summary>
        /// Returns if the cell is totally blank, has no format, formula or style
        /// </summary>
        public bool IsBlank
        {
            get
            {
                return _formula.Length == 0 && _format <= 0 && _style <= 0 && _presedents.Count == 0;
            }
        }

        /// <summary>
        /// Checks to see if this cell qualifies as a driver cell
        /// </summary>
        public bool IsDriverCell
        {
            get
            {
                // A driver has dependants but no references and is not itself drillable.
                return _presedents.Count > 0 && _references.Count == 0 && !_isDrillable;
            }
        }

        public bool IsDrillable
        {
            get
            {
                return _isDrillable;
            }
        }

        internal void SetDrillerCell(AthenaCell cell)
        {
            _isDrillable = true;
            _drillerCell = cell;
        }

        #endregion

        #region Basic Overridden Functions

        /// <summary>
        /// Returns a string representation of the cell -- usefull for debugging but nothing else
        /// </summary>
        public string ToString(AthenaWorksheet sheet)
        {
            if (sheet != this._sheet)
                return "'" + this._sheet.Name + "'!" + this.ToString();

            return this.ToString();
        }

        /// <summary>
        /// Returns a string representation of the cell -- usefull for debugging but nothing else
        /// </summary>
        public override string ToString()
        {
            // Row and column are zero-based; e.g. row 0, column 0 gives "A1".
            return ExcelFunctions.ResolveColumnName(this._column + 1) + (this._row + 1);
        }

        internal string ToString(bool fixedRow, bool fixedColumn)
        {
            return (fixedColumn ? "$" : "") + ExcelFunctions.ResolveColumnName(this._column + 1) + 
            (fixedRow ? "$" : "") + (this._row + 1);
        }

        internal string ToString(int row, int col, bool fixedRow, bool fixedColumn)
        {
            return (fixedColumn ? "$" : "") + ExcelFunctions.ResolveColumnName(col + 1) +
            (fixedRow ? "$" : "") + (row + 1);
        }
        /// <summary>
        /// This function is useful for copying and pasting formula and stopping them existing relative to the 
        /// loaded sheet
        /// </summary>
        /// <param name="row">reference row</param>
        /// <param name="column">reference col</param>
        /// <returns>string representation of the formula</returns>
        internal string GetDisplayFormulaBasedOnCell(int row, int column)
        {
            int i;
            for (i = 0; i < _references.Count; i++)
            {
                // References render relative to another cell only while building this string, then
                // are reset so normal display is unaffected.
                this._references[i].SetRelativeMode(this._row, this._column, row, column);
            }
            string value = this.Formula;

            for (i = 0; i < _references.Count; i++)
            {
                this._references[i].ClearRelativeMode();
            }
            return value;
        }

        /// <summary>
        /// Converts a date into its numeric representation
        /// </summary>
        public object ResolveDate(DateTime value, ref Identities returnType, ref bool wasHandled)
        {
            wasHandled = true;
            returnType = Identities.Number;
            double val = ExcelFunctions.GetDateAsDouble(value, _sheet.OptionsProvider.AthenaOptions.Is1904DateMode);
            // Returned as decimal because the calculation engine works in decimal.
            return (decimal)val ;
        }


        public object ResolveBool(bool value, ref Identities returnType, ref bool wasHandled)
        {
            wasHandled = true;
            returnType = Identities.Number;
            return value ? 1.0m : 0.0m;
        }

        /// <summary>
        /// Converts a formatted string into a number or a date
        /// </summary>
        public object ResolveString(string value, ref Identities returnType, ref bool wasHandled)
        {
            object obj;

            wasHandled = true;
            ExcelDeformattedFormats rVal;

            obj = ExcelValueDeformatter.ToValue(value, out rVal);

            switch (rVal)
            {
                case ExcelDeformattedFormats.Currency1:
                case ExcelDeformattedFormats.Currency2:
                case ExcelDeformattedFormats.Number1:
                case ExcelDeformattedFormats.Percentage:

                    returnType = Identities.Number;
                    obj = (decimal)((double)obj);
                    break;

                case ExcelDeformattedFormats.Date1:
                case ExcelDeformattedFormats.Date2:
                case ExcelDeformattedFormats.Date3:

                    returnType = Identities.Date;
                    break;

                case ExcelDeformattedFormats.String:
                    // Strings that are not recognised as a number or date are rejected as invalid
                    // parameters.
                    throw new Exception("Invalid Parameter Type");
            }

            return obj;

        }

    

        /// <summary>
        /// Returns if the cells calculation is volatile, meaning we need to recalculate 
        /// each time.
        /// </summary>
        public bool IsVolatile
        {
            get
            {
                return calc != null && calc.IsVolatile;
            }
        }

        /// <summary>
        /// Returns if the cell is aggregator, used for drilling purposes, this can be set
        /// manually via a function
        /// </summary>
        public bool IsAggregator
        {
            get
            {
                return calc != null && calc.IsAggregator;
            }
        }

        #endregion

        #region Members

        private AthenaWorksheet _sheet;
        private int _row;
        private int _column;
        private int _resolvedFunctionIndex;

        private bool _settingCell;
        private bool _precachingSQS;
        private bool _gettingValue;

        private Calculatable calc;
        private int _hitCount;

        private bool _isDirty;

        private string _XLBImportBuffer;

        private ReferenceProviderList list;

        #endregion
    }
}
