/*
 * Collects one worksheet's BIFF cell records under string keys of the form "row,column" and turns
 * them into XLCell objects on demand. Add spreads multi-cell records over every column they cover.
 * The indexer builds a cell the first time it is read, taking values from the record, the look
 * from the workbook tables and spans from the merged cells. Built cells are cached, so every
 * record must be added before its cells are read.
 */
using System;
using System.Collections.Generic;
using Agora.Common.XLSharp.Read.Records.Worksheet.Cells;
using Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells;
using Agora.Common.XLSharp.Read.Records.ExtendedXF;

namespace Agora.Common.XLSharp
{
    /// <summary>
    /// A helper class to build the XLCell objects based on the records
    /// </summary>
    internal class XLCells
    {
        /// <summary>
        /// Cells already built by the indexer, keyed the same way as _dataCells; entries are added
        /// here only on first read.
        /// </summary>
        private Dictionary<string, XLCell> _cells = new Dictionary<string, XLCell>();

        /// <summary>
        /// The data cell records by row, column
        /// </summary>
        private Dictionary<string, BiffCell> _dataCells = new Dictionary<string, BiffCell>();
        /// <summary>
        /// Supplies the workbook tables and the merged-cell list that BuildCell reads.
        /// </summary>
        private XLWorksheet _sheet;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="sheet"></param>
        public XLCells(XLWorksheet sheet)
        {
            _sheet = sheet;
        }

        /// <summary>
        /// Registers a record under every position it covers, and ignores null. A MulRK record for
        /// row 3, columns 1 to 4, becomes keys "3,1" to "3,4", all pointing at the same record;
        /// BuildCell later picks that column's slot.
        /// </summary>
        public void Add(BiffCell cell)
        {
            if (cell == null)
                return;

            if (cell.Type == BiffCellTypes.MultipleBlankCells)
            {
                BiffMulBlankCellRecord realCell = (BiffMulBlankCellRecord) cell;

                for (int i = realCell.ColumnFirst; i <= realCell.ColumnLast;i++)
                {
                    Add(realCell.Row + "," + i, cell);
                }
            }
            else if (cell.Type == BiffCellTypes.MultipleRKCells)
            {
                BiffMulRKCellRecord realCell = (BiffMulRKCellRecord) cell;

                for (int i = realCell.ColumnFirst; i <= realCell.ColumnLast; i++)
                {
                    Add(realCell.Row + "," + i, cell);
                }
            }
            else
            {
                // Add an entry for each cell
                Add(cell.Row + "," + cell.Column, cell);
            }
        }

        /// <summary>
        /// Used to store data cell types by row, column
        /// </summary>
        /// <param name="key"></param>
        /// <param name="cell"></param>
        private void Add(string key, BiffCell cell)
        {
            // A later record for the same position replaces the earlier one, since Dictionary.Add
            // would throw on a duplicate key.
            if (_dataCells.ContainsKey(key))
            {
                _dataCells.Remove(key);
            }

            _dataCells.Add(key, cell);           
        }

        /// <summary>
        /// Indicates if a cell has any defined value in the sheet
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <returns></returns>
        public bool IsDefined(int row, int column)
        {
            // True only for positions that received a record; a cell inside a merged area without
            // its own record counts as undefined.
            return _dataCells.ContainsKey(row + "," + column);
        }

        /// <summary>
        /// The indexer for each cell, based on the rows and column
        /// </summary>
        /// <param name="row"></param>
        /// <param name="column"></param>
        /// <returns></returns>
        public XLCell this[int row, int column]
        {
            get
            {
                if (!IsDefined(row, column))
                {
                    return null;
                }

                string key = row + "," + column;
                XLCell cell = null;

                // The first read builds and stores the cell, and later reads return that same
                // object, even if Add has since replaced the record.
                if (!_cells.TryGetValue(key, out cell))
                {
                    cell = BuildCell(row, column);
                    _cells.Add(key, cell);
                }             

                return cell;
            }
        }

        private XLCell BuildCell(int row, int column)
        {
            XLCell cell = new XLCell(row, column);

            BiffCell commonCell = _dataCells[row + "," + column];
            // Single-cell records carry one XF index; the multi-cell branches below replace it
            // with the entry for this column.
            int xfIndex = commonCell.XFIndex;

            if (commonCell.Type == BiffCellTypes.SharedStringTableCell)
            {
                cell.Value = _sheet.Workbook.SharedStringTable[((BiffLabelSSTRecord)commonCell).StringIndex].Value;
            }
            else if (commonCell.Type == BiffCellTypes.MultipleBlankCells)
            {
                BiffMulBlankCellRecord cells = ((BiffMulBlankCellRecord) commonCell);
                // Blank records assign no Value, so the Value setter does not run here and IsBlank
                // stays true. Record types not matched in this chain are left blank as well. With
                // ColumnFirst 2 and column 5, the slot read is 3.
                xfIndex = cells[column - cells.ColumnFirst];
            } 
            else if (commonCell.Type == BiffCellTypes.MultipleRKCells)
            {
                BiffMulRKCellRecord cells = ((BiffMulRKCellRecord)commonCell);
                xfIndex = cells[column - cells.ColumnFirst];
                cell.Value = cells.GetRKValue(column - cells.ColumnFirst);
            }
            else if (commonCell.Type == BiffCellTypes.BooleanCell)
            {
                cell.Value = ((BiffBoolCellRecord) commonCell).Value;
            }
            else if (commonCell.Type == BiffCellTypes.NumberCell)
            {
                cell.Value = ((BiffNumberCellRecord)commonCell).Value;
            }
            else if (commonCell.Type == BiffCellTypes.RKCell)
            {
                cell.Value = ((BiffRKCellRecord)commonCell).Value;
            }
            else if (commonCell.Type == BiffCellTypes.FormulaCell)
            {
                cell.Value = ((BiffFormulaCellRecord)commonCell).Value;
                cell.Formula = (commonCell as BiffFormulaCellRecord).Formula;
            }

            

            // The cell's look comes from the XF style and from the font that style names.
            XLStyle style = _sheet.Workbook.Styles[xfIndex];
            XLFont xlFont = _sheet.Workbook.Fonts[style.FontIndex];

            cell.Font = xlFont.ToFont();
            // Every palette lookup adds 1 to the stored colour index, so a colour index of 7 reads
            // palette entry 8. Font and border colours use the same shift.
            cell.BackgroundColor = _sheet.Workbook.Settings.ColourPalette[style.BackgroundColourIndex + 1];
            cell.HorizontalAlignment = style.HorizontalAlignment;
            cell.VerticalAlignment = style.VerticalAlignment;
            cell.WrapText = style.Wrap;
            cell.IsLocked = style.Locked;
            cell.Orientation = style.Orientation;
            cell.Indentation = style.Indentation;
            cell.IsHidden = style.Hidden;
            cell.ShrinkToFit = style.ShrinkToFit;
            cell.Pattern = style.Pattern;
            cell.ForegroundColor = _sheet.Workbook.Settings.ColourPalette[xlFont.ColourIndex + 1];
            // The border properties have no setter, so the XLBorder objects the cell created are
            // filled in rather than replaced.
            cell.BorderBottom.LineStyle = style.BorderBottom.LineStyle;
            cell.BorderBottom.Colour = _sheet.Workbook.Settings.ColourPalette[style.BorderBottom.ColourIndex + 1];
            cell.BorderLeft.LineStyle = style.BorderLeft.LineStyle;
            cell.BorderLeft.Colour = _sheet.Workbook.Settings.ColourPalette[style.BorderLeft.ColourIndex + 1];
            cell.BorderRight.LineStyle = style.BorderRight.LineStyle;
            cell.BorderRight.Colour = _sheet.Workbook.Settings.ColourPalette[style.BorderRight.ColourIndex + 1];
            cell.BorderTop.LineStyle = style.BorderTop.LineStyle;
            cell.BorderTop.Colour = _sheet.Workbook.Settings.ColourPalette[style.BorderTop.ColourIndex + 1];
            cell.FormatString = _sheet.Workbook.Formats[style.FormatIndex].FormatString;

            // IsAnchor is true only for the merge's top-left cell, where row and column equal
            // StartRow and StartColumn.
            XLMergeCells mergedCell = _sheet.MergedCells.Find(row, column);

            if (mergedCell != null)
            {
                cell.SpanedColumns = mergedCell.SpanedColumns;
                cell.SpanedRows = mergedCell.SpanedRows;
                cell.IsSpaned = true;
                cell.IsAnchor = (mergedCell.StartColumn == column && mergedCell.StartRow == row);
            }

            return cell;
        }
    }
}
