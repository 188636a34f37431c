using System.Collections;
using System.Collections.Generic;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service parameter collection interface
	public interface IExportServiceParameters : IEnumerable<IExportServiceParameter>
	{
		// retrieves count of column in collection
		int Count { get; }
		// retrieves parmeetr by unique name
		IExportServiceParameter this[string uniqueName] { get; }
		// test availability of object in collection
		bool Contains(string uniqueName);
	}
}
