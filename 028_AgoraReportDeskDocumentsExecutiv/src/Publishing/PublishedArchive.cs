/*
 * Holds the publishing setup. PublishingOptions carries the publish flags and a list of
 * PublishedArchive objects, and each archive owns a tree of PublishedSheet nodes. SaveToBuffer
 * writes the flags and every archive's sheets as XML. LoadFromXML reads that XML back, finding
 * archives by SID and sheets by sheet id plus named range number, and restores their Published and
 * Placeholder flags, so the archive and sheet tree must already be built with Add before loading.
 * PublishedArchive also decodes two csScript buffers: one into ExecutiveDrillProfile entries that
 * ToDrillProfile turns into ReportDeskDrillProfile objects, and one into ExecutivePrompt entries
 * looked up with PromptFind.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

using Agora.Engine;

using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents.DrillThrough;
using Agora.ReportDesk.Documents.Publishing;

namespace Agora.ReportDesk.Documents.Executive.Publishing
{
    /// <summary>
    /// Represents an information-only Drill Profile used when publishing.
    /// </summary>
    internal class ExecutiveDrillProfile
    {
        /// <summary>
        /// Set from the PMainStaticMenu entry of the Main block when decoding, and copied to the
        /// drill profile's IsStatic.
        /// </summary>
        private bool _isStatic;
        /// <summary>
        /// Raw number from the QueryMode entry; ToDrillProfile casts it straight to
        /// csDtoQuery.LS_QUERY_MODE with no range check, so any number passes through as an enum
        /// value.
        /// </summary>
        private int _queryMode;
        private short _styleIndex;
        /// <summary>
        /// Read from the SupZeroRow entry of the Options block and copied to IsSuppressZeroRows.
        /// </summary>
        private bool _supressZeroRows;
        /// <summary>
        /// Read from the Headers.OutEnabled entry and copied to IsOutputTableNames, so the script
        /// name, the field name and the target name all differ.
        /// </summary>
        private bool _outputTableHeaders;
        /// <summary>
        /// Read from the Captions.OutEnabled entry and copied to IsOutputDataItemNames.
        /// </summary>
        private bool _outputDataItems;
        private string _title = "";
        /// <summary>
        /// A profile without a PMainModifiedDate entry keeps the time the object was created, and
        /// ToDrillProfile uses that time as both first and last use.
        /// </summary>
        private DateTime _modifiedDate = DateTime.Now;
        private string _productCode = "";
        private string _tableCode = "";
        /// <summary>
        /// One entry per CodePath found inside a Filters item, in script order, with duplicates
        /// kept.
        /// </summary>
        private List<string> _filterCodePaths = new List<string>();
        /// <summary>
        /// One entry per Item in the Outputs block; each entry is added as soon as its Item opens.
        /// </summary>
        private List<ExecutiveDrillProfileOutput> _outputs = new List<ExecutiveDrillProfileOutput>();

        /// <summary>
        /// When non-empty, this replaces Title as the profile title in ToDrillProfile.
        /// </summary>
        private string _description = "";

        public ExecutiveDrillProfile()
        {
        }

        /// <summary>
        /// Builds a new ReportDeskDrillProfile on each call from the decoded fields. The usage
        /// count starts at zero, first and last use both take ModifiedDate, and the title, options,
        /// query filters and outputs are filled in by the steps below.
        /// </summary>
        public ReportDeskDrillProfile ToDrillProfile()
        {
            ReportDeskDrillProfile profile = new ReportDeskDrillProfile();

            profile.IsStatic = this._isStatic;
            profile.LastUsed = _modifiedDate;
            profile.FirstUsed = _modifiedDate;
            profile.UsageCount = 0;

            // A non-empty Description wins over Title: Title "Sales" with Description "" gives
            // "Sales", while Description "Q1 sales" gives "Q1 sales". Only the exact empty string
            // falls back, so a null Description set through the property becomes a null title.
            if (this._description == "")
            {
                profile.Title = this._title;
            }
            else
            {
                profile.Title = this._description;
            }

            profile.Options = new ReportDeskDrillOptions();
            profile.Options.IsSuppressZeroRows = this._supressZeroRows;
            profile.Options.IsOutputTableNames = this._outputTableHeaders;
            profile.Options.IsOutputDataItemNames = this._outputDataItems;
            // The options take the same title chosen above, so both places show the same text.
            profile.Options.Title = profile.Title;


            // The query item takes the product and table codes read from the Query block.
            profile.QueryItem = new csDtoQueryItem();
            profile.QueryItem.ProductCode = this._productCode;
            profile.QueryItem.TableCode = this._tableCode;
            profile.QueryItem.QueryMode = (csDtoQuery.LS_QUERY_MODE)this._queryMode;

            for (int i = 0; i < this._filterCodePaths.Count; i++)
            {
                // Each filter code path is added with an empty second argument, in the order the
                // paths were decoded.
                profile.QueryItem.FilterList.Add(this._filterCodePaths[i], "");
            }

            csDtoQueryOutputItem item = null;
            for (int i = 0; i < this._outputs.Count; i++)
            {
                // OutputList.Add supplies the new output item, which is then filled from the
                // decoded output at the same position.
                item = profile.QueryItem.OutputList.Add();
                item.CodePath = this._outputs[i].CodePath;

                // Any negative extract type maps to IS_NONE; zero and above are cast directly, so
                // -1 gives IS_NONE and 2 gives the enum member with value 2.
                if (this._outputs[i].ExtractType < 0)
                {
                    item.ExtractType = csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE.IS_NONE;
                }
                else
                {
                    item.ExtractType = (csDtoQuery.LS_QUERY_OUTPUT_EXTRACT_TYPE)this._outputs[i].ExtractType;
                }

                // Index comes from the CodePathNo entry read by the decoder.
                item.Index = this._outputs[i].Index;
            }

            return profile;
        }

        public short StyleIndex
        {
            get { return this._styleIndex; }
            set { this._styleIndex = value; }
        }

        public bool SupressZeroRows
        {
            get { return this._supressZeroRows; }
            set { this._supressZeroRows = value; }
        }

        public bool OutputTableHeaders
        {
            get { return this._outputTableHeaders; }
            set { this._outputTableHeaders = value; }
        }

        public bool OutputDataItems
        {
            get { return this._outputDataItems; }
            set { this._outputDataItems = value; }
        }

        public string Description
        {
            get { return this._description; }
            set { this._description = value; }
        }

        public List<ExecutiveDrillProfileOutput> Outputs
        {
            get { return this._outputs; }
        }

        public List<string> FilterCodePaths
        {
            get { return this._filterCodePaths; }
        }

        public int QueryMode
        {
            get { return this._queryMode; }
            set { this._queryMode = value; }
        }

        public string TableCode
        {
            get { return this._tableCode; }
            set { this._tableCode = value; }
        }

        public string ProductCode
        {
            get { return this._productCode; }
            set { this._productCode = value; }
        }
        public bool IsStatic
        {
            get { return this._isStatic; }
            set { this._isStatic = value; }
        }
        public string Title
        {
            get { return this._title; }
            set { this._title = value; }
        }
        public DateTime ModifiedDate
        {
            get { return this._modifiedDate; }
            set { this._modifiedDate = value; }
        }
    }

    /// <summary>
    /// Represents an "Information-only" Summary Profile when publishing.
    /// </summary>
    internal class ExecutivePrompt
    {
        /// <summary>
        /// PromptFind matches against this code. The filter defaults start empty and are filled
        /// only when a Defaults block follows this prompt in the buffer.
        /// </summary>
        private string _code = "";
        private string _filterValueFrom = "";
        private string _filterValueTo = "";

        public ExecutivePrompt()
        {
        }

        public string Code
        {
            get { return _code; }
            set { _code = value; }
        }

        public string FilterFrom
        {
            get { return _filterValueFrom; }
            set { _filterValueFrom = value; }
        }

        public string FilterTo
        {
            get { return _filterValueTo; }
            set { _filterValueTo = value; }

        }
    }


    /// <summary>
    /// Definitions for files prepared by the publishing process (either 
    /// live or static publishing).
    /// </summary>
    public class PublishedArchive
    {
        /// <summary>
        /// Filled by PromptsDecode and searched by PromptFind; SaveToXML does not write it.
        /// </summary>
        List<ExecutivePrompt> _prompts = new List<ExecutivePrompt>();
        /// <summary>
        /// Filled by DecodeDrillProfiles; each call replaces the whole list.
        /// </summary>
        List<ExecutiveDrillProfile> _drillProfiles = new List<ExecutiveDrillProfile>();

        internal List<ExecutiveDrillProfile> DrillProfiles
        {
            get { return this._drillProfiles; }
        }

        /// <summary>
        /// Parses a csScript buffer in which a block opens with an entry and closes with a later
        /// entry of the same code; for DrillProfile, Main and Query the closing entry has the value
        /// "&lt;". A profile is created at the opening DrillProfile entry and added to the list
        /// only at its closing entry, so a profile whose block never closes is dropped. Main and
        /// Query are read by inner loops that stop on their closing entry, and Filters, Outputs and
        /// Options nest inside Query.
        /// </summary>
        internal void DecodeDrillProfiles(string buffer)
        {
            try
            {
                // Cleared first so every call starts from an empty list, including the early
                // return for an empty buffer.
                this._drillProfiles.Clear();

                // Only the exact empty string returns early here.
                if (buffer == "")
                {
                    return;
                }

                csScript script = new csScript();
                bool txs = true;
                // Start takes the buffer and the flag by reference and prepares the reader; the
                // entries are then walked with Code, Value, MoveNext and EOF.
                script.Start(ref buffer, ref txs);

                // Every later case writes through these two references, so a Main or Query block
                // that comes before any DrillProfile opening throws, and the catch empties the
                // list.
                ExecutiveDrillProfile profile = null;
                ExecutiveDrillProfileOutput output = null;

                bool found = false;
                while (!script.EOF())
                {
                    switch (script.Code)
                    {
                        case "DrillProfile":
                            // Value is cast to string, so a DrillProfile entry whose value is not
                            // a string throws and ends decoding through the catch. The "<" value
                            // marks the end of the block and commits the current profile.
                            if (((string)script.Value) == "<")
                            {
                                this._drillProfiles.Add(profile);
                            }
                            else
                            {
                                // Any other value opens a new profile, and an earlier profile that
                                // was never closed is discarded.
                                profile = new ExecutiveDrillProfile();
                            }
                            break;
                        case "Main":
                            found = false;
                            // The inner loop starts on the opening Main entry itself; its value is
                            // not "<", so it falls through to MoveNext. On the closing entry,
                            // continue leaves the loop without moving, and the outer MoveNext
                            // steps past that entry.
                            while (!script.EOF() && !found)
                            {
                                switch (script.Code)
                                {
                                    case "PMainTitleCode":
                                        profile.Title = ((string)script.Value);
                                        break;
                                    case "PMainModifiedDate":
                                        // These casts unbox, so Value must already hold a DateTime
                                        // here, a bool for PMainStaticMenu and an int for
                                        // QueryMode; any other boxed type throws and the whole
                                        // decode is discarded.
                                        profile.ModifiedDate = (DateTime)script.Value;
                                        break;
                                    case "PMainStaticMenu":
                                        profile.IsStatic = (bool)script.Value;
                                        break;
                                    case "Main":
                                        if (((string)script.Value) == "<")
                                        {
                                            found = true;
                                            continue;
                                        }
                                        break;
                                }

                                script.MoveNext();
                            }
                            break;
                        case "Query":
                            found = false;
                            // Same scan as Main, but each nested section resets found to false, so
                            // the Query loop keeps going until its own closing entry.
                            while (!script.EOF() && !found)
                            {
                                switch (script.Code)
                                {
                                    case "ProductCode":
                                        profile.ProductCode = ((string)script.Value);
                                        break;
                                    case "TableCode":
                                        profile.TableCode = ((string)script.Value);
                                        break;
                                    case "QueryMode":
                                        profile.QueryMode = ((int)script.Value);
                                        break;
                                    case "Query":
                                        if (((string)script.Value) == "<")
                                        {
                                            found = true;
                                            continue;
                                        }
                                        break;
                                    // Steps off the opening Filters entry first. Unlike Main and
                                    // Query, the nested loops end on any entry with the matching
                                    // code whatever its value, so the next Filters or Item entry
                                    // is taken as the close.
                                    case "Filters":
                                        script.MoveNext();
                                        found = false;
                                        while (!script.EOF() && !found)
                                        {
                                            switch (script.Code)
                                            {
                                                // Each item contributes every CodePath it contains,
                                                // so an item with two CodePath entries adds two
                                                // filter paths.
                                                case "Item":
                                                    script.MoveNext();
                                                    found = false;
                                                    while (!script.EOF() && !found)
                                                    {
                                                        switch (script.Code)
                                                        {
                                                            case "CodePath":
                                                                profile.FilterCodePaths.Add((string)script.Value);
                                                                break;
                                                            case "Item":
                                                                found = true;
                                                                continue;
                                                        }

                                                        script.MoveNext();
                                                    }
                                                    // Reset so the Filters loop continues after an item;
                                                    // the MoveNext after the switch then steps past the
                                                    // closing Item entry.
                                                    found = false;
                                                    break;
                                                case "Filters":
                                                    found = true;
                                                    continue;
                                            }

                                            script.MoveNext();
                                        }
                                        // Reset so the enclosing Query loop does not stop; the
                                        // MoveNext after the Query switch steps past the closing
                                        // Filters entry.
                                        found = false;
                                        break;
                                    case "Outputs":
                                        script.MoveNext();
                                        found = false;
                                        while (!script.EOF() && !found)
                                        {
                                            switch (script.Code)
                                            {
                                                case "Item":
                                                    // The output is added to the profile before its
                                                    // fields are read, so an output block cut short by
                                                    // the end of the buffer still appears, holding the
                                                    // fields read so far.
                                                    output = new ExecutiveDrillProfileOutput();
                                                    profile.Outputs.Add(output);
                                                    script.MoveNext();
                                                    found = false;
                                                    while (!script.EOF() && !found)
                                                    {
                                                        switch (script.Code)
                                                        {
                                                            case "CodePath":
                                                                output.CodePath = ((string)script.Value);
                                                                break;
                                                            case "CodePathNo":
                                                                // CodePathNo and SortOrder must be boxed Int16
                                                                // values, and a boxed int here fails the unboxing
                                                                // cast. ExtractType, by contrast, must be a boxed
                                                                // int.
                                                                output.Index = (Int16)script.Value;
                                                                break;
                                                            case "ExtractType":
                                                                output.ExtractType = ((int)script.Value);
                                                                break;
                                                            case "SortOrder":
                                                                output.SortOrder = ((Int16)script.Value);
                                                                break;
                                                            case "Item":
                                                                found = true;
                                                                continue;
                                                        }

                                                        script.MoveNext();
                                                    }
                                                    found = false;
                                                    break;
                                                case "Outputs":
                                                    found = true;
                                                    continue;
                                            }

                                            script.MoveNext();
                                        }
                                        found = false;
                                        break;
                                    // Options is read as part of the Query block; the Description
                                    // it carries later overrides the title in ToDrillProfile.
                                    case "Options":
                                        script.MoveNext();
                                        found = false;
                                        while (!script.EOF() && !found)
                                        {
                                            switch (script.Code)
                                            {
                                                case "StyleIndex":
                                                    profile.StyleIndex = (Int16)script.Value;
                                                    break;
                                                case "SupZeroRow":
                                                    profile.SupressZeroRows = ((bool)script.Value);
                                                    break;
                                                case "Headers.OutEnabled":
                                                    profile.OutputTableHeaders = ((bool)script.Value);
                                                    break;
                                                case "Captions.OutEnabled":
                                                    profile.OutputDataItems = ((bool)script.Value);
                                                    break;
                                                case "Description":
                                                    profile.Description = ((string)script.Value);
                                                    break;
                                                case "Options":
                                                    found = true;
                                                    continue;
                                            }

                                            script.MoveNext();
                                        }
                                        found = false;
                                        break;
                                }
                                // Advances the Query loop. The continue skips this line on the
                                // closing Query entry, and the outer MoveNext takes that step
                                // instead.
                                script.MoveNext();
                            }
                            break;
                    }
                    // Moves past the entry just handled, including closing entries left current by
                    // the inner loops and any code that no case matches.
                    script.MoveNext();
                }
            }
            catch (Exception)
            {
                // Any failure, such as a cast of an unexpected value type or a missing profile,
                // leaves no profiles at all rather than a partial list.
                this._drillProfiles.Clear();
            }
        }

        /// <summary>
        /// Returns the first prompt whose code equals the argument either as is or wrapped as "=("
        /// code ")". A prompt coded REGION matches "REGION" and "=(REGION)" but not "(REGION)".
        /// Returns null when none match, including when no prompts were decoded.
        /// </summary>
        internal ExecutivePrompt PromptFind(string code)
        {
            for (int i = 0; i < this._prompts.Count; i++)
            {
                if (this._prompts[i].Code == code || ("=(" + this._prompts[i].Code + ")" == code))
                {
                    return this._prompts[i];
                }
            }
            return null;
        }

        /// <summary>
        /// Parses a csScript buffer whose block codes end in "&gt;" to open and "&lt;" to close,
        /// such as "Prompt&gt;" and "Prompt&lt;". Main, Alchemy and Check blocks are skipped whole,
        /// Prompt blocks create a prompt and take its Code, and Defaults blocks fill the filter
        /// values of the most recent prompt. Nothing is caught, so a cast failure or a Defaults
        /// block before any Prompt throws to the caller, and the prompts decoded so far stay in the
        /// list.
        /// </summary>
        internal void PromptsDecode(string buffer)
        {
            this._prompts.Clear();

            if (buffer == "")
            {
                return;
            }

            // Same reader setup as DecodeDrillProfiles.
            csScript script = new csScript();
            bool txs = true;
            script.Start(ref buffer, ref txs);

            ExecutivePrompt prompt = null;
            bool found = false;

            while (!script.EOF())
            {
                switch (script.Code)
                {
                    case "Main>":
                        found = false;
                        // Moves forward until the closing code or the end of the buffer; the
                        // closing entry is left current, and the outer MoveNext steps past it.
                        while (script.Code != "Main<")
                        {
                            script.MoveNext();
                            if (script.EOF() || found)
                            {
                                break;
                            }
                        }
                        break;
                    case "Prompt>":
                        // Added at once, so a prompt block cut short by the end of the buffer is
                        // still listed, with an empty code if none was read.
                        prompt = new ExecutivePrompt();
                        this._prompts.Add(prompt);

                        found = false;
                        while (script.Code != "Prompt<")
                        {
                            switch (script.Code)
                            {
                                case "Code":
                                    // If a block holds several Code entries, the last one wins.
                                    prompt.Code = ((string)script.Value);
                                    break;
                            }

                            script.MoveNext();
                            if (script.EOF() || found)
                            {
                                break;
                            }
                        }
                        break;
                    case "Alchemy>":
                        found = false;
                        while (script.Code != "Alchemy<")
                        {
                            script.MoveNext();

                            if (script.EOF() || found)
                            {
                                break;
                            }
                        }
                        break;
                    // Defaults write to the prompt created most recently, so they belong to
                    // whichever Prompt block came before them in the buffer.
                    case "Defaults>":
                        found = false;
                        while (script.Code != "Defaults<")
                        {
                            switch (script.Code)
                            {
                                // FilterValue1 sets both bounds and FilterValue2 then overrides
                                // the upper one. Values "A" then "Z" give From "A" and To "Z"; "A"
                                // alone gives "A" to "A". If FilterValue2 comes first, the later
                                // FilterValue1 overwrites To again.
                                case "FilterValue1":
                                    prompt.FilterFrom = ((string)script.Value);
                                    prompt.FilterTo = ((string)script.Value);
                                    break;
                                case "FilterValue2":
                                    prompt.FilterTo = ((string)script.Value);
                                    break;
                            }
                            script.MoveNext();

                            if (script.EOF() || found)
                            {
                                break;
                            }
                        }
                        break;
                    case "Check>":
                        found = false;
                        while (script.Code != "Check<")
                        {
                            script.MoveNext();

                            if (script.EOF() || found)
                            {
                                break;
                            }
                        }
                        break;
                }
                // Steps past the closing entry of the block just handled, or past any entry
                // outside a known block.
                script.MoveNext();
            }
        }

        /// <summary>
        /// Indicates that once this archive has been opened with Vision Executive,
        /// it will add a temporary file placeholder if needed.
        /// </summary>
        bool _placeHolder;
        
        public bool PlaceHolder
        {
            get { return this._placeHolder; }
            set { this._placeHolder = value; }
        }

        /// <summary>
        /// Identifies the archive: SaveToXML writes it as ArchiveID, and PublishingOptions.Find
        /// compares it exactly when loading.
        /// </summary>
        string _sid = "";

        public string SID
        {
            get { return this._sid; }
            set { this._sid = value; }
        }

        string _description = "";

        public string Description
        {
            get { return this._description; }
            set { this._description = value; }
        }

        /// <summary>
        /// Top-level components; each may own further components, which SetPublished and
        /// SetPlaceHolder search recursively.
        /// </summary>
        List<PublishedSheet> _children = new List<PublishedSheet>();

        public int Count
        {
            get { return this._children.Count; }
        }

        public PublishedSheet this[int index]
        {
            get { return this._children[index]; }
        }

        public void Clear()
        {
            this._children.Clear();
        }

        public void Add(PublishedSheet child)
        {
            this._children.Add(child);
        }

        /// <summary>
        /// Writes ArchiveID, then each component's elements one after another with no wrapping
        /// element per component, so the nesting is not recorded. Loading relies on each SheetID
        /// coming before its own flags. The caller supplies the enclosing Archive element.
        /// </summary>
        public void SaveToXML(XmlTextWriter w)
        {
            w.WriteStartElement("ArchiveID");
            w.WriteString(this._sid);
            w.WriteEndElement();

            for (int i = 0; i < this.Count; i++)
            {
                this[i].SaveToXML(w);
            }
        }

        /// <summary>
        /// Searches the components depth first and sets the flag on the first one whose key equals
        /// sheetID, then returns true; returns false if none match. The key is SheetID with
        /// NamedRangeID appended for named ranges, so sheet "S1" with range 3 has key "S13" and a
        /// plain sheet "S1" has key "S1".
        /// </summary>
        public bool SetPlaceHolder(string sheetID, bool flag)
        {
            for (int i = 0; i < this.Count; i++)
            {
                // Checks this component before descending into its children, so within one branch
                // a match at a shallower level is taken before any deeper one.
                if ((this[i].SheetID + ((this[i].IsNamedRange == true) ? ("" + this[i].NamedRangeID) : "")) == sheetID)
                {
                    this[i].PlaceHolder = flag;
                    return true;
                }
                else if (this[i].SetPlaceHolder(sheetID, flag) == true)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Same depth-first search and key as SetPlaceHolder, setting Published instead.
        /// </summary>
        public bool SetPublished(string sheetID, bool flag)
        {
            for (int i = 0; i < this.Count; i++)
            {
                if ((this[i].SheetID + ((this[i].IsNamedRange == true) ? ("" + this[i].NamedRangeID) : "")) == sheetID)
                {
                    this[i].Published = flag;
                    return true;
                }
                else if (this[i].SetPublished(sheetID, flag) == true)
                {
                    return true;
                }
            }
            return false;
        }
    }

    /// <summary>
    /// Represents a component of an archive that is either a sheet, a cube or a chart.
    /// </summary>
    public class PublishedSheet
    {
        /// <summary>
        /// One mask per security level, nine levels by default, all zero until a mask is assigned.
        /// </summary>
        int[] _defaultSecMask = new int[9];
        /// <summary>
        /// Becomes true only through the DefaultSecMask setter; changing elements of the array the
        /// getter returns leaves it false.
        /// </summary>
        bool _defaultSecMaskValid;

        /// <summary>
        /// Retrieves the array of the default security mask settings
        /// for the publish item.  Each index of the array corresponds
        /// to a security level (index 0 is for level 0, index 1 is for level 1
        /// etc.).  The value of the index is the mask that prevents security levels
        /// higher than the one specified from seeing the cell.  e.g. For a row
        /// item marked as only being visible by level 0 people, then the value should
        /// be all 0's.  For a row item that all levels can see, the value should be all 1's.
        /// </summary>
        public int[] DefaultSecMask
        {
            get { return this._defaultSecMask; }
            // Keeps the caller's array reference rather than a copy, so later changes to that
            // array show here. Assigning any array, even one of another length, marks the mask
            // valid.
            set { this._defaultSecMask = value; this._defaultSecMaskValid = true; }
        }

        public bool DefaultSecMaskValid
        {
            get { return this._defaultSecMaskValid; }
        }

        string _cubeQueryBuffer = "";

        public string CubeQueryBuffer
        {
            get { return this._cubeQueryBuffer; }
            set { this._cubeQueryBuffer = value; }
        }

        #region Output (sheet storage) media mask manipulation
        // These differ from the setup options because they include the
        // "cube" option, which is not valid in the setup options.
        enum VisionExecSheetVisibleBitMasks
        {
            Worksheet = 0x00000001,
            Document = 0x00000002,
            Chart = 0x00000004,
            Cube = 0x00000008
        }

        /// <summary>
        /// Bit set built from the VisionExecSheetVisibleBitMasks values; for example, 9 (0x1 + 0x8)
        /// reports a worksheet and a cube but no document.
        /// </summary>
        int _outputMedia;

        public int OutputMedia
        {
            get { return this._outputMedia; }
            set { this._outputMedia = value; }
        }

        public bool OutputWorksheet
        {
            get
            {
                // Each of these properties tests one bit; since every mask is a single low bit,
                // any nonzero result is positive.
                return (this._outputMedia & (int)VisionExecSheetVisibleBitMasks.Worksheet) > 0;
            }
        }

        public bool OutputCube
        {
            get
            {
                return (this._outputMedia & (int)VisionExecSheetVisibleBitMasks.Cube) > 0;
            }
        }

        public bool OutputDocument
        {
            get
            {
                return (this._outputMedia & (int)VisionExecSheetVisibleBitMasks.Document) > 0;
            }
        }

        public bool OutputChart
        {
            get
            {
                return false;
            }
        }
        #endregion

        /// <summary>
        /// Indicates that this should be sent to the client as the specified named
        /// filew without compression.  When the file is loaded it will be loaded under
        /// this name.
        /// </summary>
        bool _placeHolder;

        public bool PlaceHolder
        {
            get { return this._placeHolder; }
            set { this._placeHolder = value; }
        }


        /// <summary>
        /// Identifies whether the component was placed in the final
        /// archive.
        /// </summary>
        bool _published;

        public bool Published
        {
            get { return this._published; }
            set { this._published = value; }
        }

        /// <summary>
        /// Identifies the parent archive for this object.
        /// </summary>
        PublishedArchive _archive;

        public PublishedArchive Archive
        {
            get { return this._archive; }
            set { this._archive = value; }
        }

        /// <summary>
        /// Identifies the parent component for this object.
        /// </summary>
        PublishedSheet _parent;

        public PublishedSheet Parent
        {
            get { return this._parent; }
            set { this._parent = value; }
        }

        /// <summary>
        /// Child components, searched by SetPublished and SetPlaceHolder and written after this
        /// component by SaveToXML.
        /// </summary>
        List<PublishedSheet> _children = new List<PublishedSheet>();

        public int Count
        {
            get { return this._children.Count; }
        }

        public PublishedSheet this[int index]
        {
            get { return this._children[index]; }
        }

        public void Clear()
        {
            this._children.Clear();
        }

        public void Add(PublishedSheet child)
        {
            this._children.Add(child);
        }


        string _sheetID = "";

        /// <summary>
        /// Gets/Sets the unique ID of the script that is
        /// true for this lisitng.  If the sheet was not scripted,
        /// then this should be set to the sheet filename.
        /// </summary>
        public string SheetID
        {
            get { return this._sheetID; }
            set { this._sheetID = value; }
        }

        /// <summary>
        /// Identifies the number of the named range, if it IsNamedRange is true.
        /// </summary>
        int _namedRangedID;

        public int NamedRangeID
        {
            get { return this._namedRangedID; }
            set { this._namedRangedID = value; }
        }

        /// <summary>
        /// Gets/Sets a flag identifying whether this is a named range item
        /// from a sheet, or the whole sheet.
        /// </summary>
        bool _isNamedRanged;

        public bool IsNamedRange
        {
            get { return this._isNamedRanged; }
            set { this._isNamedRanged = value; }
        }

        VisionExecutiveSheetCategory _sheetCategory = VisionExecutiveSheetCategory.PrimarySheet;

        public VisionExecutiveSheetCategory SheetCategory
        {
            get { return this._sheetCategory; }
            set { this._sheetCategory = value; }
        }

        string _description = "";

        public string Description
        {
            get { return this._description; }
            set { this._description = value; }
        }

        /// <summary>
        /// Searches only below this component, depth first, using the same SheetID plus
        /// NamedRangeID key as PublishedArchive; the parent checks this component's own key.
        /// </summary>
        public bool SetPublished(string sheetID, bool flag)
        {
            for (int i = 0; i < this.Count; i++)
            {
                if ((this[i].SheetID + ((this[i].IsNamedRange == true) ? ("" + this[i].NamedRangeID) : "")) == sheetID)
                {
                    this[i].Published = flag;
                    return true;
                }
                else if (this[i].SetPublished(sheetID, flag) == true)
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Mirror of SetPublished that sets PlaceHolder instead; returns false when no descendant
        /// key matches.
        /// </summary>
        public bool SetPlaceHolder(string sheetID, bool flag)
        {
            for (int i = 0; i < this.Count; i++)
            {
                if ((this[i].SheetID + ((this[i].IsNamedRange == true) ? ("" + this[i].NamedRangeID) : "")) == sheetID)
                {
                    this[i].PlaceHolder = flag;
                    return true;
                }
                else if (this[i].SetPlaceHolder(sheetID, flag) == true)
                {
                    return true;
                }
            }
            return false;
        }

        public void SaveToXML(XmlTextWriter w)
        {
            w.WriteStartElement("SheetID");
            // Written with the same composite key that the Set methods compare, so LoadFromXML can
            // pass it back unchanged.
            w.WriteString(this._sheetID
                + ((this._isNamedRanged == true) ? ("" + this._namedRangedID) : ""));
            w.WriteEndElement();

            w.WriteStartElement("SheetPublished");
            // Concatenating a bool yields "True" or "False", which bool.TryParse in LoadFromXML
            // reads back.
            w.WriteString("" + this._published);
            w.WriteEndElement();

            w.WriteStartElement("Placeholder");
            w.WriteString("" + this._placeHolder);
            w.WriteEndElement();

            // Children follow their parent in the same flat sequence, each with its own SheetID
            // before its flags.
            for (int i = 0; i < this.Count; i++)
            {
                this[i].SaveToXML(w);
            }
        }
    }

    /// <summary>
    /// Represents the options specified when performing 
    /// the publish of the snapshot files to the Vision Executive
    /// server.
    /// </summary>
    public class PublishingOptions : ReportDeskPublishingOptions
    {
        /// <summary>
        /// These defaults survive loading only when the matching element is absent or empty; a
        /// value that is present but cannot be parsed sets the field to false.
        /// </summary>
        bool _publishEverySheet = true;
        bool _publishEveryNamedRange = true;

        string _tempDirectory = "";

        bool _showRowHeaders;
        bool _showColumnHeaders;
        bool _publishHeaders = true;
        bool _publishFooters = true;

        bool _allowExpandCollapse = true;

        bool _enableDrillThrough;

        bool _publishLive;
        bool _publishStatic;
        bool _isLivePublishAllowed;

        /// <summary>
        /// Archives in the order added; Find returns positions in this list.
        /// </summary>
        List<PublishedArchive> _archives = new List<PublishedArchive>();

        int _totalCount;
        int _archiveCount;

        String _liveSelectionList = "";

        /// <summary>
        /// Every setting here starts from its field initialiser; defaultSettings is only passed to
        /// the base class.
        /// </summary>
        public PublishingOptions(ReportDeskDefaultSettings defaultSettings)
            : base(defaultSettings)
        {
        }

        /// <summary>
        /// Retrieves the flag indicating whether this connection has the ability
        /// to initiate a live publish on Vision Executive.
        /// </summary>
        public bool IsLivePublishAllowed
        {
            get { return this._isLivePublishAllowed; }
            set { this._isLivePublishAllowed = value; }
        }

        public String LiveSelectionList
        {
            get { return this._liveSelectionList; }
            set { this._liveSelectionList = value; }
        }

        /// <summary>
        /// Indicates whether to publish this task as a live Vision Executive
        /// object, that can be viewed at any time.
        /// </summary>
        public bool PublishLive
        {
            get { return this._publishLive; }
            set { this._publishLive = value; }
        }

        /// <summary>
        /// Indicates whether to publish this task as a static Vision Executive
        /// object, that is a snapshot of the data.
        /// </summary>
        public bool PublishStatic
        {
            get { return this._publishStatic; }
            set { this._publishStatic = value; }
        }

        /// <summary>
        /// Gets/Sets the number of items to publish.  This is communicated
        /// back via the paramater block to the server function that will
        /// later NVC resource the user.
        /// </summary>
        public int TotalCount
        {
            get { return this._totalCount; }
            set { this._totalCount = value; }
        }

        public int ArchiveCount
        {
            get { return this._archiveCount; }
            set { this._archiveCount = value; }
        }

        public bool PublishEverySheet
        {
            get { return this._publishEverySheet; }
            set { this._publishEverySheet = value; }
        }

        public bool PublishEveryNamedRange
        {
            get { return this._publishEveryNamedRange; }
            set { this._publishEveryNamedRange = value; }
        }

        public string TempDirectory
        {
            get { return this._tempDirectory; }
            set { this._tempDirectory = value; }
        }

        public bool ShowRowHeaders
        {
            get { return this._showRowHeaders; }
            set { this._showRowHeaders = value; }
        }

        public bool ShowColumnHeaders
        {
            get { return this._showColumnHeaders; }
            set { this._showColumnHeaders = value; }
        }

        public bool PublishHeaders
        {
            get { return this._publishHeaders; }
            set { this._publishHeaders = value; }
        }

        public bool PublishFooters
        {
            get { return this._publishFooters; }
            set { this._publishFooters = value; }
        }


        public bool AllowExpandCollapse
        {
            get { return this._allowExpandCollapse; }
            set { this._allowExpandCollapse = value; }
        }


        public bool EnableDrillThrough
        {
            get { return this._enableDrillThrough; }
            set { this._enableDrillThrough = value; }
        }


        public int Count
        {
            get { return this._archives.Count; }
        }

        public PublishedArchive this[int index]
        {
            get { return this._archives[index]; }
        }

        public void Clear()
        {
            this._archives.Clear();
        }

        public void Add(PublishedArchive archive)
        {
            this._archives.Add(archive);
        }

        /// <summary>
        /// Serialises the options to an XML string with root PublishOptions and no XML declaration.
        /// PublishLive and PublishStatic are written as Yes or No, the other flags as True or
        /// False. The page break counts come from the base class, and each archive is wrapped in
        /// its own Archive element.
        /// </summary>
        public override string SaveToBuffer()
        {
            StringBuilder b = new StringBuilder();
            System.IO.StringWriter sw = new System.IO.StringWriter(b);

            XmlTextWriter w = new XmlTextWriter(sw);

            w.WriteStartElement("PublishOptions");

            w.WriteStartElement("PublishLive");
            w.WriteString((this._publishLive == true) ? "Yes" : "No");
            w.WriteEndElement();

            w.WriteStartElement("PublishStatic");
            w.WriteString((this._publishStatic == true) ? "Yes" : "No");
            w.WriteEndElement();

            // The live selection list is written only for live publishing; when it is absent on
            // load, the field keeps its current value.
            if (this._publishLive ==true )
            {
                w.WriteStartElement("LiveSelectionList");
                w.WriteString(this._liveSelectionList);
                // A full end element gives an explicit closing tag even for an empty list.
                w.WriteFullEndElement();
            }

            w.WriteStartElement("DrillThrough");
            w.WriteString("" + this._enableDrillThrough);
            w.WriteEndElement();

            w.WriteStartElement("PublishEverySheet");
            w.WriteString("" + this._publishEverySheet);
            w.WriteEndElement();

            w.WriteStartElement("PublishEveryNamedRange");
            w.WriteString("" + this._publishEveryNamedRange);
            w.WriteEndElement();

            w.WriteStartElement("ShowRowHeaders");
            w.WriteString("" + this._showRowHeaders);
            w.WriteEndElement();

            w.WriteStartElement("ShowColumnHeaders");
            w.WriteString("" + this._showColumnHeaders);
            w.WriteEndElement();

            w.WriteStartElement("PublishHeaders");
            w.WriteString("" + this._publishHeaders);
            w.WriteEndElement();

            w.WriteStartElement("PublishFooters");
            w.WriteString("" + this._publishFooters);
            w.WriteEndElement();

            w.WriteStartElement("RowsUntilBreak");
            w.WriteString("" + base.RowsUntilPageBreak);
            w.WriteEndElement();

            w.WriteStartElement("ColumnsUntilBreak");
            w.WriteString("" + base.ColumnsUntilPageBreak);
            w.WriteEndElement();

            // Each archive writes its ArchiveID and its components inside the Archive element, in
            // list order.
            for (int i = 0; i < this.Count; i++)
            {
                w.WriteStartElement("Archive");
                this[i].SaveToXML(w);
                w.WriteFullEndElement();
            }

            w.WriteEndElement();

            return b.ToString();
        }

        /// <summary>
        /// Reads XML written by SaveToBuffer by remembering the name of the last start element and
        /// applying each text node to the matching setting. Archive and sheet flags are only
        /// applied to objects already present. ArchiveID selects an existing archive by SID, and
        /// SheetID is remembered so that the SheetPublished and Placeholder values after it are set
        /// on that sheet through the archive's recursive search. Unknown element names are ignored.
        /// </summary>
        public void LoadFromXML(string xmlBuffer)
        {
            string el = "";
            System.IO.StringReader sr = new System.IO.StringReader(xmlBuffer);
            XmlTextReader r = new XmlTextReader(sr);
            // With no resolver, external references in the XML are not fetched.
            r.XmlResolver = null;
            // Stays -1 until an ArchiveID matches, then keeps the last matched archive for later
            // elements. An unmatched ArchiveID resets it to -1, so the flags that follow are
            // ignored.
            int archiveNo = -1;
            // Last SheetID seen; flags are applied to that sheet, so each SheetID must come before
            // its own SheetPublished and Placeholder.
            string sheetID = "";
            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        el = r.Name;
                        break;
                    case XmlNodeType.EndElement:
                        // Depth 0 is the end of the root element, so reading stops there and
                        // anything after it is not read.
                        if (r.Depth == 0)
                        {
                            r.Close();
                            return;
                        }
                        break;
                    // Empty elements produce no text node, so their setting keeps its current
                    // value.
                    case XmlNodeType.Text:
                        switch (el)
                        {
                            // Only the exact text "Yes" sets these true; "yes" or "True" gives
                            // false.
                            case "PublishLive":
                                this._publishLive = (r.Value == "Yes");
                                break;
                            case "PublishStatic":
                                this._publishStatic = (r.Value == "Yes");
                                break;
                            case "LiveSelectionList":
                                this._liveSelectionList = r.Value;
                                break;
                            case "DrillThrough":
                                // TryParse writes straight into the field and sets it to false
                                // when the text is not a boolean, so "maybe" turns drill-through
                                // off; "true" and "False" parse in any letter case.
                                bool.TryParse(r.Value, out this._enableDrillThrough);
                                break;
                            case "PublishEverySheet":
                                bool.TryParse(r.Value, out this._publishEverySheet);
                                break;
                            case "PublishEveryNamedRange":
                                bool.TryParse(r.Value, out this._publishEveryNamedRange);
                                break;
                            case "ShowRowHeaders":
                                bool.TryParse(r.Value, out this._showRowHeaders);
                                break;
                            case "ShowColumnHeaders":
                                bool.TryParse(r.Value, out this._showColumnHeaders);
                                break;
                            case "PublishHeaders":
                                bool.TryParse(r.Value, out this._publishHeaders);
                                break;
                            case "PublishFooters":
                                bool.TryParse(r.Value, out this._publishFooters);
                                break;
                            // The page break counts change only when the text parses as an int;
                            // otherwise the base value stays.
                            case "RowsUntilBreak":
                                int rows = 0;
                                if (int.TryParse(r.Value, out rows) == true)
                                {
                                    base.RowsUntilPageBreak = rows;
                                }
                                break;
                            case "ColumnsUntilBreak":
                                int cols = 0;
                                if (int.TryParse(r.Value, out cols) == true)
                                {
                                    base.ColumnsUntilPageBreak = cols;
                                }
                                break;
                            case "ArchiveID":
                                // Find returns -1 for an unknown SID, which makes the sheet flags
                                // that follow be skipped until another ArchiveID matches.
                                archiveNo = Find(r.Value);
                                break;
                            case "SheetID":
                                sheetID = r.Value;
                                break;
                            case "SheetPublished":
                                if (archiveNo == -1)
                                {
                                    // Inside the switch, continue moves on to the next Read, which
                                    // here does the same as break.
                                    continue;
                                }
                                bool published = false;
                                if (bool.TryParse(r.Value, out published) == true)
                                {
                                    // The result of SetPublished is not checked, so a SheetID with
                                    // no matching component is ignored.
                                    this[archiveNo].SetPublished(sheetID, published);
                                }
                                break;
                            case "Placeholder":
                                if (archiveNo != -1)
                                {
                                    bool placeHolder = false;
                                    if (bool.TryParse(r.Value, out placeHolder) == true)
                                    {
                                        this[archiveNo].SetPlaceHolder(sheetID, placeHolder);
                                    }
                                }
                                break;
                        }
                        break;
                    case XmlNodeType.Attribute:
                        break;
                }
            }
        }


        /// <summary>
        /// Finds the specified archive.
        /// </summary>
        /// <param name="archiveID"></param>
        /// <returns></returns>
        public int Find(string archiveID)
        {
            for (int i = 0; i < Count; i++)
            {
                if (this[i].SID == archiveID)
                {
                    return i;
                }
            }
            return -1;
        }
    }
}
