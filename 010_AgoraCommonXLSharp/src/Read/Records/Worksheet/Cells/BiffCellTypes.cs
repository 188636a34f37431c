/*
 * Numbers the eight kinds of worksheet cell, 0 through 7, with no gaps in the values.
 */
using Agora.Common.XLSharp.Read.Records.Worksheet.Cells.FormulaCells;

namespace Agora.Common.XLSharp.Read.Records.Worksheet.Cells {
  internal enum BiffCellTypes {
     SharedStringTableCell = 0,
     BlankCell = 1,
     MultipleBlankCells = 2,
     BooleanCell = 3,
     NumberCell = 4,
     RKCell = 5,
     FormulaCell = 6,
     MultipleRKCells = 7,
  }
}
