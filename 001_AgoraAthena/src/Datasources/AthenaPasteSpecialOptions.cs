/*
 * Choices for a paste special, ranging from all content to column widths or number formats.
 */
namespace Agora.Athena.Datasources
{
    public enum AthenaPasteSpecialOptions
    {
        All,
        Formulas,
        Values,
        Formats,
        AllExceptBorders,
        ColumnWidths,
        FormulasAndNumberFormats,
        ValuesAndNumberFormats
    }
}
