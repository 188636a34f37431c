namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service interface
	public interface IExportService
	{
		// retrieves service name
		string UniqueName { get; }
		// retrieves service display name
		string DisplayName { get; }	
		// retrieves service description
		string Description { get; }
		// retrieves parent group
		IExportServiceGroup Parent { get; }
		// retrieves columns provided by service
		IOutputColumns Columns { get; }
		// retrieves all parameters accepted by service
		IExportServiceParameters Parameters { get; }
		// retrieves parameter with given unique name or null
		IExportServiceParameter FindParameter(string uniqueName);
		// retrieves exector object which could be used to execute service
		IExportServiceExecutor GetExecutor();
		// refresh metadata
		bool Refresh();
	}
}
