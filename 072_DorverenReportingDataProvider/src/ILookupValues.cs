namespace Dorveren.Reporting.DataProvider
{
	//
	// Lookup values source
	public enum LookupValueSource
	{
		Unknown,
		/// <summary>
		/// Says whether lookup values came from an export service or a shortcut resolver;
		/// SourceName names it.
		/// </summary>
		ExportService,
		ShortcutResolver
	};


	//
	// Lookup value container interface
	public interface ILookupValues : ITypedValues
	{
		// retrieves source of values
		LookupValueSource SourceType { get; }
		// retrieves source name
		string SourceName { get; }
	}
}
