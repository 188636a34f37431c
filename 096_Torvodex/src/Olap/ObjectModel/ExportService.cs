/*
 * Wraps data-provider export services, hierarchy nodes and named sets in the OLAP object model,
 * and defines the exceptions for list and collection errors. ExportService forwards names to the
 * wrapped provider service and builds its columns, parameters and sub-lists on first access.
 * Refresh drops those caches, refreshes the provider service and raises Refreshed, or marks the
 * wrapper deleted when the provider reports the object gone. ExportServiceUniquePath joins an
 * alias name and a service name into one dash-separated string and splits it back.
 * MDMHierarchyNodes builds its node wrappers from the parent's provider elements on first use, and
 * the two set collections give a shared base collection its source of named sets and its wrapper
 * factory.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml.Serialization;

using Dorveren.Reporting.DataProvider;
using Dorveren.Reporting.DataProviderInterfaces;
using AlnoLix.ObjectModel;
using Torvodex.Olap.ObjectModel.Tools;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.CommonObjectModel;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.DatabaseObjectModel;
using Torvodex.Reporting.DatabaseObjectModel.Olap;
using Torvodex.Reporting.OlapObjectModel;
using Torvodex.Reporting.OlapObjectModel.Trees;
using Torvodex.Reporting.OlapObjectManagement;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>
    /// The exception thrown when the list is still in use and cannot be deleted.
    /// </summary>
    public class ListStillUsedException : ApplicationException
    {
        /// <summary>
        /// Kept so a caller can tell which list blocked the deletion; it is exposed through List.
        /// </summary>
        private IList list;

        /// <summary>
        /// The base message is empty because Message is overridden with fixed text; the inner
        /// exception carries the underlying failure.
        /// </summary>
        internal ListStillUsedException(IList _list, Exception inner) : base("", inner)
        {
            list = _list;
        }

        public override string Message
        {
            get
            {
                return "List is still used in a report or Point Of View.";
            }
        }

        /// <summary>
        /// Retrieve the list that still used.
        /// </summary>
        public IList List
        {
            get
            {
                return list;
            }
        }
    }

    /// <summary>
    /// The exception thrown when the list's parent is invalid (not existed).
    /// </summary>
    public class InvalidListParentException : ApplicationException
    {
        /// <summary>
        /// Selects which kind of missing parent the message names.
        /// </summary>
        public enum ParentType
        {
            Alias, Cube, Dimension, Hierarchy, ExportService
        }

        private IList list;
        private ParentType type;
        /// <summary>
        /// Name of the missing alias, cube, dimension or hierarchy, placed first in the message.
        /// </summary>
        private string name;

        internal InvalidListParentException(IList _list, ParentType _type, string _name)
        {
            list = _list;
            type = _type;
            name = _name;
        }

        public override string Message
        {
            get
            {
                // The text depends on the parent kind: for Cube with name 'Sales' and a list named
                // 'L1' it reads "Cube 'Sales' used in list 'L1' does not exist."
                switch (type)
                {
                    case ParentType.Alias:
                        return string.Format("Alias '{0}' used in list '{1}' does not exist.", name, list.UniqueName);
                    case ParentType.Cube:
                        return string.Format("Cube '{0}' used in list '{1}' does not exist.", name, list.UniqueName);
                    case ParentType.Dimension:
                        return string.Format("Dimension '{0}' used in list '{1}' does not exist.", name, list.UniqueName);
                    case ParentType.Hierarchy:
                        return string.Format("Hierarchy '{0}' used in list '{1}' does not exist.", name, list.UniqueName);
                    // ExportService has no case of its own, so it falls through to an empty
                    // message.
                    default:
                        return "";
                }
            }
        }
    }

    /// <summary>
    /// The exception thrown when trying to Add into ReadOnly list collection.
    /// </summary>
    public class ReadOnlyListCollection : ApplicationException
    {
        internal ReadOnlyListCollection()
        {
        }

        public override string Message
        {
            get
            {
                return "This list collection is read-only. No list can be added through this collection.";
            }
        }
    }

    /// <summary>
    /// The exception thrown when trying to Add into ReadOnly calculation collection.
    /// </summary>
    public class ReadOnlyCalculationCollection : ApplicationException
    {
        internal ReadOnlyCalculationCollection()
        {
        }

        public override string Message
        {
            get
            {
                return "This calculation collection is read-only. No calculation can be added through this collection.";
            }
        }
    }

    /// <summary>
    /// Adapter that exposes a provider export service through the object-model IExportService,
    /// holding the owning group and the lazy caches that Refresh clears.
    /// </summary>
    internal class ExportService :
        IExportService
    {
        private ExportServiceGroup parent;
        /// <summary>
        /// Source of all names and of validity; set to null once Refresh finds the object deleted,
        /// which is what IsDeleted reports.
        /// </summary>
        private Dorveren.Reporting.DataProvider.IExportService service;
        private ExportServiceParameters parameters;
        private OutputColumns columns;
        private SubLists lists;

        /// <summary>
        /// Backing delegate for Refreshed, combined and removed by hand in the event accessors.
        /// </summary>
        EventHandler<EventArgs> refreshed;

        public ExportService(ExportServiceGroup _parent, Dorveren.Reporting.DataProvider.IExportService _service)
        {
            parent = _parent;
            service = _service;
        }

        #region Properties and Interfaces

        public string UniqueName
        {
            get
            {
                return service.UniqueName;
            }
        }

        public string DisplayName
        {
            get
            {
                return service.DisplayName;
            }
        }

        public string Description
        {
            get
            {
                return service.Description;
            }
        }

        public bool IsDeleted
        {
            get
            {
                return service == null;
            }
        }

        /// <summary>
        /// True only when the service exists, has provider columns and parameters, and yields at
        /// least one output column; the tests stop at the first false one, so a deleted service is
        /// not dereferenced here.
        /// </summary>
        public bool IsValid
        {
            get
            {
                return service != null &&          // Deleted
                       service.Columns != null &&
                       Columns.Count > 0 &&          // No column to output
                       service.Parameters != null;
            }
        }

        public IExportServiceGroup Parent
        {
            get
            {
                return parent;
            }
        }

        public IOutputColumns Columns
        {
            get
            {
                // Built on first read and reused until Refresh resets the field to null, so the
                // next read gets a wrapper over the refreshed provider data.
                if (columns == null)
                {
                    columns = new OutputColumns(this);
                }
                return columns;
            }
        }

        public IExportServiceParameters Parameters
        {
            get
            {
                if (parameters == null)
                {
                    parameters = new ExportServiceParameters(this);
                }
                return parameters;
            }
        }

        public ILists Lists
        {
            get
            {
                if (lists == null)
                {
                    lists = new SubLists(this);
                }
                return lists;
            }
        }

        public bool Refresh()
        {
            // Caches are cleared before the provider call, so later reads rebuild them whether the
            // refresh succeeds or the service turns out to be deleted.
            parameters = null;
            columns = null;
            lists = null;

            try
            {
                service.Refresh();
            }
            catch (ObjectDeletedException)
            {
                // The deleted provider object is dropped so IsDeleted becomes true; no Refreshed
                // event is raised, and false tells the caller the service is gone.
                service = null;

                return false;
            }

            // Handlers run only after a successful provider refresh.
            if (refreshed != null)
            {
                refreshed(this, EventArgs.Empty);
            }

            return true;
        }

        public event EventHandler<EventArgs> Refreshed
        {
            add
            {
                // Delegate.Combine and Delegate.Remove return new delegates, so the field is
                // reassigned each time; removing a handler that was never added leaves it
                // unchanged.
                refreshed = (EventHandler<EventArgs>) Delegate.Combine(refreshed, value);
            }
            remove
            {
                refreshed = (EventHandler<EventArgs>) Delegate.Remove(refreshed, value);
            }
        }

        public Dorveren.Reporting.DataProvider.IExportService BISService
        {
            get
            {
                return service;
            }
        }

        #endregion

        #region Uniquename-related

        public ExportServiceUniquePath UniquePath
        {
            get
            {
                // A new path is built on each read from the group's alias and this service's
                // unique name.
                return new ExportServiceUniquePath(parent.Alias, this);
            }
        }

        #endregion
    }

    /// <summary>
    /// Identifies an export service by alias and service unique names, written as "alias-service".
    /// </summary>
    internal struct ExportServiceUniquePath
    {
        public string AliasUniqueName;
        public string ExportServiceUniqueName;

        public ExportServiceUniquePath(IDatabaseAlias alias, IExportService service)
        {
            AliasUniqueName = alias.UniqueName;
            ExportServiceUniqueName = service.UniqueName;
        }

        public ExportServiceUniquePath(string alias, string service)
        {
            AliasUniqueName = alias;
            ExportServiceUniqueName = service;
        }

        public ExportServiceUniquePath(string path)
        {
            // Null is treated as empty so Split always has a string; an empty path gives empty
            // strings for both names.
            if (string.IsNullOrEmpty(path))
            {
                path = "";
            }

            // Splits on every dash: "Main-Orders" gives alias "Main" and service "Orders", "A-B-C"
            // keeps only "A" and "B", and a string with no dash gives an empty service name.
            string[] arrayPaths = path.Split('-');

            AliasUniqueName = arrayPaths.Length > 0 ? arrayPaths[0] : "";
            ExportServiceUniqueName = arrayPaths.Length > 1 ? arrayPaths[1] : "";
        }

        public override string ToString()
        {
            // Round-trips through the string constructor only when neither name contains a dash.
            return string.Format("{0}-{1}", AliasUniqueName, ExportServiceUniqueName);
        }
    }

    /// <summary>
    /// Lazily loaded collection of node wrappers; each member calls OnAccess first so the list
    /// exists before it is read.
    /// </summary>
    internal class MDMHierarchyNodes :
        IMDMHierarchyNodes
    {
        private MDMHierarchyNode parent;
        private List<IMDMHierarchyNode> nodes;

        public MDMHierarchyNodes(MDMHierarchyNode _parent)
        {
            parent = _parent;
        }

        public int Count
        {
            get
            {
                OnAccess();
                return nodes.Count;
            }
        }

        public IMDMHierarchyNode this[string uniqueName]
        {
            get
            {
                OnAccess();
                foreach (MDMHierarchyNode node in nodes)
                {
                    // Case-insensitive match on unique name; the first match wins, and null is
                    // returned when none matches.
                    if (string.Compare(uniqueName, node.UniqueName, true) == 0)
                    {
                        return node;
                    }
                }
                return null;
            }
        }
        
        public IEnumerator<IMDMHierarchyNode> GetEnumerator()
        {
            OnAccess();
            return nodes.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            OnAccess();
            return nodes.GetEnumerator();
        }

        /// <summary>
        /// Maps a provider node back to its wrapper by reference equality, returning null when it
        /// is not among the loaded nodes.
        /// </summary>
        internal MDMHierarchyNode GetNode(Dorveren.Reporting.DataProvider.IHierarchyNode bisNode)
        {
            OnAccess();
            foreach (MDMHierarchyNode node in nodes)
            {
                if (node.BISNode == bisNode)
                {
                    return node;
                }
            }
            return null;
        }

        /// <summary>
        /// Loads once: after nodes is set it returns at once, so wrappers keep their identity
        /// across calls and this instance does not pick up later provider changes.
        /// </summary>
        private void OnAccess()
        {
            if (nodes != null)
            {
                return;
            }

            // Each provider element becomes one wrapper that shares this collection's parent node,
            // in enumeration order.
            nodes = new List<IMDMHierarchyNode>();
            IEnumerable<Dorveren.Reporting.DataProvider.IHierarchyNode> bisNodes = parent.BISElements;
            foreach (Dorveren.Reporting.DataProvider.IHierarchyNode node in bisNodes)
            {
                nodes.Add(new MDMHierarchyNode(parent, node));
            }
        }

    }

    /// <summary>
    /// Named sets of a dimension, read from its database object; the base class pairs each inner
    /// set with a Set wrapper.
    /// </summary>
    internal sealed class DimensionSets : OlapObjects<Dimension, ISet, INamedSet>, ISets
    {
        public DimensionSets(Dimension dimension) : base(dimension)
        {
        }

        protected override IEnumerable<INamedSet> GetInnerCollection()
        {
            return parent.DbObject.NamedSets;
        }

        protected override ISet GetWrapper(Dimension parent, INamedSet inner)
        {
            return new Set(parent, inner);
        }

        /// <summary>
        /// Explicit implementation routes the ISets count to the base collection's count.
        /// </summary>
        int IOlapObjects<ISet>.Count
        {
            get
            {
                return base.Count;
            }
        }
    }

    /// <summary>
    /// Same as DimensionSets, but the named sets are read from a hierarchy's database object.
    /// </summary>
    internal sealed class HierarchySets : OlapObjects<Hierarchy, ISet, INamedSet>, ISets
    {
        public HierarchySets(Hierarchy hierarchy) : base(hierarchy)
        {
        }

        protected override IEnumerable<INamedSet> GetInnerCollection()
        {
            return parent.DbObject.NamedSets;
        }

        protected override ISet GetWrapper(Hierarchy parent, INamedSet inner)
        {
            return new Set(parent, inner);
        }

        int IOlapObjects<ISet>.Count
        {
            get
            {
                return base.Count;
            }
        }
    }
}
