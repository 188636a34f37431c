/*
 * Models a prompt and a row or column layout record, each with a compact binary form. AthenaPrompt
 * keeps a code, a type, references, default and current from/to values and lookup SQL, plus the
 * cells linked to it. Those cells are read as sheet/row/column triples and only turned into cells
 * on first use. Once resolved, the prompt can mark those cells dirty, report whether it drives an
 * auto filter lookup over SQS queries, and build that lookup. AthenaRowColumn keeps its packed
 * bytes undecoded until a property is used, and writes them back either unchanged or freshly
 * packed.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using Agora.Engine;
using Agora.Common.Calculon;
using Agora.Athena.Perf;
using System.IO;
using Agora.Athena.AutoFilterLookups;

namespace Agora.Athena.Datasources
{
   public class AthenaPrompt
   {
     private AthenaPromptTypes _type = AthenaPromptTypes.Text;
     private bool _isMandatory;
     private bool _isRange;
     private string _code = "";
     private string _description = "";
     private string _referenceFrom = "";
     private string _referenceTo = "";
     private string _defaultValueFrom = "";
     private string _defaultValueTo = "";
     private string _currentValueFrom = "";
     private string _currentValueTo = "";
     private string _lookupSQL = "";

     /// <summary>
     /// Resolved cells linked to this prompt. For a prompt read from a stream, this stays empty
     /// until InitPrecedents runs.
     /// </summary>
     private List<AthenaCell> _precedents = new List<AthenaCell> ();
     /// <summary>
     /// Sheet id, row and column triples read from the stream, waiting for InitPrecedents to
     /// resolve them. The list is cleared once they are resolved.
     /// </summary>
     private List<AthenaPromptPresDetails> _pres = new List<AthenaPromptPresDetails>();
     /// <summary>
     /// Set on the first InitPrecedents call, so the pending triples are resolved only once per
     /// instance.
     /// </summary>
     private bool _isInited = false;
     private AthenaPresedentManagerProvider _presedentManager;
     private AthenaWorksheetProvider _worksheetProvider;

        /// <summary>
        /// Matches the type name exactly and case-sensitively. Anything else, including "text" in
        /// lower case or null, falls back to Text.
        /// </summary>
        public static AthenaPromptTypes ToPromptType(string type)
       {
            switch (type)
            {
                case "Text" :
                    return AthenaPromptTypes.Text;

                case "Number" :
                    return AthenaPromptTypes.Number;

                case "Date" :
                    return AthenaPromptTypes.Date;

                case "DateTime" :
                    return AthenaPromptTypes.DateTime;

                case "Time" :
                    return AthenaPromptTypes.Time;

                case "Period" :
                    return AthenaPromptTypes.Period;

                case "Query" :
                    return AthenaPromptTypes.Query;

                default:
                    return AthenaPromptTypes.Text;
            }
       }

       public AthenaPrompt(AthenaPresedentManagerProvider presedentManager, AthenaWorksheetProvider worksheetProvider)
       {
            _presedentManager = presedentManager;
            _worksheetProvider = worksheetProvider;
       }

       /// <summary>
       /// Reads the fields in the same order ToBinaryWriter writes them: an Int16 type, then the
       /// strings and the two flags, then an Int32 count followed by that many Int32 sheet id, row
       /// and column triples.
       /// </summary>
       internal AthenaPrompt(AthenaPresedentManagerProvider presedentManager, AthenaWorksheetProvider worksheetProvider, BinaryReader br)
       {
            _presedentManager = presedentManager;
            _worksheetProvider = worksheetProvider;
            _type = (AthenaPromptTypes) br.ReadInt16();
            _code = br.ReadString();
            _description = br.ReadString();
            _referenceFrom = br.ReadString();
            _referenceTo = br.ReadString();
            _isMandatory = br.ReadBoolean();
            _isRange = br.ReadBoolean();
            _defaultValueFrom = br.ReadString();
            _defaultValueTo = br.ReadString();
            _currentValueFrom = br.ReadString();
            _currentValueTo = br.ReadString();
            _lookupSQL = br.ReadString();
            // The cells are kept here as raw triples and are turned into cells later by
            // InitPrecedents.
            int c = br.ReadInt32();

            _pres.Clear();

            for (int n = 0; n < c; n++)
            {
                AthenaPromptPresDetails p;
                p.SheetID = br.ReadInt32();
                p.Row = br.ReadInt32();
                p.Column = br.ReadInt32();

                _pres.Add(p);
            }
       }

       /// <summary>
       /// Looks up each pending triple's sheet by id, takes the cell at that row and column, and
       /// adds it to the list; later calls return at once. Every member that reads or changes the
       /// cell list calls this first, so the list is complete before it is used.
       /// </summary>
       internal void InitPrecedents()
       {
            if (_isInited)
            {
                return;
            }

            _isInited = true;

            _precedents.Clear();

            for (int n = 0; n < _pres.Count ; n++ )
            {
                _precedents.Add(_worksheetProvider.GetSheet(_pres[n].SheetID).GetCellAt(_pres[n].Row, _pres[n].Column));
            }

            _pres.Clear();
       }

       /// <summary>
       /// The layout must stay in step with the stream constructor. The cell count is written as
       /// Int32, and each cell as its sheet id, row and column.
       /// </summary>
       internal void ToBinaryWriter(BinaryWriter bw)
       {
            bw.Write((Int16) _type); 
            bw.Write(_code);
            bw.Write(_description);
            bw.Write(_referenceFrom);
            bw.Write(_referenceTo);
            bw.Write(_isMandatory);
            bw.Write(_isRange);
            bw.Write(_defaultValueFrom);
            bw.Write(_defaultValueTo);
            bw.Write(_currentValueFrom);
            bw.Write(_currentValueTo);
            bw.Write(_lookupSQL);
            // Written from the resolved cells, which are resolved first if still pending.
            InitPrecedents();
            bw.Write(_precedents.Count);

            for (int n = 0; n < _precedents.Count; n++)
            {
                bw.Write(_precedents[n].Sheet.SheetID);
                bw.Write(_precedents[n].Row);
                bw.Write(_precedents[n].Column);
            }
        }


       public void Recalculate()
       {
       }

       /// <summary>
       /// Returns true if any linked cell holds SQS queries itself. It also returns true if a
       /// linked cell's formula refers to this prompt and one of that cell's own precedents holds
       /// queries. Example with Code "Region": the formula "=Region.From " trims and lowers to
       /// "=region.from", which starts with "=region" and ends with ".from", so that cell's
       /// precedents are searched.
       /// </summary>
       public bool GetCanUseAFL()
       {
           InitPrecedents();

           if (_precedents.Count == 0)
           {
               return false;
           }

           for (int n = 0; n < _precedents.Count; n++)
           {
               if (_precedents[n].ContainsSQSQueries)
               {
                   return true;
               }

               // Lower-casing both the formula and the code makes the prompt match
               // case-insensitive.
               string formula = _precedents[n].Formula.ToLower().Trim();
               bool hasFrom = false;

               if (formula.StartsWith("=" + Code.ToLower()))
               {
                   // The length is checked after trimming: "=region" is Code.Length + 1 characters
                   // long, so the formula is just the bare prompt.
                   if (formula.Length == (Code.Length + 1)) // handle {prompt}
                   {
                       hasFrom = true;
                   }
                   else if (formula.EndsWith(".from") || formula.EndsWith(".to")) // handle {prompt}.from{" "} or {prompt}.to{" "}
                   {
                       hasFrom = true;
                   }

                   if (hasFrom)
                   {
                       for (int i = 0; i < _precedents[n].PresedentCount; i++)
                       {
                           if (_precedents[n].GetPresedentAt(i).ContainsSQSQueries)
                           {
                               return true;
                           }
                       }
                   }
               }
           }

           return false;
       }

       /// <summary>
       /// Gets the Auto Filter Lookup that these SQS Querys drive.
       /// </summary>
       public AthenaAFLResult GetAFLResult(bool isDrivenByFromValue)
       {
           // Scans the linked cells in order, using the same formula test as GetCanUseAFL, and
           // stops at the first match. If the cell holds queries itself, the lookup is built from
           // that cell and this prompt, using isDrivenByFromValue. If the match comes through a
           // referring formula, the lookup is built from the query cell and the referring cell,
           // and the flag is not used.
           InitPrecedents();

           // A prompt with no linked cells cannot drive a lookup, so this throws.
           if (_precedents.Count == 0) 
           {
                throw new Exception("Not a driver cell");
           }

           AthenaCell cell = null;
           AthenaCell drivingCell = null;

           for (int n = 0; n < _precedents.Count; n++)
           {
                if (_precedents[n].ContainsSQSQueries)
                {
                    cell = _precedents[n];
                    break;
                }

                string formula = _precedents[n].Formula.ToLower().Trim();
                bool hasFrom = false;

                if (formula.StartsWith("=" + Code.ToLower()))
                {
                    if (formula.Length == (Code.Length + 1)) // handle {prompt}
                    {
                        hasFrom = true;
                    }
                    else if (formula.EndsWith(".from") || formula.EndsWith(".to")) // handle {prompt}.from{" "} or {prompt}.to{" "}
                    {
                        hasFrom = true;
                    }

                    if (hasFrom)
                    {
                        // Set only when one of its dependents holds queries.
                        for (int i = 0; i < _precedents[n].PresedentCount; i++)
                        {
                            if (_precedents[n].GetPresedentAt(i).ContainsSQSQueries)
                            {
                                drivingCell = _precedents[n];
                                cell = _precedents[n].GetPresedentAt(i);
                                break;
                            }
                        }
                    }
                }

                // The inner break only leaves the precedent loop; this stops the outer scan once a
                // query cell has been found.
                if (cell != null)
                {
                    break;
                }
           }

            // This is reached only when no linked cell qualifies, which is exactly when
            // GetCanUseAFL returns false.
            if (cell == null)
            {
                throw new Exception("No SQS Querys Found");
            }

            if (drivingCell != null)
            {   
                return AthenaAFLFactory.CreateAFL(cell, drivingCell);
            }
            else
            {
                return AthenaAFLFactory.CreateAFL(cell, this, isDrivenByFromValue);
            }
       }

       /// <summary>
       /// Counts the update in the performance counters, then marks every linked cell dirty through
       /// FlagAsDirtyRecr.
       /// </summary>
       public void FireUpdated()
       {
           InitPrecedents();
           AthenaPerformance.Increment("Agora.Athena", "Prompt Updates");
           
           for (int n = 0; n < _precedents.Count; n++)
           {
               _precedents[n].FlagAsDirtyRecr();
           }
       }

       /// <summary>
       /// Both methods call InitPrecedents before changing the list.
       /// </summary>
       public void RemovePresedent(AthenaCell cell) 
       {
           InitPrecedents();
           // List.Remove drops only the first matching entry and does nothing if the cell is
           // absent. The change event fires in either case.
           _precedents.Remove(cell);
           _presedentManager.FireAthenaPromptPresedentChanged(this);
       }

       public void AddPresedent(AthenaCell cell)
       {
           InitPrecedents();
           // Duplicates are not checked, so adding the same cell twice lists it twice and
           // FireUpdated flags it twice.
           _precedents.Add(cell);
           _presedentManager.FireAthenaPromptPresedentChanged(this);
       }

       public int PresedentCount
       {
           get
           {
               InitPrecedents();
               return _precedents.Count;
           }
       }

       public AthenaCell GetPresedentAt(int index)
       {
           InitPrecedents();
           return _precedents[index];
       }

       public string LookupSQL {
                 get { return _lookupSQL; }
                 set { _lookupSQL = value; }
             }

         public string CurrentValueTo {
                 get { return _currentValueTo; }
                 set { _currentValueTo = value; }
             }

         public string CurrentValueFrom {
                 get { return _currentValueFrom; }
                 set { _currentValueFrom = value; }
             }

         public string DefaultValueTo {
                 get { return _defaultValueTo; }
                 set { _defaultValueTo = value; }
             }

         public string DefaultValueFrom {
                 get { return _defaultValueFrom; }
                 set { _defaultValueFrom = value; }
             }

         public bool IsMandatory {
                 get { return _isMandatory; }
                 set { _isMandatory = value; }
             }

         public AthenaPromptTypes Type {
                 get { return _type; }
                 set { _type = value; }
             }

         public bool IsRange {
                 get { return _isRange; }
                 set { _isRange = value; }
             }

         public string ReferenceTo {
                 get { return _referenceTo; }
                 set { _referenceTo = value; }
             }

         public string ReferenceFrom
         {
               get { return _referenceFrom; }
               set { _referenceFrom = value; }
         }

         public string Description
         {
             get { return _description; }
             set { _description = value; }
         }

         public string Code
         {
             get { return _code; }
             set { _code = value; }
         }

         /// <summary>
         /// Returns the current value, not the default; both the from and to values start as empty
         /// strings.
         /// </summary>
         public object ToValue(bool isFrom)
        {
             if (isFrom)
             {
                 return _currentValueFrom;
             }
             else
             {
                 return _currentValueTo;
             }
        }

        
    }


    /// <summary>
    /// Holds layout settings for one row or column. When built from bytes, nothing is decoded until
    /// a property is used, and ToBytes returns the same bytes if no property was touched.
    /// </summary>
    public class AthenaRowColumn
    {
        private bool _IsVisible;
        private bool _IsCollapsed;
        private int _Outline;
        private int _Size;
        private bool _IsDefaultSize;
        private int _Style;
        private int _Format;

        private bool _IsInited;
        private byte[] _data;

        /// <summary>
        /// Bit flags in the first byte of a packed record. Each flag either records a boolean or
        /// marks that an optional value follows. A value of 0 means hidden, not collapsed, no
        /// outline, an explicit size, and no style or format.
        /// </summary>
        private enum StoreOptions
        {
            IsDefault = 0,
            IsVisible = 0x01,
            IsCollapsed = 0x02,
            HasOutline = 0x04,
            IsDefaultSize = 0x08,
            HasStyle = 0x10,
            HasFormat = 0x20
        }

        /// <summary>
        /// Sets an explicit size; the row or column is visible, not collapsed, and has outline,
        /// style and format of 0.
        /// </summary>
        public AthenaRowColumn(int size)
        {
            _IsCollapsed = false;
            _IsVisible = true;
            _Outline = 0;
            _Size = size;
            _IsDefaultSize = false;
            _IsInited = true;
        }

        /// <summary>
        /// Default-size variant: _Size stays 0 and IsDefaultSize is true, so ToBytes writes no
        /// size.
        /// </summary>
        public AthenaRowColumn()
        {
            _IsCollapsed = false;
            _IsVisible = true;
            _Outline = 0;
            _IsDefaultSize = true;
            _IsInited = true;
        }

        /// <summary>
        /// Keeps the packed bytes undecoded; the first property access runs Init.
        /// </summary>
        public AthenaRowColumn(byte[] data)
        {
            _IsInited = false;
            _data = data;
        }

        /// <summary>
        /// A record that has not been decoded counts as non-default and is not decoded here. Only
        /// size, style, outline, visibility and format are compared.
        /// </summary>
        internal bool IsDefault(int defaultSize)
        {
            if (!_IsInited) return false;

            if (_Size != defaultSize) return false;
            if (_Style != 0) return false;
            if (_Outline != 0) return false;
            if (!_IsVisible) return false;
            if (_Format != 0) return false;

            return true;
        }

        /// <summary>
        /// Decodes in the order ToBytes writes: the flag byte, then an outline byte, an Int16 size
        /// unless default-sized, an Int16 style, and an Int16 format. Each optional part is read
        /// only if its flag is set. Example: flags 0x11 followed by a size and a style give a
        /// visible row with that size and style, and outline and format of 0.
        /// </summary>
        private void Init()
        {
            if (_IsInited) return;

            System.IO.BinaryReader br = new System.IO.BinaryReader(new System.IO.MemoryStream(_data));
            StoreOptions so = (StoreOptions)br.ReadByte();
            _IsVisible = ((so & StoreOptions.IsVisible) != 0);
            _IsCollapsed = ((so & StoreOptions.IsCollapsed) != 0);
            if (((so & StoreOptions.HasOutline) != 0)) _Outline = br.ReadByte();
                _IsDefaultSize = ((so & StoreOptions.IsDefaultSize) != 0);
            if (!_IsDefaultSize) _Size = br.ReadInt16();
            if (((so & StoreOptions.HasStyle) != 0)) _Style = br.ReadInt16();
            if (((so & StoreOptions.HasFormat) != 0)) _Format = br.ReadInt16();

            // Once the buffer is dropped, ToBytes re-encodes from the fields.
            _data = null;
            _IsInited = true;
        }

        /// <summary>
        /// An undecoded record is returned as its original bytes.
        /// </summary>
        internal byte[] ToBytes()
        {
            if (!_IsInited) return _data;

            System.IO.MemoryStream ms = new System.IO.MemoryStream();
            System.IO.BinaryWriter bw = new System.IO.BinaryWriter(ms);

            StoreOptions o = StoreOptions.IsDefault;

            // A placeholder for the flag byte, whose value is only known after the optional parts
            // are written.
            bw.Write((byte)0); //Store for later

            if (_IsVisible) o |= StoreOptions.IsVisible;

            if (_IsCollapsed) o |= StoreOptions.IsCollapsed;

            // Outline is stored as one byte, so only values up to 255 round-trip. Zero or negative
            // values are not stored and read back as 0.
            if (_Outline > 0)
            {
                o |= StoreOptions.HasOutline;
                bw.Write((byte)_Outline);
            }

            if (_IsDefaultSize)
            {
                o |= StoreOptions.IsDefaultSize;
            }
            else
            {
                bw.Write((short)_Size);
            }

            // Only positive style and format values are written as Int16; any other value reads
            // back as 0.
            if (_Style > 0)
            {
                o |= StoreOptions.HasStyle;
                bw.Write((short)_Style);
            }

            if (_Format > 0)
            {
                o |= StoreOptions.HasFormat;
                bw.Write((short)_Format);
            }

            // Rewinds and overwrites the placeholder with the final flags. ToArray returns the
            // whole stream whatever its position.
            bw.BaseStream.Position = 0;
            bw.Write((byte)o);

            return ms.ToArray();
        }

        public int Format
        {
            get
            {
                this.Init();
                return _Format;
            }
            set
            {
                this.Init();
                _Format = value;
            }
        }

        public int Style
        {
            get
            {
                this.Init();
                return _Style;
            }
            set
            {
                this.Init();
                _Style = value;
            }
        }

        public bool IsDefaultSize
        {
            get
            {
                Init();
                return _IsDefaultSize;
            }
        }

        public int Size
        {
            get
            {
                this.Init();
                return _Size;
            }
            set
            {
                this.Init();
                // Any assigned size, even one equal to the default, clears the default-size flag,
                // so the size is then written explicitly.
                _Size = value;
                _IsDefaultSize = false;
            }
        }

        public int Outline
        {
            get
            {
                this.Init();
                return _Outline;
            }
            set
            {
                this.Init();
                _Outline = value;
            }
        }

        public bool IsVisible
        {
            get
            {
                Init();
                return _IsVisible;
            }
            set
            {
                Init();
                _IsVisible = value;
            }
        }

        public bool IsCollapsed
        {
            get
            {
                Init();
                return _IsCollapsed;
            }
            set
            {
                Init();
                _IsCollapsed = value;
            }
        }
    }
}
