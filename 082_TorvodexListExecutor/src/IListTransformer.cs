/*
 * Declares how lists become MDX sets and member lists, and supplies one working implementation of
 * each. ListExecutorFactory hands out the same truncating executor whatever source is named. That
 * executor reads the factory's limit fields on every call, so SetMaximumListElements also affects
 * executors created before it. ServerListTransformer turns one ServerListModel per Transform call
 * into a quoted SET definition and a numbered set name, which the caller places in the WITH clause
 * of its query.
 */
using System.Collections;
using System.Collections.Generic;
using Torvodex.List.Executor.ListObjectModel;
using Torvodex.List.Executor.ListToMdx;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.List.Executor
{
    /// <summary>
    /// Turns server lists into MDX named sets: after Transform, Set names the list's set and
    /// ListNamedSets holds the WITH definitions it needs.
    /// </summary>
    public interface IListTransformer
    {
        bool DynamicMode { get; set; }
        string Set { get; }
        string LastDynamicSet { get; }
        IList ListNamedSets { get; }
        string CubeName { get; }
        string DimensionProperties { get; }
        FilterFunctionSupport IsNewFilterFunctionSupported();
        void Transform(ServerListModel list, CalculationParameters parameters, DatabaseDescriptor descriptor);
    }

    /// <summary>Reads the members a list names, up to the factory's limit.</summary>
    public interface IListExecutor
    {
        IList<string> GetMembers(IEnumerable<string> uniqueNames);
    }

    /// <summary>What a host tells the list executors (nothing yet).</summary>
    public interface IListExecutorCallback
    {
    }

    /// <summary>Creates the list executors and transformers of the object model.</summary>
    public class ListExecutorFactory
    {
        private readonly IObjectModelRoot root;
        private readonly object callback;
        private int maximumListElements;
        private bool limitEnabled;

        /// <summary>Sets how many members a list yields at the most (when enabled).</summary>
        public void SetMaximumListElements(int count, bool enabled)
        {
            maximumListElements = count;
            limitEnabled = enabled;
        }

        /// <summary>
        /// Every Get…ListExecutor method ignores its argument and returns a new LimitedListExecutor
        /// bound to this factory.
        /// </summary>
        public IListExecutor GetServerListExecutor(IOlapDatabase database) { return new LimitedListExecutor(this); }
        public IListExecutor GetOlapMetaDataListExecutor(Torvodex.Reporting.DatabaseObjectModel.IOlapMetaDataMember root) { return new LimitedListExecutor(this); }
        public IListExecutor GetCustomListExecutor(Torvodex.Reporting.DatabaseObjectModel.Custom.ICustomHierarchy hierarchy) { return new LimitedListExecutor(this); }
        public IListExecutor GetClientListExecutor() { return new LimitedListExecutor(this); }
        public IListExecutor GetRelationalListExecutor() { return new LimitedListExecutor(this); }
        public IListExecutor GetDataLinkListExecutor(Torvodex.Reporting.DatabaseObjectModel.DataLink.IDataLinkDatabase database) { return new LimitedListExecutor(this); }
        public IListExecutor GetBISListExecutor(Torvodex.Reporting.DatabaseObjectModel.BIS.IBISDatabase database) { return new LimitedListExecutor(this); }

        private sealed class LimitedListExecutor : IListExecutor
        {
            private readonly ListExecutorFactory factory;
            public LimitedListExecutor(ListExecutorFactory factory) { this.factory = factory; }
            public IList<string> GetMembers(IEnumerable<string> uniqueNames)
            {
                // Copies the names into a new list, so the returned list can be shortened without
                // touching the caller's sequence.
                var members = new List<string>(uniqueNames);
                // With the limit enabled at 2 and five names, RemoveRange(2, 3) keeps the first
                // two in their given order. With the limit disabled, every name is returned.
                if (factory.limitEnabled && members.Count > factory.maximumListElements)
                    members.RemoveRange(factory.maximumListElements, members.Count - factory.maximumListElements);
                return members;
            }
        }

        public ListExecutorFactory(IObjectModelRoot root, object callback)
        {
            this.root = root;
            this.callback = callback;
        }

        /// <summary>
        /// Each call gives a new transformer, whose set numbering starts again at [__List1].
        /// </summary>
        public IListTransformer GetServerListTransformer(IOlapDatabase database)
        {
            return new ServerListTransformer(database);
        }
    }
}

namespace Torvodex.List.Executor.ListToMdx
{
    /// <summary>Values a list is evaluated with (the cube it is read from).</summary>
    public class CalculationParameters
    {
        public string CubeName { get; set; }
    }

    /// <summary>
    /// Named sets of server lists: "SET [__ListN] AS '{members}'" with the chosen members, or all
    /// members of the hierarchy when none are chosen. In dynamic mode the set expression itself is
    /// handed out as LastDynamicSet, to be evaluated inside the query.
    /// </summary>
    internal class ServerListTransformer : IListTransformer
    {
        private readonly IOlapDatabase database;
        private readonly List<string> namedSets = new List<string>();
        /// <summary>
        /// Numbers the sets this transformer names; it only grows, so each Transform gives a new
        /// name.
        /// </summary>
        private int counter;

        public ServerListTransformer(IOlapDatabase database)
        {
            this.database = database;
        }

        public bool DynamicMode { get; set; }
        public string Set { get; private set; }
        public string LastDynamicSet { get; private set; }
        public IList ListNamedSets { get { return namedSets; } }
        public string CubeName { get; private set; }
        public string DimensionProperties { get; private set; }

        /// <summary>
        /// Reads the descriptor of the database given at construction, not the one passed to
        /// Transform. Any provider other than Alea, and any Alea version not listed, gets None.
        /// </summary>
        public FilterFunctionSupport IsNewFilterFunctionSupported()
        {
            DatabaseDescriptor descriptor = database.Descriptor;
            if (descriptor.Provider != ProviderType.Alea) return FilterFunctionSupport.None;
            switch (descriptor.Version)
            {
                case ServerVersion.Alea1031: return FilterFunctionSupport.Filter0;
                case ServerVersion.Alea103: return FilterFunctionSupport.FilterX;
                case ServerVersion.Alea10: return FilterFunctionSupport.Filter1;
                default: return FilterFunctionSupport.None;
            }
        }

        public void Transform(ServerListModel list, CalculationParameters parameters, DatabaseDescriptor descriptor)
        {
            // Only the latest list's definition is kept. ListNamedSets is this same list object,
            // so a reference taken earlier now shows the new content.
            namedSets.Clear();
            CubeName = parameters == null ? null : parameters.CubeName;
            DimensionProperties = "";

            string hierarchy = list.HierarchyUName;
            // Chosen members are used only when SimpleSet and its StructureSelection both exist
            // and the member list is not empty; otherwise the whole hierarchy is taken.
            List<string> members = list.SimpleSet != null && list.SimpleSet.StructureSelection != null
                ? list.SimpleSet.StructureSelection.Members : null;
            // Members [A].[x] and [A].[y] give "{[A].[x], [A].[y]}"; with none chosen, a hierarchy
            // [A] gives "{[A].Members}".
            string expression = members != null && members.Count > 0
                ? "{" + string.Join(", ", members) + "}"
                : "{" + hierarchy + ".Members}";

            Sorting sorting = list.SimpleSet == null ? null : list.SimpleSet.Sorting;
            if (sorting != null && sorting.ContainsValueSort())
            {
                // A value sort wraps the set in Order with the BDESC or BASC flag. With measure
                // [Measures].[Sales] sorted descending, "{[A].Members}" becomes
                // "Order({[A].Members}, [Measures].[Sales], BDESC)".
                expression = "Order(" + expression + ", " + sorting.Measure + (sorting.Descending ? ", BDESC)" : ", BASC)");
            }

            // The pre-increment makes the first set [__List1], the second [__List2], and so on.
            Set = "[__List" + (++counter) + "]";
            // LastDynamicSet holds the expression unescaped, for use directly in the query rather
            // than inside the quoted definition.
            LastDynamicSet = expression;
            // The expression sits between single quotes, so each quote in it is doubled: a member
            // [A].[O'Neil] is written [A].[O''Neil].
            namedSets.Add(" SET " + Set + " AS '" + expression.Replace("'", "''") + "' ");
        }
    }
}
