/*
 * Callback that is given the worksheet that has been removed.
 */
namespace Agora.Athena.Datasources
{
    public delegate void AthenaWorksheetRemovedHandler(AthenaWorksheet sheet);
}
