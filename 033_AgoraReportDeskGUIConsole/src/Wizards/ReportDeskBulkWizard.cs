/*
 * Builds a filtered tree of ReportDesk nodes under a chosen root, for bulk wizard selection.
 * ReportDeskBulkWizard owns the root ReportDeskSearchItem and a list of filters; Search passes
 * that same list into the root's FindChildren, which recursively rebuilds every item's children
 * from the data layer. Folders and dynamic children must pass every enabled filter, while other
 * nodes must pass all enabled AND filters and, if any OR filters are enabled, at least one of
 * them. Filters changed after Search have no effect on the tree until Search runs again.
 */
using System;
using System.Collections.Generic;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Documents;
using Agora.ReportDesk.Data;
using Agora.Needle;
using System.Reflection;
using Agora.ReportDesk.GUI.Console.Wizards.Filters;

namespace Agora.ReportDesk.GUI.Console.Wizards
{
    public class ReportDeskBulkWizard
    {
        /// <summary>
        /// Set once in the constructor; Search rebuilds its children in place, so the RootItem
        /// reference stays the same across searches.
        /// </summary>
        ReportDeskSearchItem _rootItem;
        ReportDeskConsole _console;
        /// <summary>
        /// This one list instance is handed down through the whole recursion during Search.
        /// </summary>
        List<ReportDeskFilterBase> _filters = new List<ReportDeskFilterBase>();

        public ReportDeskBulkWizard(ReportDeskNode rootNode, ReportDeskConsole console)
        {
            _console = console;
            
            // With no root node, a synthetic root is built with category 0 and node ID 0, the
            // ReportDesk title and an icon from the embedded Vision.ico resource, so the search
            // starts from the children the data layer returns for ID 0.
            if (rootNode == null)
            {
                _rootItem = new ReportDeskSearchItem(0, 0, ReportDeskCommon.ReportDeskTitle, new IconManager(this.GetType().Assembly.GetManifestResourceStream("Agora.ReportDesk.GUI.Console.Icons.Vision.ico")).FindIcon(IconManager.IconStyle.All), "Vision", null, console.User);
            }
            else
            {
                _rootItem = new ReportDeskSearchItem(rootNode, null, console.User);
            }
        }

        /// <summary>
        /// Runs synchronously over the whole subtree, querying the data layer for every item; each
        /// call replaces earlier results because FindChildren clears before filling.
        /// </summary>
        public void Search()
        {
            _rootItem.FindChildren(_console.User, _filters);
        }

        public ReportDeskSearchItem RootItem
        {
            get
            {
                return _rootItem;
            }
        }

        /// <summary>
        /// No duplicate check is made, so the same filter added twice is evaluated twice.
        /// </summary>
        public void addFilter(ReportDeskFilterBase filter)
        {
            _filters.Add(filter);
        }

        public void removeAllFilters()
        {
            _filters.Clear();
        }

        /// <summary>
        /// Removes only the first matching occurrence and does nothing if the filter is absent.
        /// </summary>
        public void removeFilter(ReportDeskFilterBase filter)
        {
            _filters.Remove(filter);
        }

        /// <summary>
        /// Index must lie in 0..FilterCount-1 or List throws ArgumentOutOfRangeException.
        /// </summary>
        public void removeFilterAt(int index)
        {
            _filters.RemoveAt(index);
        }

        public int FilterCount
        {
            get {
                return _filters.Count;
            }
        }

        public ReportDeskFilterBase getFilterAt(int index)
        {
            return _filters[index];
        }

    }

    /// <summary>
    /// One node of the search result tree, holding display data and the children built by
    /// FindChildren.
    /// </summary>
    public class ReportDeskSearchItem
    {
        int _category;
        int _nodeID;
        string _title;
        System.Drawing.Icon _icon;
        string _iconKey;
        ReportDeskSearchItem _parent;
        List<ReportDeskSearchItem> _children = new List<ReportDeskSearchItem>();



        /// <summary>
        /// Used for the synthetic root: no document lookup is done, so the icon and icon key come
        /// straight from the caller.
        /// </summary>
        public ReportDeskSearchItem(int category, int nodeID, string title, System.Drawing.Icon icon, string iconKey, ReportDeskSearchItem parent, ReportDeskUser user)
        {
            _category = category;
            _nodeID = nodeID;
            _title = title;
            _icon = icon;
            _iconKey = iconKey;
            _parent = parent;
        }

        /// <summary>
        /// Copies identity from the node, then asks the document type for its category for the icon
        /// and icon store key under the user's security context.
        /// </summary>
        public ReportDeskSearchItem(ReportDeskNode node, ReportDeskSearchItem parent, ReportDeskUser user)
        {
            _category = node.Category;
            _nodeID = node.NodeID;
            _title = node.Title;
            _parent = parent;

            ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(_category);
            _icon = doc.GetIcon(node, user);
            _iconKey = doc.GetIconStoreKey(node,user);
        }

        /// <summary>
        /// Null only for the root item, since FindChildren always passes this as the parent.
        /// </summary>
        public ReportDeskSearchItem Parent
        {
            get
            {
                return _parent;
            }
        }

        public void FindChildren(ReportDeskUser user, List<ReportDeskFilterBase> filters)
        {
            // Clearing first makes repeated searches replace rather than append.
            _children.Clear();

            // Only nodes the user may list are returned.
            List<ReportDeskNode> children = ReportDeskData.GetChildNodes(_nodeID, user, ReportDeskSecurity.SecurityModes.List);

            bool bAdd;

            for (int i = 0; i < children.Count; i++)
            {
                // First pass keeps folders only; IsAnd is ignored here, so a folder needs every
                // enabled filter to pass, and with no enabled filters every folder is kept.
                if (children[i].Category == ReportDeskFolder.CATEGORY)
                {
                    bAdd = true;

                    for (int j = 0; j < filters.Count; j++)
                    {
                        if (filters[j].IsEnabled && !filters[j].isValid(children[i], user))
                        {
                            bAdd = false;
                            break;
                        }
                    }

                    if (bAdd)
                    {
                        ReportDeskSearchItem item = new ReportDeskSearchItem(children[i], this, user);
                        // The subtree is built before adding, and a passing folder with no
                        // matching descendants is still kept, just empty.
                        item.FindChildren(user, filters);
                        _children.Add(item);
                    }
                }
            }

            // and_enabled counts enabled AND filters the node passes; or_invalid counts enabled OR
            // filters it passes.
            int and_enabled = 0;
            int or_invalid = 0;
            int and_total = 0;
            int or_total = 0;
            

            // Second pass handles non-folder nodes, so these always follow the folders in
            // _children.
            for (int i = 0; i < children.Count; i++)
            {
                if (children[i].Category != ReportDeskFolder.CATEGORY)
                {
                    // Counters are reset for each node.
                    and_enabled = 0;
                    or_invalid = 0;

                    and_total = 0;
                    or_total = 0;

                    for (int j = 0; j < filters.Count; j++)
                    {
                        if (filters[j].IsEnabled)
                        {
                            if (filters[j].IsAnd)
                            {
                                and_total++;
                                if (filters[j].isValid(children[i], user))
                                {
                                    and_enabled++;
                                }
                            }
                            else
                            {
                                or_total++;
                                if (filters[j].isValid(children[i], user))
                                {
                                    or_invalid++;
                                }
                            }
                        }
                    }

                    // Example: two enabled AND filters both passing (2 == 2) plus three OR filters
                    // with one passing (or_invalid 1) keeps the node; if no OR filter passes, it
                    // is dropped; with no OR filters enabled, only the AND filters decide.
                    if (and_total == and_enabled && (or_invalid > 0 || or_total == 0))
                    {
                        ReportDeskSearchItem item = new ReportDeskSearchItem(children[i], this, user);
                        // Non-folder nodes are also searched, so any children they have join the
                        // tree.
                        item.FindChildren(user, filters);
                        _children.Add(item);
                    }
                }
            }

            //add dynamic children if any present.
            ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(_category);

            // Uses the document for this item's own category; dynamic children are fetched only
            // when it supports and reports them, are filtered like folders, and come last.
            if (doc.SupportsDynamicItems && doc.GetHasDynamicChildren(_nodeID, user))
            {
                children = doc.GetDynamicChildren(_nodeID, user);

                for (int i = 0; i < children.Count; i++)
                {
                    bAdd = true;

                    for (int j = 0; j < filters.Count; j++)
                    {
                        if (filters[j].IsEnabled && !filters[j].isValid(children[i], user))
                        {
                            bAdd = false;
                            break;
                        }
                    }

                    if (bAdd)
                    {
                        ReportDeskSearchItem item = new ReportDeskSearchItem(children[i], this, user);
                        item.FindChildren(user, filters);
                        _children.Add(item);                        
                    }
                }
            }

        }

        /// <summary>
        /// Order is folders, then other nodes, then dynamic children, each in the order the source
        /// returned them.
        /// </summary>
        public ReportDeskSearchItem this[int index]
        {
            get
            {
                return _children[index];
            }
        }

        public int Count
        {
            get
            {
                return _children.Count;
            }
        }

        public string Title
        {
            get
            {
                return _title;
            }
        }

        public int Category
        {
            get
            {
                return _category;
            }
        }

        public int NodeID
        {
            get
            {
                return _nodeID;
            }
        }

        public string IconKey
        {
            get
            {
                return _iconKey;
            }
        }

        public System.Drawing.Icon Icon
        {
            get
            {
                return _icon;
            }
        }
    }
}
