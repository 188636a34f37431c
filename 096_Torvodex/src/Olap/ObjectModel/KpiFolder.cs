/*
 * Models a tree of KPI display folders in which each folder's unique name is its full path. A
 * child registers itself in its parent's folder map as it is constructed, so the tree is built by
 * creating folders from the root down. Only RootKpiFolder holds the cube, and every other folder
 * reaches it through its chain of parents. A folder's KPIs are loaded on first access and dropped
 * on Refresh.
 */
using System;
using DatabaseOlapObjectModel = Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.Olap.ObjectModel
{
    internal class KpiFolder :
        IKpiFolder,
        IOlapObject
    {
        private KpiFolder parent;
        private KpiFolders folders;
        private FolderKpis kpis;
        private string path;
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="_parent">The parent folder.</param>
        /// <param name="_path">The KPI's path in folder.</param>
        public KpiFolder(KpiFolder _parent, string _path)
        {
            parent = _parent;
            path = _path;
            folders = new KpiFolders();
            // This registration must stay in the constructor; without it, neither the parent's
            // Folders collection nor Find would see this folder.
            if (parent != null)
                parent.folders.Put(path, this);
        }

        #region IKpiFolder Members
        public string UniqueName
        {
            get { return path; }
        }

        public string DisplayName
        {
            get
            {
                // The path must start with the parent's path and be at least as long, or Substring
                // throws. Example: with the parent path \Sales and the path \Sales\Margin,
                // Substring(6) gives \Margin, and TrimStart then gives Margin.
                if (parent != null)
                    return path.Substring(parent.UniqueName.Length).TrimStart('\\');
                return path;
            }
        }

        public string Description
        {
            get { return null; }
        }
        public IKpiFolder Parent
        {
            get { return parent; }
        }

        public IKpiFolders Folders
        {
            get { return folders; }
        }
        #endregion

        #region IKpiFolder Members
        public IKpis Kpis
        {
            get
            {
                if (kpis == null)
                    kpis = new FolderKpis(this);
                return kpis;
            }
        }
        #endregion

        #region IRefreshable Members
        private EventHandler<EventArgs> refreshed;
        public bool Refresh()
        {
            // Drops the cached KPI list so that the next access to Kpis builds a new FolderKpis;
            // child folders are not refreshed.
            kpis = null;
            if (refreshed != null)
                refreshed(this, EventArgs.Empty);
            return true;
        }

        public event EventHandler<EventArgs> Refreshed
        {
            add { refreshed += value; }
            remove { refreshed -= value; }
        }
        #endregion

        #region internal
        internal virtual Cube Cube
        {
            // Recurses up through the parents until it reaches RootKpiFolder, which overrides this
            // property, so a non-root folder created with a null parent fails here.
            get { return parent.Cube; }
        }
        /// <summary>
        /// Searches only the descendants, not this folder itself, depth-first with case-insensitive
        /// names, and returns the first match or null.
        /// </summary>
        internal KpiFolder Find(string uniqueName)
        {
            KpiFolder rslt = null;
            foreach (KpiFolder f in folders)
            {
                if (string.Compare(f.UniqueName, uniqueName, true) == 0)
                    rslt = f;
                else
                    rslt = f.Find(uniqueName);
                if (rslt != null)
                    break;
            }
            return rslt;
        }
        #endregion
    }
    /// <summary>
    /// Root of the tree, with the path \ and no parent, storing the cube that every folder in the
    /// tree resolves to.
    /// </summary>
    internal sealed class RootKpiFolder : KpiFolder
    {
        // constructor
        public RootKpiFolder(Cube _cube)
            : base(null, "\\")
        {
            cube = _cube;
        }
        Cube cube;
        internal override Cube Cube
        {
            get { return cube; }
        }
    }
}
