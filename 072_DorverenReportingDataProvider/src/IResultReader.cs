namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service result reader interface
	public interface IResultReader
	{
		// retrievs flag indicating if operation was successful
		bool Success { get; }
		// retriebes error message
		string[] Errors { get; }
		// get or set flag indicating whether page is calculated on-demand
		bool PageFlowing { get; set; }
		// retrieves flag indicating whether result set supports paging
		bool IsPaged { get; }
		// retrieves list of output columns which are read
		string[] Columns { get; }
		// retrieves page size used by query
		int PageSize { get; }
		// retrieves page count - result set size size supported, otherwise -1
		long PageCount { get; }
		// retrieves current reader position
		int Position { get; }
		// close reader
		void Close();
		// reset reader to initial state
		void Reset();
		// fetch specific page
		bool SeekPage(int page);
		// read next row from result set
		bool Read();
		// retrieve column values
		object GetValue(string column);
		/// <summary>
		/// Values are available by column name or by position in Columns.
		/// </summary>
		object GetValue(int index);
		string GetStringValue(string column);
		string GetStringValue(int index);
	}
}
