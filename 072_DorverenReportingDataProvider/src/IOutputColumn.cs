using System;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service output column interface
	public interface IOutputColumn
	{
		// retrieves column name
		string UniqueName { get; }
		// retrieves column display name
		string DisplayName { get; }
		// retrieves column description
		string Description { get; }
		// retrieves column type
		DataType Type { get; }
		// retrieves preconfigured sorting order if any
		ColumnSortingOrder SortingOrder { get; }
	}
}
