/*
 * Holds hierarchy folders keyed by name in a LinkedDictionary. Refresh reloads nothing: it only
 * raises Refreshed and returns true.
 */
namespace Torvodex.Olap.ObjectModel
{
    using System;

    using AlnoLix.ObjectModel;
    using Torvodex.Reporting.Common;
    using Torvodex.Reporting.DatabaseInterfaces;

    internal sealed class HierarchyFolders : LinkedDictionary<string, IHierarchyFolder>, IHierarchyFolders
    {
        /// <summary>
        /// Notifies us when the collection has been refreshed.
        /// </summary>
        public bool Refresh()
        {
            if (this.Refreshed != null)
            {
                this.Refreshed(this, EventArgs.Empty);
            }
            return true;
        }

        /// <summary>
        /// Refresh raises only this declaration, which hides the base member of the same name, so
        /// handlers reached through the base type are not called.
        /// </summary>
        public new event EventHandler<EventArgs> Refreshed;

        #region IOlapObjects<IHierarchyFolder> Members

        int IOlapObjects<IHierarchyFolder>.Count
        {
            get { return base.Count; }
        }
              
        #endregion
    }
}
