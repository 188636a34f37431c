/*
 * Kinds of auto-complete selection, numbered explicitly from zero to four.
 */
namespace Agora.Athena.Datasources
{
    internal enum AthenaAutoCompleteTypes : int
    {
        SingleSelection = 0,
        SingleDateSelection = 1,
        RangeNumberSelection = 2,
        RangeSelect = 3,
        RangeDateSelection = 4,
    }
}
