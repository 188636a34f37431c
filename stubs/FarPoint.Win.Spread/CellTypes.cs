// Stand-in for FarPoint Spread's cell types: markers of how a cell shows its value.
namespace FarPoint.Win.Spread.CellType
{
    public interface ICellType
    {
    }

    public class GeneralCellType : ICellType { }
    public class TextCellType : ICellType
    {
        public bool ReadOnly { get; set; }
        public bool Multiline { get; set; }
    }
    public class ComboBoxCellType : ICellType
    {
        public string[] Items { get; set; } = new string[0];
    }
    /// <summary>Draws a column header, with the pictures of an ascending and a descending sort.</summary>
    public class ColumnHeaderRenderer
    {
        public System.Drawing.Image Picture { get; set; }
        public System.Drawing.Image PictureDown { get; set; }
    }
    public class NumberCellType : ICellType { }
    public class CurrencyCellType : ICellType
    {
        public bool ShowCurrencySymbol { get; set; }
    }
    public class DateTimeCellType : ICellType { }
    /// <summary>How a percent cell shows its value.</summary>
    public class PercentFormat { }
}

namespace FarPoint.CalcEngine
{
    /// <summary>An error value of a formula (#DIV/0!, #REF! ...).</summary>
    public class CalcError
    {
        private string _text;
        public CalcError(string text) { _text = text; }
        public override string ToString() { return _text; }
    }
}
