/*
 * Describes one sheet: its name, last used row and column, whether it is blank, and its named
 * ranges in the order added. The print-region and print-tiles lookups scan those ranges for the
 * type each range set from its name at construction.
 */
using System.Collections;

namespace Agora.Common.Excel
{
	public class ExcelToHTMLSheetInfo
	{
		private int _lastRowUsed;
		private int _lastColumnUsed;
		private bool _isBlank;
		private string _sheetName = "";

		private ArrayList _namedRanges = new ArrayList();

		/// <summary>
		/// Leaves the last used row and column at zero whatever isBlank says.
		/// </summary>
		public ExcelToHTMLSheetInfo(string sheetName, bool isBlank)
		{
			_sheetName = sheetName;
			_isBlank = isBlank;
		}

		/// <summary>
		/// A sheet counts as blank only when both values are zero: (0, 0) is blank, while (0, 5) or
		/// (3, 0) is not.
		/// </summary>
		public ExcelToHTMLSheetInfo(string sheetName, int lastRowUsed, int lastColumnUsed)
		{
			_sheetName = sheetName;
			_lastColumnUsed = lastColumnUsed;
			_lastRowUsed = lastRowUsed;
			_isBlank = (lastRowUsed==0 && lastColumnUsed==0);
		}

		public bool ContainsPrintRegion
		{
			get
			{
				for (int count=0; count<_namedRanges.Count; count++)
				{
					if (NamedRange(count).NamedRangeType == NamedRangeType.IsPrintRegion)
					{
						return true;
					}
				}
				return false;

			}
		}

		/// <summary>
		/// Returns the first range of print-region type, or null when none exists, so callers can
		/// check ContainsPrintRegion first.
		/// </summary>
		public ExcelToHTMLNamedRange PrintRegion
		{
			get
			{
				for (int count=0; count<_namedRanges.Count; count++)
				{
					if (NamedRange(count).NamedRangeType == NamedRangeType.IsPrintRegion)
					{
						return NamedRange(count);
					}
				}
				return null;
			}
		}


		public ExcelToHTMLNamedRange PrintTiles
		{
			get
			{
				for (int count=0; count<_namedRanges.Count; count++)
				{
					if (NamedRange(count).NamedRangeType == NamedRangeType.IsPringTiles)
					{
						return NamedRange(count);
					}
				}
				return null;
			}
		}

		public bool ContainsPrintTiles
		{
			get
			{
				for (int count=0; count<_namedRanges.Count; count++)
				{
					if (NamedRange(count).NamedRangeType == NamedRangeType.IsPringTiles)
					{
						return true;
					}
				}
				return false;
			}
		}

		public string SheetName
		{
			get { return _sheetName;}
		}

		public bool IsBlank
		{
			get { return _isBlank;}
		}

		public int LastRowUsed
		{
			get { return _lastRowUsed;}
		}

		public int LastColumnUsed
		{
			get { return _lastColumnUsed;}
		}

		#region NamedRange Iterations 

		public int NamedRangesCount
		{
			get { return _namedRanges.Count;}
		}

		/// <summary>
		/// An index outside 0 to NamedRangesCount minus one throws ArgumentOutOfRangeException.
		/// </summary>
		public ExcelToHTMLNamedRange NamedRange(int index)
		{
			return (ExcelToHTMLNamedRange)_namedRanges[index];
		}

		public void NamedRangeAdd(ExcelToHTMLNamedRange namedRange)
		{
			_namedRanges.Add(namedRange);
		}

		#endregion
	}
}
