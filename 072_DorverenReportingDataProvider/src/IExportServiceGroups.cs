using System.Collections;
using System.Collections.Generic;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service group collection interface
	public interface IExportServiceGroups : IEnumerable<IExportServiceGroup>
	{
		// retrieves number of groups in thi collction
		int Count { get; }
		// retrieves group with given unique name
		IExportServiceGroup this[string name] { get; }
		// check if group with given unique name is within collection
		bool Contains(string name);
	}
}
