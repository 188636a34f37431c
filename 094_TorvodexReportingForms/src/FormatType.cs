/*
 * Kinds of text format: caption, unique name, numbered attributes, or user-defined and custom
 * forms.
 */
namespace Torvodex.Reporting.Forms
{
  public enum FormatType
  {
    undefined = 0,
    caption = 1,
    uniqueName = 2,
    attribute1 = 3,
    attribute2 = 4,
    attribute3 = 5,
    userDefined = 6,
    customAttribute = 7,
    customFormulaAttribute = 8
  }
}
