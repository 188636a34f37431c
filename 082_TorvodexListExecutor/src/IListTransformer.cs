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

    /// <summary>Creates the list executors and transformers of the object model.</summary>
    public class ListExecutorFactory
    {
        private readonly IObjectModelRoot root;
        private readonly object callback;

        public ListExecutorFactory(IObjectModelRoot root, object callback)
        {
            this.root = root;
            this.callback = callback;
        }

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
            namedSets.Clear();
            CubeName = parameters == null ? null : parameters.CubeName;
            DimensionProperties = "";

            string hierarchy = list.HierarchyUName;
            List<string> members = list.SimpleSet != null && list.SimpleSet.StructureSelection != null
                ? list.SimpleSet.StructureSelection.Members : null;
            string expression = members != null && members.Count > 0
                ? "{" + string.Join(", ", members) + "}"
                : "{" + hierarchy + ".Members}";

            Sorting sorting = list.SimpleSet == null ? null : list.SimpleSet.Sorting;
            if (sorting != null && sorting.ContainsValueSort())
            {
                expression = "Order(" + expression + ", " + sorting.Measure + (sorting.Descending ? ", BDESC)" : ", BASC)");
            }

            Set = "[__List" + (++counter) + "]";
            LastDynamicSet = expression;
            namedSets.Add(" SET " + Set + " AS '" + expression.Replace("'", "''") + "' ");
        }
    }
}
