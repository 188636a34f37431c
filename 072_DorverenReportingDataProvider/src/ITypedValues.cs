using System.Collections;
using System.Collections.Generic;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service parameter collection interface
	public interface ITypedValues : IEnumerable<ITypedValue>
	{
		// retrieves number of values in collection
		int Count { get; }
		// retrieves value by index
		ITypedValue this[int index] { get; }
	}
}
