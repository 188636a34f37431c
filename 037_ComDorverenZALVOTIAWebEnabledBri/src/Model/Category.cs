/*
 * Codes nine categories: book is 0 and primary is 1, then steps of ten up to breakout at 50, then
 * 100 and 200.
 */
namespace Com.Dorveren.ZALVOTIA.WebEnabled.Bridge.Model
{
    /// <summary>
    /// Category
    /// </summary>
    public enum Category
    {
        IS_BOOK = 0,
        IS_PRIMARY = 1,
        IS_DRILLDOWN = 10,
        IS_TRANSACTIONS = 20,
        IS_EXPAND = 30,
        IS_FILTER = 40,
        IS_BREAKOUT = 50,
        IS_BREAKOUT_HEADER = 100,
        IS_CUBE = 200
    }
}
