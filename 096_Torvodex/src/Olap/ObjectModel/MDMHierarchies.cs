/*
 * Wraps the hierarchies of a dimension's underlying provider dimension as MDMHierarchy objects
 * keyed by unique name. The first call to Count, the indexer, enumeration or GetHierarchy builds
 * the dictionary, and it is never rebuilt afterwards. GetHierarchy maps a provider hierarchy back
 * to its wrapper.
 */
using System.Collections.Generic;
using Dorveren.Reporting.DataProvider;

namespace Torvodex.Olap.ObjectModel
{
    internal class MDMHierarchies: IMDMHierarchies
    {
        MDMDimension parent;
        Dictionary<string, IMDMHierarchy> hierarchies;

        public MDMHierarchies(MDMDimension dimension)
        {
            parent = dimension;
        }

        #region OnAccess
        private void OnAccess()
        {
            if (hierarchies != null)
                return;
            hierarchies = new Dictionary<string, IMDMHierarchy>();
            // Dictionary.Add throws ArgumentException if two hierarchies share a unique name, and
            // a null name also throws. Because the dictionary uses the default comparer, lookups
            // are case-sensitive.
            foreach (Dorveren.Reporting.DataProvider.IHierarchy bisHierarchy in parent.BISDimension.Hierarchies)
                hierarchies.Add(bisHierarchy.UniqueName, new MDMHierarchy(bisHierarchy));
        }
        #endregion

        #region IMDMHierarchies Members

        public int Count
        {
            get
            {
                OnAccess();
                return hierarchies.Count;
            }
        }

        public IMDMHierarchy this[string uniqueName]
        {
            get 
            {
                OnAccess();
                IMDMHierarchy h;
                // Returns null instead of throwing when the name is unknown; a null name still
                // makes TryGetValue throw.
                if (hierarchies.TryGetValue(uniqueName, out h))
                    return h;
                return null;
            }
        }
        #endregion
        #region IEnumerable<IMDMHierarchy> Members

        public IEnumerator<IMDMHierarchy> GetEnumerator()
        {
            OnAccess();
            return hierarchies.Values.GetEnumerator();
        }

        #endregion
        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            OnAccess();
            return hierarchies.Values.GetEnumerator();
        }

        #endregion

        /// <summary>
        /// Compares by object reference, not by name, so it finds only the exact provider instance
        /// that the parent dimension handed out, and returns null otherwise.
        /// </summary>
        internal MDMHierarchy GetHierarchy(Dorveren.Reporting.DataProvider.IHierarchy bisHierarchy)
        {
            OnAccess();
            foreach (MDMHierarchy h in hierarchies.Values)
            {
                if (h.BISHierarchy == bisHierarchy)
                    return h;
            }
            return null;
        }
    }
}
