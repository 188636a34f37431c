namespace Dorveren.Reporting.DataProvider
{
	//
	// Named object with description
	public interface IHierarchyObject
	{
		// retrieves node name
		string UniqueName { get; }
		// retrieves node display name
		string DisplayName { get; }
		// retrieves object description
		string Description { get; }
	}
}
