/*
 * Calculation modes; AutomaticExceptTables uses the negative value -1.
 */
namespace Agora.Common.XLSharp {
    public enum XLCalculationModes {
        Manual = 0,
        Automatic = 1,
        AutomaticExceptTables = -1,
    }
}
