namespace Dorveren.Reporting.DataProvider
{
	//
	// Dimension hierarchy interface
	public interface IHierarchy : IHierarchyObject
	{
		// retrieves hierarchy dimension
		IDimension Dimension { get; }
		// retrieves root node of hierarchy
		IHierarchyNodes Nodes { get; }
		// service methods
		IHierarchyNode FindNode(string uniqueName);
	}
}
