/*
 * Three kinds: IsDefined, IsPrintRegion and IsPringTiles.
 */
using GemBox.ExcelLite;

namespace Agora.Common.Excel
{
    public enum NamedRangeType
    {
        IsDefined,
        IsPrintRegion,
        IsPringTiles
    }
}
