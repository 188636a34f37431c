namespace Dorveren.Reporting.DataProvider
{
	//
	// Export service group interface
	public interface IExportServiceGroup
	{
		// retrieves group name
		string UniqueName { get; }
		// retrieves group display name
		string DisplayName { get; }	
		// retrieves group description
		string Description { get; }
		// retrieves parent group
		IExportServiceGroup Parent { get; }
		// retrieves child groups
		IExportServiceGroups Groups { get; }
		// retrieves group services
		IExportServices Services { get; }
		// refresh metadata
		bool Refresh();
	}
}
