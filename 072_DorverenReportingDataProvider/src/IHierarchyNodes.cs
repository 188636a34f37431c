using System.Collections;
using System.Collections.Generic;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Hierarchy node collection interface
	public interface IHierarchyNodes : IEnumerable<IHierarchyNode>
	{
		// retrieves number of nodes in this collction
		int Count { get; }
		// retrieves node with given name
		IHierarchyNode this[string uniqueName] { get; }
		// check if node with given name is within collection
		bool Contains(string uniqueName);
	}
}
