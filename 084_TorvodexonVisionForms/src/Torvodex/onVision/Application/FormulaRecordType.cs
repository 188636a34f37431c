namespace Torvodex.onVision.Application
{
  /// <summary>The kind of a record of a tokenised formula.</summary>
  enum FormulaRecordType
  {
    Text,
    Object,
    Function,
    Operator,
    OpenBracket,
    CloseBracket,
    Separator
  }
}
