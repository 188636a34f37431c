namespace Dorveren.Reporting.DataProvider
{
	//
	// Dimension interface
	public interface IDimension : IHierarchyObject
	{
		// retrieves flag indicating whether dimension is flat list
		bool IsFlatList { get; }
		// retrieves container of dimension hierarchies
		IHierarchies Hierarchies { get; }
		// service methods
		IHierarchyNode FindNode(string uniqueName);
		/// <summary>
		/// Result semantics are defined by the implementation.
		/// </summary>
		bool Refresh();
	}
}
