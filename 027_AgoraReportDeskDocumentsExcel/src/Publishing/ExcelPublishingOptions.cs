using System;
using System.Collections.Generic;
using System.Text;
using Agora.ReportDesk.Common;
using System.Xml;
using Agora.ReportDesk.Documents.Publishing;
using System.Windows.Forms;
using System.IO;
using Agora.ReportDesk.Data;

namespace Agora.ReportDesk.Documents.Excel.Publishing
{
    /// <summary>
    /// Publishing settings for a workbook, written to an XML buffer by SaveToBuffer and read back
    /// by FromBuffer.
    /// </summary>
    public class ExcelPublishingOptions : ReportDeskPublishingOptions
    {
        public static ReportDeskPublishingOptions Show( ReportDeskDefaultSettings defaultSettings, ReportDeskNode node, ReportDeskUser user, ExcelDocumentHandler doc, string lastPublishBuffer )
        {
            frmExcelPublishingOptions frm = new frmExcelPublishingOptions( defaultSettings, node, user, doc, lastPublishBuffer );
            frm.ShowDialog();
            // Options stays null when the form closes without a choice, so cancelling reaches the
            // caller as an exception rather than a null result.
            if( frm.Options == null )
            {
                throw new Exception( doc.TranslateValue( new TranslationRequest( "@PUBLISH_CANCEL" ), "Publishing Cancelled" ) );
            }
            return frm.Options;
        }

        public static ExcelPublishingOptions BuildDefault( ReportDeskDefaultSettings defaultSettings, ReportDeskNode node )
        {
            ExcelPublishingOptions options = new ExcelPublishingOptions(defaultSettings);
            options.IsPublishStatic = true;
            // Archiving is turned on by default only when the node already has children.
            options.ArchiveWorkbook = ReportDeskData.NodeHasChildren( node.NodeID );
            options.ArchiveName = "Auto Archive - " + ReportDeskCommon.MakeDatabaseSafe(ReportDeskAccess.Hint, DateTime.Now);
            options.Options.AllowCellComments = true;
            options.Options.AllowGrouping = true;
            options.Options.AllowImages = true;
            options.Options.AllowTextBoxes = true;
            options.Options.DebugMode = false;
            options.Options.UsePrintAreas = true;
            // Default options are for runs that show no dialog; static publish is on and live
            // publish is left off.
            options.AutomationMode = true;
            return options;
        }


        /// <summary>
        /// A Range To Prompt Item defines a range that will come from the user.
        /// </summary>
        public class RangeToPromptImportItem
        {
            /// <summary>
            /// The name of the sheet on which the prompt values should be put.  This is always the top left corner of the specified ranges.
            /// </summary>
            public string SheetName;
            /// <summary>
            /// The cell ref that defines the beginning of the range that the user will select.  This is sometimes the only cellref that is used if the range
            /// is only one single cell.
            /// </summary>
            public string CellFrom;
            /// <summary>
            /// The starting value.  This too is optional.  Sometimes the only value that is needed is the range start even if the target is
            /// going to be a range.
            /// </summary>
            public string ValueFrom;
            /// <summary>
            /// The last cell ref in a range of cells.  If this is not a range item, this value will be ignored.
            /// </summary>
            public string CellTo;
            /// <summary>
            /// The ending value for a range.
            /// </summary>
            public string ValueTo;
            /// <summary>
            /// Specifies whether this is a range.
            /// </summary>
            public bool IsRange;
            /// <summary>
            /// The title of the prompt window.  This may be left blank and a default title will be provided.
            /// </summary>
            public string Title;
            /// <summary>
            /// Specifies whether this range is a global range.
            /// </summary>
            public bool IsGlobal;

            /// <summary>
            /// Constructs the range prompt item from an xml reader.
            /// </summary>
            /// <param name="r">The xml reader.</param>
            /// <returns>The range prompt item.</returns>
            public static ExcelPublishingOptions.RangeToPromptImportItem FromXMLReader(XmlTextReader r)
            {
                RangeToPromptImportItem d = new RangeToPromptImportItem();
                // Stop depth is the depth the reader is at on entry; when it sits on a
                // RangeToPromptItem start tag, the item ends at the matching end tag.
                int stopDepth = r.Depth;
                if (r.Name == "RangeToPromptItem")
                {
                    stopDepth = r.Depth;
                }
                // Holds the last opened element name so that the following Text node can be
                // routed; empty elements have no Text node and leave their field unset.
                string element = "";
                while (r.Read())
                {
                    switch (r.NodeType)
                    {
                        case XmlNodeType.Element:
                            element = r.Name;
                            if (r.Name == "RangeToPromptItem")
                            {
                                // Meeting the item's start tag after the call moves the stop
                                // depth, so the reader may be placed just before the element
                                // instead of on it.
                                stopDepth = r.Depth;
                            }
                            break;
                        case XmlNodeType.Text:
                            if (element == "SheetName")
                            {
                                d.SheetName = r.Value;
                            }
                            else if (element == "IsGlobal")
                            {
                                d.IsGlobal = r.Value == "Yes";
                            }
                            else if (element == "CellFrom")
                            {
                                // IsRange is derived from which cells are present and not stored
                                // itself: CellFrom alone means one cell, and a later CellTo turns
                                // it into a range.
                                d.IsRange = false;
                                d.CellFrom = r.Value;
                            }
                            else if (element == "ValueFrom")
                            {
                                d.ValueFrom = r.Value;
                            }
                            else if (element == "ValueTo")
                            {
                                d.ValueTo = r.Value;
                            }
                            else if (element == "CellTo")
                            {
                                d.IsRange = true;
                                d.CellTo = r.Value;
                            }
                            else if (element == "Title")
                            {
                                d.Title = r.Value;
                            }
                            break;
                        case XmlNodeType.EndElement:
                            if (r.Depth == stopDepth)
                            {
                                return d;
                            }
                            break;
                        case XmlNodeType.Attribute:
                            break;
                    }
                }
                // Reached only if the input ends before the item's end tag; the partly filled item
                // is returned.
                return d;
            }

            /// <summary>
            /// Writes the range prompt item to an xmltwriter.
            /// </summary>
            /// <param name="w">The xmltwriter.</param>
            public void ToXMLBuffer(XmlTextWriter w)
            {
                w.WriteStartElement("RangeToPromptItem");

                w.WriteStartElement("SheetName");
                w.WriteString(SheetName);
                w.WriteFullEndElement();

                w.WriteStartElement("IsGlobal");
                // Booleans are stored as "Yes"/"No"; on reading, anything other than "Yes" counts
                // as false.
                w.WriteString(IsGlobal ? "Yes" : "No");
                w.WriteFullEndElement();

                w.WriteStartElement("CellFrom");
                w.WriteString(CellFrom);
                w.WriteFullEndElement();

                w.WriteStartElement("ValueFrom");
                w.WriteString(ValueFrom);
                w.WriteFullEndElement();

                // CellTo and ValueTo are written only for ranges, and their presence is what sets
                // IsRange again on load.
                if (IsRange)
                {
                    w.WriteStartElement("CellTo");
                    w.WriteString(CellTo);
                    w.WriteFullEndElement();

                    w.WriteStartElement("ValueTo");
                    w.WriteString(ValueTo);
                    w.WriteFullEndElement();
                }

                w.WriteStartElement("Title");
                w.WriteString(Title);
                w.WriteFullEndElement();

                w.WriteFullEndElement();
            }
        }


        private bool _archiveWorkbook = false;
        private bool _ignorePageBreaks = false;
        private bool _automationMode = false;
        private string _archiveName = "";
        private bool _isPublishStatic = false;
        private bool _isPublishLive = false;

        /// <summary>
        /// HTML output switches; only the ones written under StaticOptions are saved.
        /// </summary>
        OutputHTMLSheetOptions _options = new OutputHTMLSheetOptions();

        private List<string> selectedSheets = new List<string>();
        private List<string> placeholders = new List<string>();
        private List<string> namedRanges = new List<string>();
        private List<RangeToPromptImportItem> _rangesToPrompts = new List<RangeToPromptImportItem>();

        public ExcelPublishingOptions(ReportDeskDefaultSettings defaultSettings) : base(defaultSettings)
        { }

        /// <summary>
        /// Gets the ranges to prompts.
        /// </summary>
        /// <value>The ranges to prompts.</value>
        public List<RangeToPromptImportItem> RangesToPrompts
        {
            get
            {
                return _rangesToPrompts;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [automation mode].
        /// </summary>
        /// <value><c>true</c> if [automation mode]; otherwise, <c>false</c>.</value>
        public bool AutomationMode
        {
            get
            {
                return _automationMode;
            }
            set
            {
                _automationMode = value;
            }
        }

        /// <summary>
        /// Gets the options.
        /// </summary>
        /// <value>The options.</value>
        public OutputHTMLSheetOptions Options
        {
            get
            {
                return _options;
            }
        }

        /// <summary>
        /// Clears the list of selected sheets.
        /// </summary>
        public void Clear()
        {
            // Prompt ranges and flags are left as they are; only the three selection lists are
            // emptied.
            selectedSheets.Clear();
            namedRanges.Clear();
            placeholders.Clear();
        }

        /// <summary>
        /// Gets the number of named ranges selected.
        /// </summary>
        /// <value>The named range count.</value>
        public int NamedRangeCount
        {
            get
            {
                return namedRanges.Count;
            }
        }

        /// <summary>
        /// Gets the selected sheet count.
        /// </summary>
        /// <value>The selected sheet count.</value>
        public int SelectedSheetCount
        {
            get
            {
                return selectedSheets.Count;
            }
        }

        /// <summary>
        /// Gets the selected sheet name at the specified index.
        /// </summary>
        /// <param name="index">The index.</param>
        /// <returns>The sheet name.</returns>
        public string GetSelectedSheetAt(int index)
        {
            return selectedSheets[index];
        }

        /// <summary>
        /// Adds a new sheet to the list of selected sheets.
        /// </summary>
        /// <param name="sheetName">Name of the sheet.</param>
        public void AddSheet(string sheetName)
        {
            selectedSheets.Add(sheetName);
        }

        /// <summary>
        /// Determines whether [is sheet selected] [the specified sheet name].
        /// </summary>
        /// <param name="sheetName">Name of the sheet.</param>
        /// <returns>
        /// 	<c>true</c> if [is sheet selected] [the specified sheet name]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsSheetSelected(string sheetName)
        {
            return selectedSheets.Contains(sheetName);
        }

        /// <summary>
        /// Adds a stored key exactly as read from XML, already in "sheet_range" form.
        /// </summary>
        private void AddNamedRange(string value)
        {
            namedRanges.Add(value);
        }

        /// <summary>
        /// Adds a new named range to the list of selected named ranges.
        /// </summary>
        /// <param name="sheetName">Name of the sheet.</param>
        /// <param name="namedRange">The named range to add.</param>
        public void AddNamedRange( string sheetName, string namedRange )
        {
            // Named ranges are stored as "sheet_range", e.g. sheet "Data" and range "Totals"
            // become "Data_Totals"; GetNamedRangesFor splits on the same prefix.
            namedRanges.Add(sheetName + "_" + namedRange);
        }

        /// <summary>
        /// Adds a new place holder to the list of selected place holders.
        /// </summary>
        /// <param name="sheetName">Name of the sheet.</param>
        public void AddPlaceHolder(string sheetName)
        {
            // Placeholders are kept unique; sheets and named ranges are added again even when
            // already present.
            if (!placeholders.Contains(sheetName))
            {
                placeholders.Add(sheetName);
            }
        }

        /// <summary>
        /// Determines whether [is sheet a place holder] [the specified sheet name].
        /// </summary>
        /// <param name="sheetName">Name of the sheet.</param>
        /// <returns>
        /// 	<c>true</c> if [is sheet a place holder] [the specified sheet name]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsSheetAPlaceHolder(string sheetName)
        {
            return placeholders.Contains(sheetName);
        }

        /// <summary>
        /// Determines whether [is named range selected] [the specified sheet name].
        /// </summary>
        /// <param name="sheetName">Name of the sheet.</param>
        /// <param name="namedRange">The named range.</param>
        /// <returns>
        /// 	<c>true</c> if [is named range selected] [the specified sheet name]; otherwise, <c>false</c>.
        /// </returns>
        public bool IsNamedRangeSelected(string sheetName, string namedRange)
        {
            return namedRanges.Contains(sheetName + "_" + namedRange);
        }

        /// <summary>
        /// Gets the named range at the specified index.
        /// </summary>
        /// <param name="index">The index.</param>
        /// <returns>The named range.</returns>
        public string GetNamedRangeValueAt(int index)
        {
            return namedRanges[index];
        }

        /// <summary>
        /// Gets the named ranges for the specified sheet.
        /// </summary>
        /// <param name="sheetName">Name of the sheet.</param>
        /// <returns>A list of layout range names (without the sheetname_ tacked on).</returns>
        public List<string> GetNamedRangesFor(string sheetName)
        {
            List<string> list = new List<string>();
            for (int i=0; i<namedRanges.Count; i++)
            {
                // Prefix match on "sheet_": a sheet called "A" also matches keys of a sheet called
                // "A_B", e.g. "A_B_X" returns "B_X".
                if (namedRanges[i].StartsWith(sheetName + "_"))
                {
                    list.Add(namedRanges[i].Substring(sheetName.Length + 1));
                }
            }
            return list;
        }

        /// <summary>
        /// Gets or sets a value indicating whether [ignore page breaks].
        /// </summary>
        /// <value><c>true</c> if [ignore page breaks]; otherwise, <c>false</c>.</value>
        public bool IgnorePageBreaks
        {
            set
            {
                _ignorePageBreaks = value;
            }
            get
            {
                return _ignorePageBreaks;
            }
        }

        /// <summary>
        /// Gets or sets the name of the archive.
        /// </summary>
        /// <value>The name of the archive.</value>
        public string ArchiveName
        {
            get
            {
                return _archiveName;
            }
            set
            {
                _archiveName = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether [archive workbook].
        /// </summary>
        /// <value><c>true</c> if [archive workbook]; otherwise, <c>false</c>.</value>
        public bool ArchiveWorkbook
        {
            get
            {
                return _archiveWorkbook;
            }
            set
            {
                _archiveWorkbook = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is publish static.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is publish static; otherwise, <c>false</c>.
        /// </value>
        public bool IsPublishStatic
        {
            set
            {
                _isPublishStatic = value;
            }
            get
            {
                return _isPublishStatic;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether this instance is publish live.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is publish live; otherwise, <c>false</c>.
        /// </value>
        public bool IsPublishLive
        {
            set
            {
                _isPublishLive = value;
            }
            get
            {
                return _isPublishLive;
            }
        }

        /// <summary>
        /// Constructs the publishing options from a buffer.
        /// </summary>
        /// <param name="buffer">The buffer.</param>
        /// <param name="defaultSettings">The default settings.</param>
        /// <returns>The publishing options.</returns>
        public static ExcelPublishingOptions FromBuffer(string buffer, ReportDeskDefaultSettings defaultSettings)
        {
            ExcelPublishingOptions options = new ExcelPublishingOptions(defaultSettings);

            XmlTextReader r = new XmlTextReader(new StringReader(buffer));
            // DTDs are ignored and no external resolver is set, so the buffer cannot pull in
            // external entities.
            r.DtdProcessing = DtdProcessing.Ignore;
            r.XmlResolver = null;
            // Default archive name is the current time with colons removed; an Archive element in
            // StaticOptions replaces it.
            options.ArchiveName = ReportDeskCommon.MakeDatabaseSafe(ReportDeskAccess.Hint, DateTime.Now).Replace(":", "");

            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        if (r.Name == "PublishModes")
                        {
                            // Missing attributes read as null and so give false.
                            options.IsPublishStatic = r["Static"] == "Yes";
                            options.IsPublishLive = r["Live"] == "Yes";
                        }
                        else if (r.Name == "StaticOptions")
                        {
                            DecodeStaticOptions(r, options);
                        }
                        else if (r.Name == "LiveOptions")
                        {
                            DecodeLiveOptions(r, options);
                        }
                        else if (r.Name == "Selections")
                        {
                            DecodeSelections(r, options);
                        }
                        break;

                    case XmlNodeType.EndElement:
                        // Reaching depth 0 at an end tag means the PublishOptions root is closed
                        // and reading stops.
                        if (r.Depth == 0)
                        {
                            r.Close();
                            return options;
                        }
                        break;
                }
            }
            r.Close();
            return options;
        }

        private static void DecodeSelections(XmlTextReader r, ExcelPublishingOptions options)
        {
            // Selections replace any lists already present in the options rather than adding to
            // them.
            options.Clear();
            // Depth of the Selections element itself; its end tag ends this section and hands
            // control back to FromBuffer.
            int stopCount = r.Depth;
            string element = "";
            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        element = r.Name;
                        break;

                    case XmlNodeType.Text:
                        if (element == "Sheet")
                        {
                            options.AddSheet(r.Value);
                        }
                        else if (element == "PlaceHolder")
                        {
                            options.AddPlaceHolder(r.Value);
                        }
                        else if (element == "Range")
                        {
                            options.AddNamedRange(r.Value);
                        }
                        break;

                    case XmlNodeType.EndElement:
                        if (r.Depth == stopCount)
                        {
                            return;
                        }
                        break;
                }
            }
        }

        private static void DecodeStaticOptions(XmlTextReader r, ExcelPublishingOptions options)
        {
            int stopDepth = r.Depth;
            string element = "";

            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        element = r.Name;
                        if (element == "Archive")
                        {
                            // Archive carries the flag as an attribute and the name as text, so
                            // the flag is read here on the start tag and the name in the Text
                            // case.
                            options.ArchiveWorkbook = r["Enabled"] == "Yes";
                        }
                        else if (element == "PageBreaks")
                        {
                            // int.Parse throws if an attribute is missing or not a number, so a
                            // malformed buffer fails the whole load.
                            options.RowsUntilPageBreak = int.Parse(r["Rows"]);
                            options.ColumnsUntilPageBreak = int.Parse(r["Columns"]);
                        }

                        break;

                    case XmlNodeType.Text:
                        if (element == "Archive")
                        {
                            options.ArchiveName = r.Value;
                        }
                        else if (element == "IgnorePageBreaks")
                        {
                            options.IgnorePageBreaks = r.Value == "Yes";
                        }
                        else if (element == "UsePrintAreas")
                        {
                            options.Options.UsePrintAreas = r.Value == "Yes";
                        }
                        else if (element == "AllowImages")
                        {
                            options.Options.AllowImages = (r.Value == "Yes");
                        }
                        else if (element == "AllowCharts")
                        {
                            options.Options.AllowCharts = (r.Value == "Yes");
                        }
                        else if (element == "AllowTextBoxes")
                        {
                            options.Options.AllowTextBoxes = (r.Value == "Yes");
                        }
                        else if (element == "AllowCellComments")
                        {
                            options.Options.AllowCellComments = (r.Value == "Yes");
                        }
                        else if (element == "AllowGrouping")
                        {
                            options.Options.AllowGrouping = (r.Value == "Yes");
                        }
                        break;

                    case XmlNodeType.EndElement:
                        if (r.Depth == stopDepth)
                        {
                            return;
                        }
                        break;
                }
            }
        }

        private static void DecodeLiveOptions(XmlTextReader r, ExcelPublishingOptions options )
        {
            int stopDepth = r.Depth;

            while (r.Read())
            {
                switch (r.NodeType)
                {
                    case XmlNodeType.Element:
                        if (r.Name == "RangeToPromptItems")
                        {
                            // Count decides how many items are read; each FromXMLReader call
                            // consumes one item, so it must match the number of RangeToPromptItem
                            // elements.
                            int cnt = int.Parse(r["Count"]);
                            for (int i = 0; i < cnt; i++)
                            {
                                // Items are appended to the list, not replacing it, so loading
                                // into options that already hold items would add duplicates.
                                options.RangesToPrompts.Add(RangeToPromptImportItem.FromXMLReader(r));
                            }
                        }
                        break;

                    case XmlNodeType.EndElement:
                        if (r.Depth == stopDepth)
                        {
                            return;
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Saves the publishing options to an xml string.
        /// </summary>
        /// <returns>The xml string.</returns>
        public override string SaveToBuffer()
        {
            StringBuilder buf = new StringBuilder();
            XmlTextWriter w = new XmlTextWriter(new StringWriter(buf));

            // Selections and PublishModes sit inside GeneralOptions; the reader matches elements
            // by name, so this nesting level is not checked on load.
            w.WriteStartElement("PublishOptions");
            w.WriteStartElement("GeneralOptions");

            w.WriteStartElement("Selections");

            for (int i = 0; i < selectedSheets.Count; i++)
            {
                w.WriteStartElement("Sheet");
                w.WriteString(selectedSheets[i]);
                w.WriteFullEndElement();
            }
            for (int i = 0; i < placeholders.Count; i++)
            {
                w.WriteStartElement("PlaceHolder");
                w.WriteString(placeholders[i]);
                w.WriteFullEndElement();
            }
            for (int i = 0; i < namedRanges.Count; i++)
            {
                w.WriteStartElement("Range");
                w.WriteString(namedRanges[i]);
                w.WriteFullEndElement();
            }

            w.WriteFullEndElement();

            w.WriteStartElement("PublishModes");
            w.WriteAttributeString("Static", _isPublishStatic ? "Yes" : "No");
            w.WriteAttributeString("Live", _isPublishLive ? "Yes" : "No");
            w.WriteFullEndElement();


            w.WriteFullEndElement();


            // Static and live sections are written only for enabled modes; on load, settings for a
            // disabled mode keep their defaults.
            if (_isPublishStatic)
            {
                w.WriteStartElement("StaticOptions");

                w.WriteStartElement("Archive");
                w.WriteAttributeString("Enabled", _archiveWorkbook ? "Yes" : "No");
                w.WriteString(_archiveName);
                w.WriteFullEndElement();

                w.WriteStartElement("IgnorePageBreaks");
                w.WriteString(_ignorePageBreaks ? "Yes" : "No");
                w.WriteFullEndElement();

                w.WriteStartElement("UsePrintAreas");
                w.WriteString(_options.UsePrintAreas ? "Yes" : "No");
                w.WriteFullEndElement();

                w.WriteStartElement("AllowImages");
                w.WriteString(_options.AllowImages ? "Yes" : "No");
                w.WriteFullEndElement();

                w.WriteStartElement("AllowCharts");
                w.WriteString(_options.AllowCharts ? "Yes" : "No");
                w.WriteFullEndElement();

                w.WriteStartElement("AllowTextBoxes");
                w.WriteString(_options.AllowTextBoxes ? "Yes" : "No");
                w.WriteFullEndElement();

                w.WriteStartElement("AllowCellComments");
                w.WriteString(_options.AllowCellComments ? "Yes" : "No");
                w.WriteFullEndElement();

                w.WriteStartElement("AllowGrouping");
                w.WriteString(_options.AllowGrouping ? "Yes" : "No");
                w.WriteFullEndElement();

                w.WriteStartElement("PageBreaks");
                // Page-break counts are written as attributes, which the reader parses as
                // integers.
                w.WriteAttributeString("Rows", RowsUntilPageBreak + "");
                w.WriteAttributeString("Columns", ColumnsUntilPageBreak + "");
                w.WriteFullEndElement();

                w.WriteFullEndElement();
            }
            if (_isPublishLive)
            {
                w.WriteStartElement("LiveOptions");

                w.WriteStartElement("RangeToPromptItems");

                // Count is written before the items because the reader loops on it rather than on
                // end tags.
                w.WriteAttributeString("Count", "" + _rangesToPrompts.Count);
                for (int i = 0; i < _rangesToPrompts.Count; i++)
                {
                    _rangesToPrompts[i].ToXMLBuffer(w);
                }
                w.WriteFullEndElement();

                w.WriteFullEndElement();
            }

            w.WriteFullEndElement();

            // Closing the writer flushes it into buf before the string is taken.
            w.Close();
            return buf.ToString();
        }

        /// <summary>
        /// Converts this options object to a import options object.
        /// </summary>
        /// <returns>The import options.</returns>
        public ExcelImportOptions ToImportOptions()
        {
            ExcelImportOptions options = new ExcelImportOptions();

            // Only the sheet selection carries over to the import options; placeholders, named
            // ranges and publish flags are dropped.
            for (int i = 0; i < selectedSheets.Count; i++)
            {
                options.SelectedSheets.Add(selectedSheets[i]);
            }

            return options;
        }
    }
}
