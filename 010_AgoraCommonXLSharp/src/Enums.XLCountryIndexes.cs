/*
 * Country indexes with sparse explicit values. Because the gaps are large, casting an arbitrary
 * integer often gives an unnamed value, which Enum.IsDefined can detect before use.
 */
namespace Agora.Common.XLSharp {
    public enum XLCountryIndexes {
        UnitedStates = 1,
        Canada = 2,
        LatinAmerica = 3,
        Netherlands = 31,
        Belgium = 32,
        France = 33,
        Spain = 34,
        Italy = 39,
        Switzerland = 41,
        Austria = 43,
        UnitedKingdom = 44,
        Denmark = 45,
        Sweden = 46,
        Norway = 47,
        Germany = 49,
        Mexico = 52,
        Brazil = 55,
        Australia = 61,
        NewZealand = 64,
        Japan = 81,
        SouthKorea = 82,
        Portugal = 351,
        Iceland = 354,
        Finland = 358,
        SaudiArabia = 785,
        Taiwan = 886,
        Israel = 972,
    }
}
