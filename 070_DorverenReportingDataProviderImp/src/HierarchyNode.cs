namespace Dorveren.Reporting.DataProvider.Implementation
{
	/// <summary>
	/// Represents specific node of a hierarchy.
	/// </summary>
	/// <remarks>An instance of node must be creted via MetadataService or its traversing functions.</remarks>
	internal class HierarchyNode : ExportServiceObject<MetadataService, HierarchyNode, Bridge.ESObjectData>, IHierarchyNode
	{
		/// <summary>
		/// Creates new instance of a node.
		/// </summary>
		/// <param name="_parent">Parent node in the hierarchy.</param>
		/// <param name="_data">Data of the node.</param>
		public HierarchyNode(HierarchyNode _parent, Bridge.ESObjectData _data)
			: base(_parent, _data)
		{
		}

		/// <summary>
		/// Gets parent hierachy of the node.
		/// </summary>
		public virtual IHierarchy Hierarchy
		{
			get
			{
				// Walks up through the parents until RootHierarchyNode, which overrides this,
				// answers; a detached node would fail on a null parent.
				return parent.Hierarchy;
			}
		}

		/// <summary>
		/// Gets immediate parent of the node.
		/// </summary>
		public IHierarchyNode Parent
		{
			get
			{
				// The virtual root is hidden: nodes directly below it report no parent.
				if (parent == null || parent.parent == null)
				{
					return null;
				}
				return parent;
			}
		}

		/// <summary>
		/// Gets set of immediate children nodes of the node.
		/// </summary>
		public IHierarchyNodes Nodes
		{
			get
			{
				// Children are created on first access and kept for later calls.
				if (nodes == null)
				{
					nodes = new HierarchyNodes(this);
				}
				return nodes;
			}
		}

		/// <summary>
		/// Stores collection of immediate children nodes of the node.
		/// </summary>
		protected HierarchyNodes nodes;
	}
}
