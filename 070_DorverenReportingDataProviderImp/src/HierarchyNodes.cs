/*
 * Holds the child nodes of one hierarchy node, keyed by unique name, and loads them lazily. Every
 * public member first calls OnAccess, which on first use asks the parent's bridge for the child
 * data, turns each item into a node through the owning hierarchy and caches the result in a
 * dictionary. Later calls reuse that dictionary without calling the bridge again.
 */
using Dorveren.Reporting.DataProvider.Bridge;
using System.Collections;
using System.Collections.Generic;
namespace Dorveren.Reporting.DataProvider.Implementation
{
    /// <summary>
    /// Implementation implementing IHierarchyNodes interface
    /// </summary>
    class HierarchyNodes : IHierarchyNodes
    {
        /// <summary>
        /// Node whose children are listed; it supplies the Hierarchy, Bridge and Data used for
        /// loading.
        /// </summary>
        HierarchyNode parent;
        /// <summary>
        /// Null until the first access; after that it is set, even when the bridge returns no
        /// children.
        /// </summary>
        Dictionary<string, IHierarchyNode> nodes;

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="_parent"></param>
        public HierarchyNodes(HierarchyNode _parent)
        {
            this.parent = _parent;
        }
        #region IHierarchyNodes Members
        /// <summary>
        /// Returns the count
        /// </summary>
        public int Count
        {
            get
            {
                // Reading Count can trigger the bridge call.
                this.OnAccess();
                return this.nodes.Count;
            }
        }

        /// <summary>
        /// Indexer
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        public IHierarchyNode this[string name]
        {
            get
            {
                // Returns early without loading, which also keeps a null key away from the
                // dictionary.
                if (string.IsNullOrEmpty(name))
                    return null;

                this.OnAccess();
                IHierarchyNode node = null;
                // An unknown name leaves node null, so the indexer returns null instead of
                // throwing.
                this.nodes.TryGetValue(name, out node);
                return node;
            }
        }

        /// <summary>
        /// Check if the uniquename exists
        /// </summary>
        /// <param name="uniqueName"></param>
        /// <returns></returns>
        public bool Contains(string uniqueName)
        {
            this.OnAccess();
            return this.nodes.ContainsKey(uniqueName);
        }
        #endregion

        #region IEnumerable<IHierarchyNode> Members
        /// <summary>
        /// Returns the enumerator
        /// </summary>
        /// <returns></returns>
        public IEnumerator<IHierarchyNode> GetEnumerator()
        {
            this.OnAccess();
            // Order follows the dictionary, not necessarily the bridge's order.
            return this.nodes.Values.GetEnumerator();
        }
        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            this.OnAccess();
            return this.nodes.Values.GetEnumerator();
        }
        #endregion
        /// <summary>
        /// internal function to get the nodes
        /// </summary>
        private void OnAccess()
        {
            if (this.nodes != null)
                return;

            // Assigned before the bridge call, so a null result still counts as loaded.
            this.nodes = new Dictionary<string, IHierarchyNode>();
            Hierarchy hierarchy = this.parent.Hierarchy as Hierarchy;
            ESObjectDataCollection children = this.parent.Bridge.GetHierarchyNodes(hierarchy.DimensionData, hierarchy.Data, this.parent.Data);

            if (children == null)
                return;

            foreach (ESObjectData o in children)
            {
                // The node comes from the hierarchy rather than being constructed here.
                var node = hierarchy.GetOrCreateNode(this.parent, o);
                // Two children with the same uniqueName make Add throw ArgumentException.
                this.nodes.Add(o.uniqueName, node);
            }
        }
    }
}
