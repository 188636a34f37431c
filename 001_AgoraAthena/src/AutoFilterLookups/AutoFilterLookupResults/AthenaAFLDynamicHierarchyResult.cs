/*
 * Result for a dynamic hierarchy lookup, holding the top-level items the factory copies in and a
 * flag set when the selected path ended with %.
 */
using System;
using System.Collections.Generic;
using Agora.Engine;

namespace Agora.Athena.AutoFilterLookups.AutoFilterLookupResults
{
    public class AthenaAFLDynamicHierarchyResult : AthenaAFLResult
    {
        private List<AthenaAFLDynamicHierarchyItem> _rootItems;
        private bool _includeDescendants;

        public AthenaAFLDynamicHierarchyResult()  : base(csDtoLookup.LS_LOOKUP_CATEGORY.IS_DYNAMIC_HIERARCHY) 
        { 
            _rootItems = new List<AthenaAFLDynamicHierarchyItem>();
        }

        public List<AthenaAFLDynamicHierarchyItem> RootItems { get { return (_rootItems); } }

        /// <summary>
        /// Matches a root item by the last backslash-separated segment of its FilterCode and throws
        /// when none matches.
        /// </summary>
        public AthenaAFLDynamicHierarchyItem Find(string filterCode)
        {
            for (int i = 0; i < _rootItems.Count;i++)
            {
                if (_rootItems[i].FilterCode.EndsWith("\\" + filterCode))
                {
                    return (_rootItems[i]);
                }
            }

            throw new Exception("Item Not Found");
        }

        public bool IncludeDescendants { get { return (_includeDescendants); } set { _includeDescendants = value; } }
    }
}
