/*
 * Callback that is given a sheet, a starting row and a row count.
 */
namespace Agora.Athena.Datasources
{
    public delegate void AthenaSheetRowChangedHandler(AthenaWorksheet sheet,int row,int count);
}
