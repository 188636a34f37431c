/*
 * Reads a BIFF8 workbook from one record stream. A loop walks the workbook globals up to the EOF
 * record, turning records into fonts, formats, styles, shared strings, names, link tables and
 * drawing groups, and hands every record back to the reader. After that, sheet mappings are built
 * from the link records, worksheets are created in BoundSheet order, and defined names are split
 * between the workbook and the sheets. Last, the reader seeks to each sheet's substream to fill
 * that sheet. Any record that makes the file unreadable stops loading with an exception.
 */
using System;
using System.Collections.Generic;
using System.IO;

using Agora.Common.XLSharp.Read;
using Agora.Common.XLSharp.Read.Records;
using Agora.Common.XLSharp.Read.Records.Escher;
using Agora.Common.XLSharp.Read.Records.ExtendedXF;
using Agora.Common.XLSharp.Read.Records.Workbook;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// An Excel 97-2003 (BIFF8) workbook read from a file: its sheets, fonts, styles, number
    /// formats, shared strings, defined names and drawing data.
    /// </summary>
    public class XLWorkbook
    {
        /// <summary>
        /// Holds the population mode from the constructor plus each flag the globals loop records,
        /// such as the code page, protection and the 1904 date system.
        /// </summary>
        private XLWorkbookSettings _settings = new XLWorkbookSettings();
        private XLWorksheets _worksheets = new XLWorksheets();
        private List<XLFont> _fonts = new List<XLFont>();
        private List<XLStyle> _styles = new List<XLStyle>();
        private XLFormats _formats = new XLFormats();
        /// <summary>
        /// Stays null when the file has no SST record.
        /// </summary>
        private BiffSSTRecord _sharedStringTable;
        private XLNamedRanges _nameRanges = new XLNamedRanges();
        private List<string> _commandMacros = new List<string>();
        private List<string> _externalNames = new List<string>();
        /// <summary>
        /// Null unless a drawing group was read and IgnoreObjects is not set in the population
        /// mode.
        /// </summary>
        private EscherBaseRecord _globalEscherData;
        /// <summary>
        /// Only the last ExternalSheet record is kept, since each one replaces the field.
        /// </summary>
        private BiffExternSheetRecord _externSheet;
        private List<BiffSupBookRecord> _supportingBooks = new List<BiffSupBookRecord>();

        /// <summary>
        /// Private, so a workbook is obtained only through FromFile or FromStream, which load it
        /// fully before returning it.
        /// </summary>
        private XLWorkbook(XLPopulateModes mode)
        {
            _settings.PopulationMode = mode;
        }

        public static XLWorkbook FromFile(string file, XLPopulateModes mode)
        {
            // The file is opened read-only while letting others read it, and it is disposed when
            // FromStream returns, so all sheets are read within that call.
            using (FileStream stream = new FileStream(file, FileMode.Open, FileAccess.Read, FileShare.Read))
            {
                return FromStream(stream, mode);
            }
        }

        public static XLWorkbook FromStream(BinaryReader reader, XLPopulateModes mode)
        {
            return FromStream(reader.BaseStream, mode);
        }

        private static XLWorkbook FromStream(Stream stream, XLPopulateModes mode)
        {
            XLWorkbook book = new XLWorkbook(mode);
            book.Load(new BiffWorkbookReader(stream, book));
            return book;
        }

        public XLWorkbookSettings Settings { get { return _settings; } }
        public XLWorksheets WorkSheets { get { return _worksheets; } }
        public List<XLFont> Fonts { get { return _fonts; } }
        public List<XLStyle> Styles { get { return _styles; } }
        public XLFormats Formats { get { return _formats; } }
        /// <summary>Workbook-level defined names; names local to a sheet sit on the sheet.</summary>
        public XLNamedRanges NameRanges { get { return _nameRanges; } }
        /// <summary>The drawing group container holding the pictures of all sheets, or null.</summary>
        public EscherBaseRecord GlobalEscherData { get { return _globalEscherData; } }
        internal BiffSSTRecord SharedStringTable { get { return _sharedStringTable; } }
        /// <summary>Every defined name in file order, as formulas refer to them by index.</summary>
        internal List<string> CommandMacros { get { return _commandMacros; } }
        internal List<string> ExternalNames { get { return _externalNames; } }

        /// <summary>
        /// Maps an index of the external sheet table (as 3D references hold it) to a sheet of
        /// this workbook; -1 where it points into another book.
        /// </summary>
        public int GetSheetIndexFromMapping(int externSheetIndex)
        {
            // An index outside the table gives -1 rather than an exception, the same as a
            // reference into another book.
            if (externSheetIndex < 0 || externSheetIndex >= _worksheets.SheetMappings.Count)
                return -1;
            return _worksheets.SheetMappings[externSheetIndex];
        }

        private void Load(BiffWorkbookReader reader)
        {
            // The first record must already be current when Load starts; the checks below reject
            // anything that is not a BIFF8 workbook-globals BOF.
            BiffRecord record = reader.Current;
            if (record.Code != (int)BiffRecordCodes.BOF)
                throw new Exceptions.InvalidBiffStreamException("The workbook stream does not start with a BOF record.");
            BiffBOFRecord bof = new BiffBOFRecord(record);
            if (bof.SubstreamType != BiffBOFRecord.WorkbookGlobals)
                throw new Exceptions.ExpectedGlobalsException("The workbook stream does not start with the workbook globals.");
            _settings.IsBiff8 = bof.IsBiff8;
            if (!bof.IsBiff8)
                throw new Exceptions.UnknownBiffFormatException("Only Excel 97-2003 (BIFF8) workbooks are read.");
            // The BOF goes to the reader first, so the records it collects stay in file order.
            reader.AddRecord(bof);

            List<BiffBoundSheetRecord> sheets = new List<BiffBoundSheetRecord>();
            List<BiffNameRecord> names = new List<BiffNameRecord>();
            List<BiffMSODrawingGroupRecord> drawingGroups = new List<BiffMSODrawingGroupRecord>();

            // The condition tests the record read in the previous pass, so the EOF record is
            // itself read, stored as unsupported and added before the loop stops; a stream that
            // ends without EOF stops on reader.EOF instead.
            while (!reader.EOF && record.Code != (int)BiffRecordCodes.EOF)
            {
                record = reader.Next();
                BiffBaseRecord baseRecord;
                switch ((BiffRecordCodes)record.Code)
                {
                    // The flag is set, but the exception ends loading at once, so the caller never
                    // gets the book.
                    case BiffRecordCodes.FilePass:
                        _settings.PasswordProtected = true;
                        throw new Exceptions.InvalidBiffFileException("The workbook is password protected.");
                    case BiffRecordCodes.CodePage:
                        baseRecord = new BiffUnsupportedRecord(record);
                        _settings.CodePage = (XLCodePages)Helpers.IntegerHelper.getInt2(record.Data);
                        break;
                    case BiffRecordCodes.NineteenFour:
                        baseRecord = new BiffUnsupportedRecord(record);
                        _settings.IsNineteenFour = Helpers.IntegerHelper.getInt2(record.Data) == 1;
                        break;
                    case BiffRecordCodes.Protect:
                        baseRecord = new BiffUnsupportedRecord(record);
                        _settings.IsProtected = Helpers.IntegerHelper.getInt2(record.Data) == 1;
                        break;
                    case BiffRecordCodes.ObjProj:
                        baseRecord = new BiffUnsupportedRecord(record);
                        _settings.ContainsMacros = true;
                        break;
                    case BiffRecordCodes.Font:
                        BiffFontRecord font = new BiffFontRecord(record, _settings.IsBiff8);
                        // Font index 4 is never written; indexes above it count as if it were.
                        if (_fonts.Count == 4) _fonts.Add(_fonts[0]);
                        _fonts.Add(font.Font);
                        baseRecord = font;
                        break;
                    case BiffRecordCodes.Format:
                        BiffFormatRecord format = new BiffFormatRecord(record, _settings.IsBiff8);
                        // A later Format record with the same index replaces the earlier one.
                        _formats.Add(format.FormatIndex, format.FormatString);
                        baseRecord = format;
                        break;
                    case BiffRecordCodes.XF:
                        BiffXFRecord xf = new BiffXFRecord(record, _settings.IsBiff8);
                        // Styles are appended in file order, so a cell's XF index is its position
                        // in this list.
                        _styles.Add(xf.Style);
                        baseRecord = xf;
                        break;
                    case BiffRecordCodes.Palette:
                        baseRecord = new BiffUnsupportedRecord(record);
                        _settings.ColourPalette.SetPaletteData(record.Data);
                        break;
                    case BiffRecordCodes.BoundSheet:
                        BiffBoundSheetRecord sheet = new BiffBoundSheetRecord(record, _settings.IsBiff8);
                        sheets.Add(sheet);
                        baseRecord = sheet;
                        break;
                    case BiffRecordCodes.SST:
                        // Unlike the other records, the SST is built with the segment lengths the
                        // reader reports for it.
                        _sharedStringTable = new BiffSSTRecord(record, reader.GetSegmentLengths(record));
                        baseRecord = _sharedStringTable;
                        break;
                    case BiffRecordCodes.SupBook:
                        BiffSupBookRecord supBook = new BiffSupBookRecord(record);
                        _supportingBooks.Add(supBook);
                        baseRecord = supBook;
                        break;
                    case BiffRecordCodes.ExternalSheet:
                        _externSheet = new BiffExternSheetRecord(record);
                        baseRecord = _externSheet;
                        break;
                    case BiffRecordCodes.ExternalName:
                        BiffExternalNameRecord externalName = new BiffExternalNameRecord(record);
                        _externalNames.Add(externalName.Name);
                        baseRecord = externalName;
                        break;
                    case BiffRecordCodes.Name:
                        BiffNameRecord name = new BiffNameRecord(record, _settings.IsBiff8);
                        names.Add(name);
                        // Each name goes to two lists: the record, for building ranges after the
                        // loop, and the plain name, in file order.
                        _commandMacros.Add(name.Name);
                        baseRecord = name;
                        break;
                    case BiffRecordCodes.MSODrawingGroup:
                        BiffMSODrawingGroupRecord drawingGroup = new BiffMSODrawingGroupRecord(record);
                        drawingGroups.Add(drawingGroup);
                        baseRecord = drawingGroup;
                        break;
                    case BiffRecordCodes.HideObj:
                        baseRecord = new BiffUnsupportedRecord(record);
                        _settings.ObjectHideMode = (XLHideObjectModes)Helpers.IntegerHelper.getInt2(record.Data);
                        break;
                    case BiffRecordCodes.WriteAccess:
                        BiffWriteAccessRecord writeAccess = new BiffWriteAccessRecord(record, _settings.IsBiff8);
                        _settings.WriteAccessUserName = writeAccess.UserName;
                        baseRecord = writeAccess;
                        break;
                    default:
                        baseRecord = new BiffUnsupportedRecord(record);
                        break;
                }
                reader.AddRecord(baseRecord);
            }

            // Runs after the loop because it needs both the ExternalSheet record and all SupBook
            // records, which the loop gathers in whatever order the file holds them.
            BuildSheetMappings();

            // Because this is a mask test, any mode with the IgnoreObjects bit set skips drawing
            // data and leaves GlobalEscherData null; when the bit is clear, only the first drawing
            // group collected is used.
            if (drawingGroups.Count > 0 && (_settings.PopulationMode & XLPopulateModes.IgnoreObjects) == 0)
                _globalEscherData = drawingGroups[0].RootEscherRecord;

            // Sheets first, so names local to a sheet find it.
            for (int i = 0; i < sheets.Count; i++)
            {
                // Each sheet gets its BoundSheet position as its index, and all sheets exist
                // before any name is placed or any sheet content is read.
                XLWorksheet worksheet = new XLWorksheet(sheets[i].Type, sheets[i].Name, this, sheets[i].Visibility, i);
                _worksheets.Add(worksheet);
            }

            for (int i = 0; i < names.Count; i++)
            {
                // Ranges are built after the mappings and sheets exist, so they can resolve 3D
                // references through GetSheetIndexFromMapping.
                XLNamedRange range = names[i].ToNamedRange(this);
                // LocalSheet is 1-based: 0 or a value past the last sheet makes a workbook name,
                // and 2 puts the name on _worksheets[1].
                if (names[i].LocalSheet > 0 && names[i].LocalSheet <= _worksheets.Count)
                    _worksheets[names[i].LocalSheet - 1].NamedRanges.Add(range);
                else
                    _nameRanges.Add(range);
            }

            for (int i = 0; i < sheets.Count; i++)
            {
                // If the reader cannot move to the sheet's stream position, that sheet stays in
                // the list with no content.
                if (reader.MoveTo(sheets[i].StreamPosition))
                    BiffWorksheetReader.Read(reader, _worksheets[i]);
            }
        }

        /// <summary>
        /// Each entry of the external sheet table points at a supporting book; entries into this
        /// workbook's own book map to its sheet, the others to -1.
        /// </summary>
        private void BuildSheetMappings()
        {
            _worksheets.SheetMappings.Clear();
            // Without an ExternalSheet record the list stays empty, and GetSheetIndexFromMapping
            // then returns -1 for every index.
            if (_externSheet == null) return;
            for (int i = 0; i < _externSheet.Count; i++)
            {
                int book = _externSheet.GetSupportingBookIndex(i);
                // A book index outside the SupBook list counts as external.
                bool isInternal = book >= 0 && book < _supportingBooks.Count && _supportingBooks[book].Type == XLSupportingBookTypes.Internal;
                // Only the first sheet of each entry is kept: an entry pointing at the internal
                // book with first sheet 2 maps to 2, and any other entry maps to -1.
                _worksheets.SheetMappings.Add(isInternal ? _externSheet.GetFirstSheet(i) : -1);
            }
        }
    }
}
