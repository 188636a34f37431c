namespace Dorveren.Reporting.DataProvider
{
	//
	// Metadata service interface
	public interface IMetadataService
	{
		// retrieves root group
		IExportServiceGroup RootGroup { get; }
		// lookup methods
		IExportServiceGroup FindGroup(string path);
		/// <summary>
		/// FindGroup takes a path, while FindService takes a unique name.
		/// </summary>
		IExportService FindService(string uniqueName);
		// close service
		void Close();
	}
}
