/*
 * Enumerates report file kinds, with zero reserved for an unknown or unset kind.
 */
namespace Dorveren.ZALVOTIA.WebEnabled.Facade.ICEFile
{
    public enum FileType
    {
        Unknown = 0,
        ExecutiveReport =1,
        OfficeExcel =2
    }
}
