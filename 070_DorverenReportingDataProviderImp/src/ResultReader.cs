/*
 * Reads the rows of an export service result one page at a time. The constructor takes the first
 * page, Read moves a row position within it, and SeekPage fetches other pages from the bridge
 * through the page's executed-service handle. Success and Errors describe the page currently held,
 * and IsPaged is true when that handle is not -1. Close hands the handle back to the bridge, and
 * after that Read and SeekPage throw.
 */
using System;
using System.Collections.Generic;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Provider's own reader for the result of an executed export service (see IExportServiceExecutor.ExecuteNative).
	/// </summary>
	internal class ResultReader : IResultReader
	{
		public ResultReader(IDataServiceBridge _bridge, ESResultPage _page, List<string> _columns, int _pageSize)
		{
			bridge = _bridge;
			page = _page;
			columns = _columns.ToArray();
			pageSize = _pageSize;
			// Starts before the first row, so the first Read moves to row 0.
			position = -1;
			pageIndex = 0;
		}

		public bool Success
		{
			get { return page.errors == null || page.errors.Count == 0; }
		}

		public string[] Errors
		{
			get { return page.errors == null ? new string[0] : page.errors.ToArray(); }
		}

		/// <summary>
		/// When set, Read goes on into the next page at the end of a page.
		/// </summary>
		public bool PageFlowing { get; set; }

		public bool IsPaged
		{
			get { return page.executedServiceHandle != -1; }
		}

		public string[] Columns
		{
			get { return columns; }
		}

		public int PageSize
		{
			get { return pageSize; }
		}

		public long PageCount
		{
			get { return page.count; }
		}

		public int Position
		{
			get { return position; }
		}

		public void Close()
		{
			if (bridge != null && page.executedServiceHandle != -1)
			{
				bridge.CloseExecutedES(page.executedServiceHandle);
			}
			bridge = null;
		}

		public void Reset()
		{
			SeekPage(0);
		}

		public bool SeekPage(int index)
		{
			if (bridge == null) throw new InvalidOperationException("Reader is already closed.");
			// Asking for the page already held only rewinds it, which lets Reset work on a result
			// that is not paged.
			if (index == pageIndex)
			{
				position = -1;
				return true;
			}
			if (!IsPaged || index < 0 || index >= page.count)
			{
				return false;
			}
			ESResultPage otherPage = bridge.GetExecutedESPage(page.executedServiceHandle, index);
			if (otherPage == null)
			{
				return false;
			}
			page = otherPage;
			pageIndex = index;
			position = -1;
			return true;
		}

		public bool Read()
		{
			if (bridge == null) throw new InvalidOperationException("Reader is already closed.");
			if (!Success)
			{
				return false;
			}
			position++;
			if (position < page.rowCount)
			{
				return true;
			}
			// With PageFlowing on, the end of a page loads the next page and reads its first row.
			// For example, three rows at page size 2 read as rows 0 and 1 of page 0, then row 0 of
			// page 1, then false.
			if (PageFlowing && pageIndex + 1 < page.count && SeekPage(pageIndex + 1))
			{
				return Read();
			}
			return false;
		}

		public object GetValue(string column)
		{
			// An unknown name gives index -1, which GetValue(int) rejects as an invalid column.
			return GetValue(Array.IndexOf(columns, column));
		}

		public object GetValue(int index)
		{
			if (position < 0 || position >= page.rowCount) throw new ResultReadException("Reader: Invalid position.");
			if (index < 0 || index >= columns.Length) throw new ResultReadException("Reader: Invalid column.");
			return page.data[position][index];
		}

		public string GetStringValue(string column)
		{
			return Convert.ToString(GetValue(column));
		}

		public string GetStringValue(int index)
		{
			return Convert.ToString(GetValue(index));
		}

		private IDataServiceBridge bridge;

		private ESResultPage page;

		private string[] columns;

		private int pageSize;

		private int position;

		private int pageIndex;
	}
}
