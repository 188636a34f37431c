/*
 * Collects the hierarchies of a dimension that belong to one display folder, keyed by unique name
 * without regard to case. The constructor fills the collection at once. Refresh clears it, refills
 * it from the folder's dimension, raises Refreshed and always returns true.
 */
using System;
using Torvodex.Reporting.Common;

namespace Torvodex.Olap.ObjectModel
{
    internal sealed class FolderHierarchies :
        LinkedDictionary<string, IHierarchy>,
        IHierarchies
    {
        private HierarchyFolder folder;

        /// <summary>
        /// Walks the collection in enumeration order; a negative index or one past the end yields
        /// null rather than throwing.
        /// </summary>
        public IHierarchy this[int index]
        {
            get { return System.Linq.Enumerable.ElementAtOrDefault(this, index); }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="_folder">The folder.</param>
        public FolderHierarchies(HierarchyFolder _folder)
            : base(StringComparer.InvariantCultureIgnoreCase)
        {
            folder = _folder;
            Fill();
        }

        #region Refresh
        private EventHandler<EventArgs> refreshed = null;
        public event EventHandler<EventArgs> Refreshed
        {
            add { refreshed += value; }
            remove { refreshed -= value; }
        }
        public bool Refresh()
        {
            Clear();
            Fill();
            if (refreshed != null)
                refreshed(this, EventArgs.Empty);
            return true;
        }
        #endregion

        #region Fill
        private void Fill()
        {
            // A hierarchy belongs to the folder when its display folder name equals the folder's
            // unique name, ignoring case. Only exact matches count, so a hierarchy whose display
            // folder is a subfolder path is not included.
            foreach (Hierarchy hierarchy in folder.Dimension.Hierarchies)
                if (string.Compare(folder.UniqueName, hierarchy.DisplayFolderName, true) == 0)
                    Put(hierarchy.UniqueName, hierarchy);
        }
        #endregion
        #region IOlapObjects<IHierarchy> Members

        int IOlapObjects<IHierarchy>.Count
        {
            get { return base.Count; }
        }

        #endregion
    }
}
