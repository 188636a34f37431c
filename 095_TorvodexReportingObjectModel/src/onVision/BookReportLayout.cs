namespace Torvodex.Reporting.ObjectModel.onVision.XmlObjectModel
{
    /// <summary>How a report is scaled on the printed page.</summary>
    public enum ScalingMode
    {
        Percent = 0,
        FitToPages = 1
    }

    /// <summary>Page margins of a book's report.</summary>
    public interface IBookReportMargins
    {
        int Left { get; set; }
        int Right { get; set; }
        int Top { get; set; }
        int Bottom { get; set; }
    }

    /// <summary>A page header or footer: its text and whether a line separates it from the page.</summary>
    public interface IBookReportHeaderFooter
    {
        string Text { get; set; }
        bool Separator { get; set; }
    }

    /// <summary>The page layout a report is printed with inside a book.</summary>
    public interface IBookReportLayout
    {
        System.Drawing.Printing.PaperSize PaperSize { get; set; }
        bool Landscape { get; set; }
        bool CenterHorizontally { get; set; }
        bool CenterVertically { get; set; }
        IBookReportMargins Margins { get; }
        int HeaderMargin { get; set; }
        int FooterMargin { get; set; }
        IBookReportHeaderFooter Header { get; }
        IBookReportHeaderFooter Footer { get; }
        bool PrintGrid { get; set; }
        bool PrintRowsHeader { get; set; }
        bool RowsHeaderOnFirstPage { get; set; }
        bool PrintColumnsHeader { get; set; }
        bool ColumnsHeaderOnFirstPage { get; set; }
        string CellArea { get; set; }
        string RowsToRepeat { get; set; }
        string ColumnsToRepeat { get; set; }
        ScalingMode ScaleMode { get; set; }
        int ScaleFactor { get; set; }
    }
}
