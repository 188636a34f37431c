/*
 * Names the two directions of spreadsheet formula conversion: current notation to Rc and back.
 */
using Torvodex.Reporting.Base;

namespace Torvodex.Reporting.ObjectModel.onVision.Engine
{
    public enum SpreadsheetFormulaConversion { CurrentToRc, RcToCurrent }
}
