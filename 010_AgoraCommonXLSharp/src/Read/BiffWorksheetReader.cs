/*
 * Walks one sheet substream record by record with the shared BiffWorkbookReader, starting on the
 * BOF it stands on and ending at the sheet's own EOF or at the end of the stream. Each record is
 * turned into a BiffBaseRecord, applied to the worksheet, and handed to AddRecord. Nested chart
 * substreams are passed to the chart reader or skipped, and the reader resumes from wherever that
 * leaves the position. Some links are made only once the loop is done: MSODrawing records are
 * joined and parsed afterwards, and cells of shared formulas get their formula after all
 * SharedFormula records are known. Obj, TXO and Note records rely on coming in that order.
 */
using System.Collections.Generic;
using Agora.Common.XLSharp.Helpers;
using Agora.Common.XLSharp.Read.Records;
using Agora.Common.XLSharp.Read.Records.Workbook;
using Agora.Common.XLSharp.Read.Records.Worksheet;
using Agora.Common.XLSharp.Read.Records.Worksheet.Cells;
using Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells;
using Agora.Common.XLSharp.Read.Records.Worksheet.Obj;
using Agora.Common.XLSharp.XLDrawings;

namespace Agora.Common.XLSharp.Read
{
    /// <summary>
    /// Reads one sheet substream, from its BOF to its EOF record, into the worksheet: dimensions,
    /// rows, columns, cells with formulas, merged areas, links, validations, page breaks, view
    /// settings, and embedded charts. Chart and macro sheets go to their own readers.
    /// </summary>
    internal class BiffWorksheetReader
    {
        /// <summary>
        /// The position of this reader is shared with the chart and macro readers, so any reader
        /// that moves it changes where this loop continues.
        /// </summary>
        private BiffWorkbookReader _fileReader;
        private XLWorksheet _worksheet;
        private XLWorkbook _workbook;

        /// <summary>
        /// Instances are made only by Read, for one sheet at a time.
        /// </summary>
        private BiffWorksheetReader(BiffWorkbookReader fileReader, XLWorksheet worksheet)
        {
            _fileReader = fileReader;
            _worksheet = worksheet;
            _workbook = fileReader.Workbook;
        }

        /// <summary>
        /// The workbook reader must stand on the sheet's BOF record, because LoadWorksheet takes
        /// Current as that BOF. A chart sheet is read with a null Obj, since no Obj record anchors
        /// it.
        /// </summary>
        public static void Read(BiffWorkbookReader fileReader, XLWorksheet worksheet)
        {
            switch (worksheet.Type)
            {
                case WorksheetType.Chart:
                    BiffChartSheetReader.Read(fileReader, worksheet, null);
                    break;
                case WorksheetType.MacroSheet:
                case WorksheetType.VisualBasicModule:
                    BiffMacroSheetReader.Read(fileReader, worksheet);
                    break;
                default:
                    new BiffWorksheetReader(fileReader, worksheet).LoadWorksheet();
                    break;
            }
        }

        /// <summary>
        /// The cell and object records are still parsed and passed to AddRecord when these flags
        /// are set; only their effect on the worksheet is left out.
        /// </summary>
        private bool IgnoreCells { get { return (_workbook.Settings.PopulationMode & XLPopulateModes.IgnoreCells) != 0; } }
        private bool IgnoreObjects { get { return (_workbook.Settings.PopulationMode & XLPopulateModes.IgnoreObjects) != 0; } }

        /// <summary>
        /// The loop collects the shared formula cells and the SharedFormula ranges as it goes. A
        /// SharedFormula record comes after the formula that starts it, so cells are matched to
        /// ranges only after the whole sheet has been read.
        /// </summary>
        protected void LoadWorksheet()
        {
            bool isBiff8 = _workbook.Settings.IsBiff8;
            BiffRecord record = _fileReader.Current;
            // The BOF is recorded first so that the record list keeps stream order.
            _fileReader.AddRecord(new BiffBOFRecord(record));

            List<BiffFormulaCellRecord> sharedFormulaCells = new List<BiffFormulaCellRecord>();
            List<BiffSharedFormulaRecord> sharedFormulas = new List<BiffSharedFormulaRecord>();
            BiffObjRecord lastObj = null;
            BiffRecord drawing = null;
            // Comments are keyed by object ID so that a later Note record can find the comment
            // built from its TXO; a Note read before its TXO finds nothing.
            Dictionary<int, XLCellComment> comments = new Dictionary<int, XLCellComment>();

            bool done = false;
            // EOF is true once the current record is the last in the stream, so a sheet without
            // its own EOF record stops quietly at the end of the stream.
            while (!done && !_fileReader.EOF)
            {
                record = _fileReader.Next();
                BiffBaseRecord baseRecord = null;

                switch ((BiffRecordCodes)record.Code)
                {
                    // The continue also bypasses the AddRecord call at the end of the loop, so no
                    // base record is added here for the nested BOF.
                    case BiffRecordCodes.BOF:
                        // An embedded chart: its substream follows the Obj record that anchors it.
                        if (!IgnoreObjects)
                        {
                            BiffChartSheetReader.Read(_fileReader, _worksheet, lastObj);
                        }
                        else
                        {
                            // The records of a skipped substream are never passed to AddRecord.
                            SkipSubstream();
                        }
                        // The reader now stands on the chart's EOF, which does not end this sheet.
                        continue;
                    // The sheet's EOF is still recorded, and done ends the loop after this pass.
                    case BiffRecordCodes.EOF:
                        baseRecord = new BiffUnsupportedRecord(record);
                        done = true;
                        break;
                    case BiffRecordCodes.Dimension:
                        // The record is parsed with the file's BIFF version flag, and its bounds
                        // become the worksheet's first and last rows and columns.
                        BiffDimensionRecord dimension = new BiffDimensionRecord(record, isBiff8);
                        _worksheet.FirstRow = dimension.FirstRow;
                        _worksheet.LastRow = dimension.LastRow;
                        _worksheet.FirstColumn = dimension.FirstColumn;
                        _worksheet.LastColumn = dimension.LastColumn;
                        baseRecord = dimension;
                        break;
                    case BiffRecordCodes.DefaultColumnWidth:
                        BiffDefaultColumnWidthRecord columnWidth = new BiffDefaultColumnWidthRecord(record);
                        // The record gives characters; column widths count 1/256 of a character.
                        _worksheet.Settings.DefaultColumnWidth = columnWidth.ColumnWidth * 256;
                        // The column collection takes the same 1/256-character width; for example,
                        // a default of 8 characters becomes 2048.
                        _worksheet.Columns.DefaultWidth = _worksheet.Settings.DefaultColumnWidth;
                        baseRecord = columnWidth;
                        break;
                    case BiffRecordCodes.DefaultRowHeight:
                        BiffDefaultRowHeightRecord rowHeight = new BiffDefaultRowHeightRecord(record);
                        _worksheet.Settings.DefaultRowHeight = rowHeight.RowHeight;
                        _worksheet.Settings.DefaultRowHeightMode = rowHeight.HeightMode;
                        _worksheet.Rows.DefaultHeight = rowHeight.RowHeight;
                        baseRecord = rowHeight;
                        break;
                    case BiffRecordCodes.Row:
                        BiffRowRecord row = new BiffRowRecord(record);
                        // Each Row record replaces no earlier setting here; it adds an XLRow keyed
                        // by its row index.
                        XLRow xlRow = new XLRow(row.Height);
                        xlRow.IsHidden = row.IsHidden;
                        xlRow.OutlineLevel = row.OutlineLevel;
                        xlRow.Collapsed = row.IsCollapsed;
                        _worksheet.Rows.Add(row.Row, xlRow);
                        baseRecord = row;
                        break;
                    case BiffRecordCodes.ColumnInfo:
                        BiffColumnInfoRecord columnInfo = new BiffColumnInfoRecord(record);
                        // One ColumnInfo record covers a range, so it adds one XLColumn for each
                        // column in the range. The bound of 256 stops the range early: FirstColumn
                        // 2 with LastColumn 300 adds columns 2 through 255 only.
                        for (int c = columnInfo.FirstColumn; c <= columnInfo.LastColumn && c < 256; c++)
                        {
                            XLColumn xlColumn = new XLColumn(columnInfo.Width);
                            xlColumn.IsHidden = columnInfo.IsHidden;
                            xlColumn.OutlineLevel = columnInfo.OutlineLevel;
                            xlColumn.IsCollapsed = columnInfo.IsCollapsed;
                            xlColumn.XFIndex = columnInfo.XFIndex;
                            _worksheet.Columns.Add(c, xlColumn);
                        }
                        baseRecord = columnInfo;
                        break;
                    case BiffRecordCodes.LabelSST:
                        // Each cell record goes through AddCell, so IgnoreCells keeps cells off
                        // the sheet but they are still recorded.
                        baseRecord = AddCell(new BiffLabelSSTRecord(record));
                        break;
                    case BiffRecordCodes.Number:
                        baseRecord = AddCell(new BiffNumberCellRecord(record));
                        break;
                    case BiffRecordCodes.RK:
                    // Both RK codes are parsed as the same RK cell record.
                    case BiffRecordCodes.RK2:
                        baseRecord = AddCell(new BiffRKCellRecord(record));
                        break;
                    case BiffRecordCodes.MulRK:
                        baseRecord = AddCell(new BiffMulRKCellRecord(record));
                        break;
                    case BiffRecordCodes.Blank:
                        baseRecord = AddCell(new BiffBlankCellRecord(record));
                        break;
                    case BiffRecordCodes.MulBlank:
                        baseRecord = AddCell(new BiffMulBlankCellRecord(record));
                        break;
                    case BiffRecordCodes.BoolCell:
                        baseRecord = AddCell(new BiffBoolCellRecord(record));
                        break;
                    case BiffRecordCodes.Formula:
                    case BiffRecordCodes.Formula2:
                        {
                            // A string result is held by the String record that follows (after a
                            // shared formula record, where the formula starts one).
                            string lastValue = PeekFormulaString();
                            BiffFormulaCellRecord formula = BiffFormulaCellFactory.ToRecord(record, lastValue, _workbook);
                            // A shared formula cell gets its final formula text after the loop,
                            // once every SharedFormula record is known.
                            if (formula.IsShared) sharedFormulaCells.Add(formula);
                            baseRecord = AddCell(formula);
                        }
                        break;
                    case BiffRecordCodes.SharedFormula:
                        BiffSharedFormulaRecord shared = new BiffSharedFormulaRecord(record, _workbook);
                        sharedFormulas.Add(shared);
                        baseRecord = shared;
                        break;
                    // The text has already been taken by PeekFormulaString for the formula before
                    // it, so here the record is only kept.
                    case BiffRecordCodes.String:
                        baseRecord = new BiffStringRecord(record);
                        break;
                    case BiffRecordCodes.MergedCells:
                        BiffMergedCellsRecord merged = new BiffMergedCellsRecord(record);
                        foreach (XLMergeCells area in merged.Areas)
                            _worksheet.MergedCells.Add(area);
                        baseRecord = merged;
                        break;
                    case BiffRecordCodes.Window2:
                        // The Window2 record is parsed with the BIFF version flag, and its view
                        // options are copied onto the sheet settings.
                        BiffWindow2Record window = new BiffWindow2Record(record, isBiff8);
                        _worksheet.Settings.Selected = window.Selected;
                        _worksheet.Settings.ShowGridLines = window.ShowGridLines;
                        _worksheet.Settings.ShowFormulas = window.ShowFormulas;
                        _worksheet.Settings.FrozenPanes = window.FrozenPanes;
                        _worksheet.Settings.ShowSheetHeaders = window.ShowSheetHeaders;
                        _worksheet.Settings.ShowOutlineSymbols = window.ShowOutlineSymbols;
                        _worksheet.Settings.TopRowVisible = window.TopRowVisible;
                        _worksheet.Settings.LeftColumnVisible = window.LeftColumnVisible;
                        baseRecord = window;
                        break;
                    case BiffRecordCodes.HorizontalPageBreaks:
                    case BiffRecordCodes.VerticalPageBreaks:
                        {
                            // Both kinds of break are read the same way; only the target list
                            // differs.
                            XLPageBreaks breaks = record.Code == (int)BiffRecordCodes.HorizontalPageBreaks
                                ? _worksheet.Settings.HorizontalPageBreaks : _worksheet.Settings.VerticalPageBreaks;
                            // The first two bytes hold the count of entries, and each entry is six
                            // bytes long starting at offset 2, of which only the first two-byte
                            // value is taken.
                            int count = IntegerHelper.getInt2(record.Data);
                            // The loop stops when an entry would run past the data. For example, a
                            // count of 3 needs at least 16 bytes for the third entry (2 + 2 * 6 +
                            // 2), so 14 bytes of data give only two breaks.
                            for (int i = 0; i < count && 2 + i * 6 + 2 <= record.Data.Length; i++)
                                breaks.Add(IntegerHelper.getInt2(record.Data, 2 + i * 6));
                            // The breaks are applied to the settings above, yet the record is kept
                            // as an unsupported one.
                            baseRecord = new BiffUnsupportedRecord(record);
                        }
                        break;
                    case BiffRecordCodes.HLink:
                        BiffHLinkRecord link = new BiffHLinkRecord(record);
                        // The link URL is set on each position of the range for which GetCell
                        // returns a cell; a null result is skipped.
                        if (!IgnoreCells)
                        {
                            for (int r = link.FirstRow; r <= link.LastRow; r++)
                                for (int c = link.FirstColumn; c <= link.LastColumn; c++)
                                {
                                    XLCell cell = _worksheet.GetCell(r, c);
                                    if (cell != null) cell.SetLinkURL(link.URL);
                                }
                        }
                        baseRecord = link;
                        break;
                    case BiffRecordCodes.DV:
                        BiffDVRecord validation = new BiffDVRecord(record);
                        // The validation is added before the cells are marked, so Count - 1 is its
                        // index; for example, the third DV record of a sheet gives index 2.
                        _worksheet.DataValidations.Add(new XLDataValidation(validation));
                        if (!IgnoreCells)
                        {
                            for (int r = validation.Row1; r <= validation.Row2; r++)
                                for (int c = validation.Column1; c <= validation.Column2; c++)
                                {
                                    XLCell cell = _worksheet.GetCell(r, c);
                                    if (cell == null) continue;
                                    cell.HasDataValidation = true;
                                    cell.DataValidationIndex = _worksheet.DataValidations.Count - 1;
                                }
                        }
                        baseRecord = validation;
                        break;
                    // Each MSODrawing record is still recorded separately as unsupported, even
                    // after being joined to the first one.
                    case BiffRecordCodes.MSODrawing:
                        // The sheet's drawing container runs over all its drawing records; they
                        // are joined to the first one and read once the sheet is done.
                        if (drawing == null) drawing = record;
                        else drawing.Add(record);
                        baseRecord = new BiffUnsupportedRecord(record);
                        break;
                    case BiffRecordCodes.Obj:
                        // lastObj is set even when objects are ignored, because a later TXO or
                        // embedded chart BOF still reads it.
                        lastObj = new BiffObjRecord(record);
                        if (!IgnoreObjects)
                        {
                            ObjCommonObjectDataRecord common = FindCommonObjectData(lastObj);
                            // An Obj without a CommonObjectData sub-record is treated as a group
                            // and so becomes a shape.
                            XLCommonObjectDataTypes type = common == null ? XLCommonObjectDataTypes.Group : common.CommonObjectType;
                            if (type == XLCommonObjectDataTypes.Picture)
                                _worksheet.Images.Add(new XLImage(_worksheet, lastObj));
                            else if (type != XLCommonObjectDataTypes.Chart && type != XLCommonObjectDataTypes.Text && type != XLCommonObjectDataTypes.Comment)
                                _worksheet.Shapes.Add(new XLShape(_worksheet, lastObj));
                        }
                        baseRecord = lastObj;
                        break;
                    case BiffRecordCodes.TXO:
                        // A TXO is tied to the last Obj seen, which is null if no Obj came before
                        // it in the sheet.
                        BiffTXORecord txo = new BiffTXORecord(record);
                        txo.ObjRecord = lastObj;
                        txo.TextBuffer = ReadTXOText(record, txo.TextLength);
                        if (!IgnoreObjects && lastObj != null)
                        {
                            ObjCommonObjectDataRecord common = FindCommonObjectData(lastObj);
                            if (common != null && common.CommonObjectType == XLCommonObjectDataTypes.Comment)
                            {
                                // The comment is stored under its object ID, which a later Note
                                // record uses to find it.
                                XLCellComment comment = new XLCellComment(_worksheet, lastObj, txo);
                                comments[common.ObjectID] = comment;
                                _worksheet.CellComments.Add(comment);
                            }
                            else if (common != null && common.CommonObjectType == XLCommonObjectDataTypes.Text)
                            {
                                _worksheet.Textboxes.Add(new XLTextbox(_worksheet, lastObj, txo));
                            }
                        }
                        baseRecord = txo;
                        break;
                    case BiffRecordCodes.Note:
                        // A Note whose object ID matches no earlier TXO comment is kept only as a
                        // record.
                        BiffNoteRecord note = new BiffNoteRecord(record, isBiff8);
                        XLCellComment noted;
                        if (comments.TryGetValue(note.ObjectID, out noted))
                            noted.SetNote(note);
                        baseRecord = note;
                        break;
                    default:
                        baseRecord = new BiffUnsupportedRecord(record);
                        break;
                }

                // AddRecord skips null, but every case above sets baseRecord, so each record read
                // in this loop is passed on.
                _fileReader.AddRecord(baseRecord);
            }

            // The joined drawing records are parsed once, only after the loop and only when
            // objects are not ignored.
            if (drawing != null && !IgnoreObjects)
                _worksheet.LocalEscherData = new BiffMSODrawingRecord(drawing).RootEscherRecord;

            // Cells of a shared formula hold only a pointer to the first cell; their text is the
            // shared formula moved to the cell.
            foreach (BiffFormulaCellRecord cell in sharedFormulaCells)
            {
                // The first range that contains the cell wins because of the break; a cell inside
                // no range keeps the formula the factory gave it.
                foreach (BiffSharedFormulaRecord shared in sharedFormulas)
                {
                    if (cell.Row >= shared.FirstRow && cell.Row <= shared.LastRow &&
                        cell.Column >= shared.FirstColumn && cell.Column <= shared.LastColumn)
                    {
                        cell.Formula = shared.BuildFormula(_workbook, cell.Row, cell.Column);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// The record is returned even when cells are ignored, so the caller still passes it to
        /// AddRecord.
        /// </summary>
        private BiffBaseRecord AddCell(BiffCell cell)
        {
            if (!IgnoreCells)
                _worksheet.Cells.Add(cell);
            return cell;
        }

        /// <summary>
        /// The text of the String record that belongs to the formula just read, or "".
        /// </summary>
        private string PeekFormulaString()
        {
            // PeekNext(0) is the record right after the formula; one SharedFormula record in
            // between is stepped over. Any other record, or the end of the stream, gives "".
            BiffRecord next = _fileReader.PeekNext(0);
            if (next != null && next.Code == (int)BiffRecordCodes.SharedFormula)
                next = _fileReader.PeekNext(1);
            if (next != null && next.Code == (int)BiffRecordCodes.String)
                return new BiffStringRecord(next).Value;
            return "";
        }

        /// <summary>
        /// Returns the first CommonObjectData sub-record of the Obj, or null if there is none.
        /// </summary>
        private static ObjCommonObjectDataRecord FindCommonObjectData(BiffObjRecord obj)
        {
            for (int i = 0; i < obj.Count; i++)
            {
                if (obj[i].Type == XLObjRecordTypes.CommonObjectData)
                    return (ObjCommonObjectDataRecord)obj[i];
            }
            return null;
        }

        /// <summary>
        /// The text of a TXO record is in its first continue record: a flag byte (1 for two-byte
        /// characters) and then the characters.
        /// </summary>
        private string ReadTXOText(BiffRecord record, int textLength)
        {
            // segments[0] is the TXO's own length, so in the joined data the first continue record
            // starts at that offset, and segments[1] is that continue record's length including
            // the flag byte.
            List<int> segments = _fileReader.GetSegmentLengths(record);
            // Without a continue record, or with a text length of zero, the text is empty.
            if (segments.Count < 2 || textLength == 0) return "";
            byte[] data = record.Data;
            int offset = segments[0];
            bool wide = (data[offset] & 0x01) != 0;
            // Only the first continue record is used for the text. For example, 11 bytes with the
            // wide flag set leave (11 - 1) / 2 = 5 characters, so a text length of 8 is cut to 5.
            int available = (segments[1] - 1) / (wide ? 2 : 1);
            int length = System.Math.Min(textLength, available);
            return wide ? StringHelper.getUnicodeString(data, offset + 1, length)
                        : StringHelper.getASCIIString(data, offset + 1, length);
        }

        /// <summary>Moves past a substream nested in this sheet, to its EOF record.</summary>
        private void SkipSubstream()
        {
            // The depth starts at 1 for the BOF already read, and each nested BOF adds a level.
            // The loop ends on the matching EOF, or at the end of the stream if no matching EOF is
            // found.
            int depth = 1;
            while (!_fileReader.EOF && depth > 0)
            {
                BiffRecord record = _fileReader.Next();
                if (record.Code == (int)BiffRecordCodes.BOF) depth++;
                else if (record.Code == (int)BiffRecordCodes.EOF) depth--;
            }
        }
    }
}
