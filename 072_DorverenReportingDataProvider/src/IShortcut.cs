namespace Dorveren.Reporting.DataProvider
{
	//
	// Shortcut interface
	public interface IShortcut : ITypedValue
	{
		// retrieves shortcut unique name
		string UniqueName { get; }
		// retrieves shortcut description
		string Description { get; }
	}
}
