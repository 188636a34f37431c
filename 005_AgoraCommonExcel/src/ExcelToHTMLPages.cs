/*
 * Keeps a sheet's last used row and column plus two ordered lists of page bounds, one for rows and
 * one for columns, which callers fill through the add methods and read back by index, using the
 * counts as limits.
 */
using System.Collections;

namespace Agora.Common.Excel
{
	public class ExcelToHTMLPages
	{
		private int _lastRowUsed;
		private int _lastColumnUsed;
		private string _sheetName = "";
		private ArrayList _rowPages = new ArrayList();
		private ArrayList _columnPages = new ArrayList();

		public ExcelToHTMLPages(string sheetName, int lastRowUsed, int lastColumnUsed)
		{
			_sheetName = sheetName;
			_lastColumnUsed = lastColumnUsed;
			_lastRowUsed = lastRowUsed;
		}

		public int LastRowUsed
		{
			get { return _lastRowUsed;}
		}

		public int LastColumnUsed
		{
			get { return _lastColumnUsed;}
		}

		public string SheetName
		{
			get { return _sheetName;}
		}

		public int RowPageCount
		{
			get { return _rowPages.Count;}
		}

		public int ColumnPageCount
		{
			get { return _columnPages.Count;}
		}

		/// <summary>
		/// Indexes follow the order pages were added; an index outside 0 to RowPageCount minus one
		/// throws ArgumentOutOfRangeException.
		/// </summary>
		public ExcelToHTMLPageBounds GetRowPage(int index)
		{
			return (ExcelToHTMLPageBounds)_rowPages[index];
		}

		public ExcelToHTMLPageBounds GetColumnPage(int index)
		{
			return (ExcelToHTMLPageBounds)_columnPages[index];
		}

		public void AddRowPage(ExcelToHTMLPageBounds page)
		{
			_rowPages.Add(page);
		}

		public void AddRowPages(ICollection pages)
		{
			_rowPages.AddRange(pages);
		}

		public void AddColumnPage(ExcelToHTMLPageBounds page)
		{
			_columnPages.Add(page);
		}

		public void AddColumnPages(ICollection pages)
		{
			_columnPages.AddRange(pages);
		}

		/// <summary>
		/// Empties both page lists but keeps the sheet name and the last used row and column.
		/// </summary>
		public void Clear()
		{
			_rowPages.Clear();
			_columnPages.Clear();
		}
	}
}
