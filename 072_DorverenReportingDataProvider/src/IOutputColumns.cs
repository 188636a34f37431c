using System.Collections;
using System.Collections.Generic;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service column collection interface
	public interface IOutputColumns : IEnumerable<IOutputColumn>
	{
		// retrieves count of column in collection
		int Count { get; }
		// retrieves column by index
		IOutputColumn this[int index] { get; }
		// retrieves object by unique name
		IOutputColumn this[string uniqueName] { get; }
		// test availability of object in collection
		bool Contains(string uniqueName);
	}
}
