/*
 * Picks workbook (zero, so also the default value) or worksheet (one).
 */
namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    public enum ExcelExecuteFlag
    {
        Workbook = 0,
        Worksheet = 1
    }
}
