namespace Dorveren.Reporting.DataProvider
{
	//
	// Dimension hierarchy node interface
	public interface IHierarchyNode : IHierarchyObject
	{
		// retrieves nodes hierarchy
		IHierarchy Hierarchy { get; }
		// retrieves parent node
		IHierarchyNode Parent { get; }
		// retrieves child nodes
		IHierarchyNodes Nodes { get; }
	}
}
