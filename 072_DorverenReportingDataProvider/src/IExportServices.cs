using System.Collections;
using System.Collections.Generic;

namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service collection interface
	public interface IExportServices : IEnumerable<IExportService>
	{
		// retrieves number of services in thi collction
		int Count { get; }
		// retrieves service with given unique name
		IExportService this[string uniqueName] { get; }
		// check if service with given unique name is within collection
		bool Contains(string uniqueName);
	}
}
