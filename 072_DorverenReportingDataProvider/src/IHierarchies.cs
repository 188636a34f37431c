using System.Collections;
using System.Collections.Generic;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Hierarchy collection interface
	public interface IHierarchies : IEnumerable<IHierarchy>
	{
		// retrieves number of objects in thi collction
		int Count { get; }
		// retrieves object with given name
		IHierarchy this[string uniqueName] { get; }
		// check if object with given name is within collection
		bool Contains(string uniqueName);
	}
}
