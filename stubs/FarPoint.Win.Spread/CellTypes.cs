// Stand-in for FarPoint Spread's cell types: markers of how a cell shows its value.
namespace FarPoint.Win.Spread.CellType
{
    public interface ICellType
    {
    }

    public class GeneralCellType : ICellType { }
    public class TextCellType : ICellType { }
    public class NumberCellType : ICellType { }
    public class CurrencyCellType : ICellType { }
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
