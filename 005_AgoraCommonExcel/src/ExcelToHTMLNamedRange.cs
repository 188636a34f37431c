/*
 * Describes a named cell range by its start and end row and column, typed as a print region or
 * print tiles when its name is one of two control-character strings.
 */
namespace Agora.Common.Excel
{
	public class ExcelToHTMLNamedRange : ExcelToHTMLPages
	{
		private int _startRow;
		private int _endRow;
		private int _startColumn;
		private int _endColumn;
		private NamedRangeType _type;

		/// <summary>
		/// The base receives the range name as its sheet name and the end cell as its last used
		/// cell; any other name keeps _type at the enum default.
		/// </summary>
		public ExcelToHTMLNamedRange(string name, int startRow, int startColumn, int endRow, int endColumn) : base(name, endRow, endColumn)
		{
			_startRow = startRow;
			_endRow = endRow;
			_startColumn = startColumn;
			_endColumn = endColumn;

			if (name == "\x06")
			{
				_type = NamedRangeType.IsPrintRegion;
			}
			else if (name == "\x07")
			{
				_type = NamedRangeType.IsPringTiles;
			}
		}

		public NamedRangeType NamedRangeType
		{
			get {return _type;}
		}

		public int StartRow
		{
			get	{return _startRow;}
		}

		public int StartColumn
		{
			get	{return _startColumn;}
		}

		public int EndRow
		{
			get	{return _endRow;}
		}

		public int EndColumn
		{
			get	{return _endColumn;}
		}
	}
}
