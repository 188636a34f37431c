namespace Torvodex.onVision.Forms
{
  /// <summary>The spreadsheet object a spreadsheet variable points at.</summary>
  public enum SpreadsheetVariableObjectType
  {
    Unknown,
    Sheet,
    Row,
    Column,
    Cell,
    Range
  }
}
