/*
 * Exposes the child groups of one export service group as a lazily built, read-only collection.
 * Nothing is read from the parent's underlying group until Count, the name indexer or enumeration
 * first calls OnAccess. OnAccess wraps each child in a new ExportServiceGroup that carries the
 * parent's alias and the parent itself, and the list is then kept for the lifetime of this object.
 */
using System.Collections.Generic;
using Dorveren.Reporting.DataProvider;

namespace Torvodex.Olap.ObjectModel
{
    #region ExportServiceGroups
    internal class ExportServiceGroups : IExportServiceGroups
    {
        #region Fields
        private ExportServiceGroup parent;

        private List<IExportServiceGroup> groups;

        #endregion

        public ExportServiceGroups(ExportServiceGroup _parent)
        {
            parent = _parent;
        }

        #region OnAccess
        /// <summary>
        /// Builds the cache only once, because later calls return as soon as groups is not null.
        /// Children added to or removed from the underlying group after the first access therefore
        /// never appear here.
        /// </summary>
        private void OnAccess()
        {
            if (groups != null)
                return;
            groups = new List<IExportServiceGroup>();
            foreach (Dorveren.Reporting.DataProvider.IExportServiceGroup child in parent.BISGroup.Groups)
                groups.Add(new ExportServiceGroup(parent.Alias, parent, child));
        }
        #endregion

        #region IExportServiceGroups Members

        public int Count
        {
            get
            {
                OnAccess();
                return groups.Count;
            }
        }

        public IExportServiceGroup this[string name]
        {
            get
            {
                OnAccess();
                // Searches the whole list in order with a case-insensitive comparison, returns the
                // first match, and returns null when no group matches.
                foreach (IExportServiceGroup g in groups)
                    if (string.Compare(g.UniqueName, name, true) == 0)
                        return g;
                return null;
            }
        }

        #endregion

        #region IEnumerable<IExportServiceGroup> Members

        public IEnumerator<IExportServiceGroup> GetEnumerator()
        {
            OnAccess();
            return groups.GetEnumerator();
        }
        #endregion
        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            OnAccess();
            return groups.GetEnumerator();
        }

        #endregion
    }
    #endregion
}
