/*
 * Records one sheet's enabled flag, false at start, and the names of its enabled named ranges.
 */
using System;
using System.Collections;

namespace Agora.Common.Excel
{
	internal class ExcelToHTMLSelection
	{
		private bool _enabled;
		private string _sheetName = "";
		private ArrayList _namedRanges = new ArrayList();

		public ExcelToHTMLSelection(string sheetName)
		{
			_sheetName = sheetName;
		}

		public string SheetName
		{
			get { return _sheetName;}
		}

		public bool Enabled
		{
			get { return _enabled;}
			set { _enabled = value;}
		}

		public bool IsNamedRangeEnabled(string namedRange)
		{
			return _namedRanges.Contains(namedRange);
		}

		/// <summary>
		/// Adding skips names already present, so the list holds each name at most once and one
		/// removal fully disables it; removing an absent name does nothing.
		/// </summary>
		public void SetNamedRangeEnabled(string namedRange, bool isEnabled)
		{
			if (!isEnabled)
			{
				_namedRanges.Remove(namedRange);
			}
			else
			{
				if (!_namedRanges.Contains(namedRange))
				{
					_namedRanges.Add(namedRange);
				}
			}
		}
	}
}
