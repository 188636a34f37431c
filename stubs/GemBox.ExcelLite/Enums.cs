// Stand-in for the enumerations of GemBox.ExcelLite: only the members the program uses.
namespace GemBox.ExcelLite
{
    public enum CsvType { CommaDelimited, SemicolonDelimited, TabDelimited }
    public enum XlsOptions { None, PreserveAll }
    public enum IndividualBorder { Top, Bottom, Left, Right }
    public enum LineStyle
    {
        None, Thin, Medium, Dashed, Dotted, Thick, DoubleLine, Hair, MediumDashed, DashDot,
        MediumDashDot, DashDotDot, MediumDashDotDot, SlantDashDot
    }
    public enum FillPatternStyle { None, Solid, Pattern }
    public enum HorizontalAlignmentStyle { General, Left, Center, Right, Fill, Justify, CenterAcross }
    public enum VerticalAlignmentStyle { Top, Center, Bottom, Justify }
}
