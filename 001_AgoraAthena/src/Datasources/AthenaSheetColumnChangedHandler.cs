/*
 * Callback that is given a sheet, a starting column and a column count.
 */
namespace Agora.Athena.Datasources
{
    public delegate void AthenaSheetColumnChangedHandler(AthenaWorksheet sheet,int column,int count);
}
