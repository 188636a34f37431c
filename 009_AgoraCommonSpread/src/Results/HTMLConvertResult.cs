/*
 * Carries the outcome of an HTML conversion: the produced HTML, elapsed time and the row and
 * column range covered, or, through the base class, an error. Values are set only by constructors
 * and exposed read-only.
 */
using System;

namespace Agora.Common.Spread.Results
{
	/// <summary>
	/// This class is used to return results from the HTML conversion functions in this library
	/// </summary>
	public class HTMLConvertResult : SpreadResult
	{
		private long _timeTaken;

		private int _rowStart;
		private int _rowCount;
		private int _colStart;
		private int _colCount;
		private string _HTMLBuffer = "";
		
		public HTMLConvertResult()
		{
		}

		/// <summary>
		/// Failure results leave HTMLBuffer empty and all range values zero.
		/// </summary>
		public HTMLConvertResult(Exception e)
			: base(e)
		{
		}

		public HTMLConvertResult(string errorMessage, string stackTrace) 
			: base(errorMessage, stackTrace)
		{
		}

		/// <summary>
		/// Base default constructor leaves Success true; note argument order is both starts, then
		/// both counts.
		/// </summary>
		public HTMLConvertResult(string HTMLBuffer, long timeTaken, int rowStart, int colStart, int rowCount, int colCount)
		{
			_HTMLBuffer = HTMLBuffer;
			_timeTaken = timeTaken;

			_rowStart = rowStart;
			_rowCount = rowCount;
			_colStart = colStart;
			_colCount = colCount;
		}

		public int RowStart =>
			_rowStart;

		public int RowCount =>
			_rowCount;

		public int ColStart =>
			_colStart;

		public int ColCount =>
			_colCount;

		public string HTMLBuffer =>
			_HTMLBuffer;

		public long TimeTaken =>
			_timeTaken;
	}
}
