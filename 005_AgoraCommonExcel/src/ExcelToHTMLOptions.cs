/*
 * Collects the settings for a conversion: header, gridline, grouping and image switches,
 * alignment, paging sizes, image paths, and which sheets and named ranges to convert. Per-sheet
 * choices live in a table of selections keyed by sheet name, created on first use by the two
 * setters and read by IsSheetEnabled and IsNamedRangeEnabled. The two convert-everything flags win
 * over that table, so the selections only matter once the matching flag is false.
 */
using System;
using System.Collections;

using Agora.Common.Excel;

namespace Agora.Common.Excel
{
	public class ExcelToHTMLOptions
	{
		private bool _showRowHeaders = true;
		private bool _showColumnHeaders = true;
		private ExcelToHTMLVerticalAlignments _verticalAlignment;
		private ExcelToHTMLHorizontalAlignemnts _horizontalAlignment = ExcelToHTMLHorizontalAlignemnts.Center;
		private bool _supportGrouping = true;
		private bool _supportImages = true;
		private bool _showDefaultGridlines = true;
		private bool _enabledPaging = true;
		private int _rowsUntilPageBreak = 1000;
		private int _columnUntilPageBreak = 50;
		private bool _ignoreExcelPageBreaks;
		private bool _convertEveryNamedRange;
		private bool _usePrintRegions;
		private bool _convertEverySheet = true;
		private bool _debugMode;
		private bool _ignoreTBodys;

		private string _sheetIgnoreFilter = "";
		private string _namedRangeIgnoreFilter = "";

		/// <summary>
		/// Maps each sheet name to its selection; keys compare as exact strings, and a null name
		/// throws in Contains.
		/// </summary>
		private Hashtable _selectedSheets = new Hashtable();

		private string _imageOutputPath = "";
		private string _imageSourcePath = "";

		public ExcelToHTMLOptions()
		{
			
		}

		public string ImageOutputPath
		{
			get { return _imageOutputPath;}
			// Appends a backslash if one is missing, so an empty value becomes a lone backslash
			// and a value already ending in one is kept as is; a null value throws when EndsWith
			// is called.
			set
			{
				_imageOutputPath = value;
				if (!_imageOutputPath.EndsWith("\\"))
				{
					_imageOutputPath += "\\";
				}
			}
		}

		public string ImageSourcePath
		{
			get { return _imageSourcePath;}
			// Same trailing-backslash rule as ImageOutputPath.
			set
			{
				_imageSourcePath = value;
				if (!_imageSourcePath.EndsWith("\\"))
				{
					_imageSourcePath += "\\";
				}
			}
		}

		public bool UsePrintRegions
		{
			get { return _usePrintRegions; }
			set{_usePrintRegions = value;}
		}

		public bool IgnoreTBodys
		{
			get { return _ignoreTBodys;}
			set{_ignoreTBodys = value;}
		}

		public bool DebugMode
		{
			get {return _debugMode;}
			set {_debugMode = value;}
		}

		public string NamedRangeIgnoreFilter
		{
			get {return _namedRangeIgnoreFilter;}
			set {_namedRangeIgnoreFilter = value;}
		}

		public string SheetIgnoreFilter
		{
			get {return _sheetIgnoreFilter;}
			set {_sheetIgnoreFilter = value;}
		}

		public bool ConvertEveryNamedRange
		{
			get { return _convertEveryNamedRange; }
			set { _convertEveryNamedRange = value;}
		}

		public bool ConvertEverySheet
		{
			get { return _convertEverySheet; }
			set { _convertEverySheet = value;}
		}

		/// <summary>
		/// A new selection starts disabled, so calling this with false still records the sheet,
		/// which matters only when ConvertEverySheet is false.
		/// </summary>
		public void SetSheetEnabled(string sheetName, bool isEnabled)
		{
			if (!_selectedSheets.Contains(sheetName))
			{
				_selectedSheets.Add(sheetName, new ExcelToHTMLSelection(sheetName));
			}
			((ExcelToHTMLSelection)_selectedSheets[sheetName]).Enabled = isEnabled;
		}

		/// <summary>
		/// Creating the selection here does not enable the sheet itself; IsSheetEnabled still
		/// reports false for it unless SetSheetEnabled turns it on or ConvertEverySheet is true.
		/// </summary>
		public void SetNamedRangeEnabled(string sheetName, string namedRange, bool isEnabled)
		{
			if (!_selectedSheets.Contains(sheetName))
			{
				_selectedSheets.Add(sheetName, new ExcelToHTMLSelection(sheetName));
			}

			((ExcelToHTMLSelection)_selectedSheets[sheetName]).SetNamedRangeEnabled(namedRange, isEnabled);
		}

		/// <summary>
		/// With ConvertEveryNamedRange false by default, a named range counts only after
		/// SetNamedRangeEnabled added it for this exact sheet; an unknown sheet gives false.
		/// </summary>
		public bool IsNamedRangeEnabled(string sheetName, string namedRange)
		{
			if (_convertEveryNamedRange)
			{
				return true;
			}

			if (!_selectedSheets.Contains(sheetName))
			{
				return false;
			}

			return ((ExcelToHTMLSelection)_selectedSheets[sheetName]).IsNamedRangeEnabled(namedRange);
		}

		/// <summary>
		/// ConvertEverySheet starts true, so every sheet converts until it is set false; after that
		/// only sheets switched on by SetSheetEnabled pass.
		/// </summary>
		public bool IsSheetEnabled(string sheetName)
		{
			if (_convertEverySheet)
			{
				return true;
			}

			if (!_selectedSheets.Contains(sheetName))
			{
				return false;
			}

			return ((ExcelToHTMLSelection)_selectedSheets[sheetName]).Enabled;
		}

		/// <summary>
		/// Builds a fresh instance on each read; besides repeating the field defaults it sets
		/// VerticalAlignment to Top, which the plain constructor leaves at the enum default.
		/// </summary>
		public static ExcelToHTMLOptions DefaultOptions
		{
			get
			{
				ExcelToHTMLOptions options = new ExcelToHTMLOptions();
				options.ShowColumnHeaders = true;
				options.ShowRowHeaders = true;
				options.ShowDefaultGridlines = true;
				options.SupportGrouping = true;
				options.SupportImages = true;
				options.HorizontalAlignment = ExcelToHTMLHorizontalAlignemnts.Center;
				options.VerticalAlignment =ExcelToHTMLVerticalAlignments.Top;
				options.RowsUntilPageBreak = 1000;
				options.ColumnsUntilPageBreak = 50;
				options.EnablePaging = true;
                options.IgnoreExcelPageBreaks = false;
				return options;
			}
		}

		#region Properties

		public int ColumnsUntilPageBreak
		{
			get	{return _columnUntilPageBreak;}
			set	{_columnUntilPageBreak = value;}
		}

		public int RowsUntilPageBreak
		{
			get	{return _rowsUntilPageBreak;}
			set	{_rowsUntilPageBreak = value;}
		}

		public bool IgnoreExcelPageBreaks
		{
			get	{return _ignoreExcelPageBreaks;}
			set	{this._ignoreExcelPageBreaks = value;}
		}

		public bool EnablePaging
		{
			get	{return _enabledPaging;}
			set	{this._enabledPaging = value;}
		}

		public ExcelToHTMLVerticalAlignments VerticalAlignment
		{
			get {return _verticalAlignment;}
			set {this._verticalAlignment = value;}
		}

		public ExcelToHTMLHorizontalAlignemnts HorizontalAlignment
		{
			get {return _horizontalAlignment;}
			set {this._horizontalAlignment = value;}
		}

		public bool ShowDefaultGridlines
		{
			get { return _showDefaultGridlines; }
			set	{ _showDefaultGridlines = value; }
		}

		public bool SupportImages
		{
			get {return _supportImages;}
			set {this._supportImages = value;}
		}

		public bool SupportGrouping
		{
			get {return _supportGrouping;}
			set {this._supportGrouping = value;}
		}

		public bool ShowRowHeaders
		{
			get {return _showRowHeaders;}
			set {this._showRowHeaders = value;}
		}

		
		public bool ShowColumnHeaders
		{
			get {return _showColumnHeaders;}
			set {this._showColumnHeaders = value;}
		}


		#endregion
	}
}
