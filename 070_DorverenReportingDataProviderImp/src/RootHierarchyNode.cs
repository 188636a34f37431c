namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Represents virtual root node of a hierarchy. Used to start traversing the hierarchy.
	/// </summary>
	/// <remarks>An instance of node must be creted via MetadataService or its traversing functions.</remarks>
	internal class RootHierarchyNode : HierarchyNode
	{
		/// <summary>
		/// Creates new instance of root node.
		/// </summary>
		/// <param name="_hierarchy">Reference to parent hierarchy.</param>
		/// <param name="_data">Data of the hierarchy.</param>
		public RootHierarchyNode(Hierarchy _hierarchy, Bridge.ESObjectData _data)
			: base(null, _data)
		{
			// The root has no parent node, so it holds the hierarchy itself and supplies Bridge
			// and Hierarchy to its descendants.
			hierarchy = _hierarchy;
		}
		
		/// <summary>
		/// Gets reference to service which owns the hierarchy.
		/// </summary>
		public override Bridge.IDataServiceBridge Bridge
		{
			get
			{
				return hierarchy.Bridge;
			}
		}

		/// <summary>
		/// Gets parent hierachy of the node.
		/// </summary>
		public override IHierarchy Hierarchy
		{
			get
			{
				return hierarchy;
			}
		}

		/// <summary>
		/// Reference to parent hierarchy.
		/// </summary>
		private Hierarchy hierarchy;
	}
}
