/*
 * Sources passed to GetDynamicMenuItems when asking for menu entries: create new or import,
 * numbered 0 and 1.
 */
namespace Agora.ReportDesk.Documents
{
    public enum DynamicMenuSources : int
    {
        CreateNew,
        Import
    }
}
