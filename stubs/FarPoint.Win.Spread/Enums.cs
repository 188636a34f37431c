// Stand-in for FarPoint Spread's enumerations: only the members the program uses.
namespace FarPoint.Win
{
    public enum ComplexBorderSideStyle
    {
        None, ThinLine, MediumLine, ThickLine, DoubleLine, Dot, Dash, DashDot, DashDotDot,
        HorizontalEmboss, HorizontalGroove, HorizontalRaise, MediumBottomOnly, MediumTopOnly,
        MonoEmboss, MonoGroove, MonoRaise, ThinMedium
    }
}

namespace FarPoint.Win.Spread
{
    public enum CellHorizontalAlignment { General, Left, Center, Right }
    public enum CellVerticalAlignment { General, Top, Center, Bottom }
}

namespace FarPoint.Win.Spread.Model
{
    public enum ReferenceStyle { A1, R1C1 }
    public enum NonEmptyItemFlag { Data = 1, Style = 2, Tag = 4 }
    public enum SortIndicator { None, Ascending, Descending }
    public enum SelectionPolicy { Single, Range, MultiRange }
}

namespace FarPoint.Excel
{
    public enum ExcelSaveFlags { NoFlagsSet, SaveAsFiltered }
}
