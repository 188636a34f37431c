/*
 * Callback that is given the worksheet that has been resized.
 */
namespace Agora.Athena.Datasources
{
    public delegate void AthenaSheetResizedHandler(AthenaWorksheet sheet);
}
