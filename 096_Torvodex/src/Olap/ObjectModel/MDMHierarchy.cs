namespace Torvodex.Olap.ObjectModel
{
    using System.Collections.Generic;

    /// <summary>
    /// Adapter that exposes a data-provider hierarchy as an MDM hierarchy; nodes are resolved on
    /// demand from a lazily built root.
    /// </summary>
    internal class MDMHierarchy : IMDMHierarchy, INamedObject
    {
        private Dorveren.Reporting.DataProvider.IHierarchy hierarchy;

        private MDMHierarchyRootNode root;

        public MDMHierarchy(Dorveren.Reporting.DataProvider.IHierarchy _hierarchy)
        {
            this.hierarchy = _hierarchy;
        }

        #region IMDMHierarchy Members
        
        /// <summary>
        /// The unique identifier for the hierarchy.
        /// </summary>
        public string UniqueName 
        {
            get { return this.hierarchy.UniqueName; }
        }

        public string DisplayName
        {
            get { return this.hierarchy.DisplayName; }
        }

        public string Description
        {
            get { return this.hierarchy.Description; }
        }
        
        /// <summary>
        /// Returns whether or not this hierarchy has been deleted.
        /// </summary>
        public bool IsDeleted
        {
            // A null wrapped hierarchy counts as deleted; the other members would throw in that
            // state.
            get { return this.hierarchy == null; }
        }

        public IMDMHierarchyNodes Nodes
        {
            get { return this.Root.Nodes; }
        }

        /// <summary>
        /// Searches this hierarchy for a node with the matching unique name.
        /// </summary>
        /// <param name="uniqueName">The name of the node</param>
        /// <returns>The node or null on not found.</returns>
        public IMDMHierarchyNode FindNode(string uniqueName)
        {
            Dorveren.Reporting.DataProvider.IHierarchyNode bisNode = this.hierarchy.FindNode(uniqueName);
            
            // Returns null when the provider does not find the node, so no MDM node is created.
            if (bisNode == null)
            {
                return null;
            }

            return this.GetNode(bisNode);
        }

        #endregion

        #region Internal Members

        internal Dorveren.Reporting.DataProvider.IHierarchy BISHierarchy
        {
            get { return this.hierarchy; }
        }

        /// <summary>
        /// Maps a provider node to its MDM node by following the same path from the root.
        /// </summary>
        internal MDMHierarchyNode GetNode(Dorveren.Reporting.DataProvider.IHierarchyNode bisNode)
        {
            // first build a list of BIS nodes from bisNode up to the topmost parent.
            List<Dorveren.Reporting.DataProvider.IHierarchyNode> nodes = new List<Dorveren.Reporting.DataProvider.IHierarchyNode>();
            Dorveren.Reporting.DataProvider.IHierarchyNode node = bisNode;
            while(node != null)
            {            
                // Inserting at the front keeps the list ordered from the topmost ancestor down to
                // bisNode.
                nodes.Insert(0, node);
                node = node.Parent;
            }
            
            // next traverse from the root node of this MDM hierarchy down
            // to bisNode while acquiring the corresponding MDM nodes.
            MDMHierarchyNode found = Root;
            foreach (Dorveren.Reporting.DataProvider.IHierarchyNode bisn in nodes)
            {
                found = (found.Nodes as MDMHierarchyNodes).GetNode(bisn);
                // Stops at the first missing level and returns null.
                if (found == null)
                {
                    break;
                }
            }

            return found;
        }
        
        private MDMHierarchyRootNode Root
        {
            get
            {
                if (this.root == null)
                {
                    this.root = new MDMHierarchyRootNode(this);
                }
                
                return this.root;
            }
        }

        #endregion
    }        
}
