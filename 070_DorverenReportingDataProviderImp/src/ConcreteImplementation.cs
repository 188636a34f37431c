using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security;
using Dorveren.Reporting.DataProvider.Bridge;

namespace Dorveren.Reporting.DataProvider.Implementation
{
    /// <summary>
    /// This entity is able to build a hierarchy (expandable) tree
    /// </summary>
    internal class Hierarchy : ExportServiceObject<MetadataService, Dimension, ESObjectData>, IHierarchy
    {
        /// <summary>
        /// the root node of the tree.
        /// </summary>
        private RootHierarchyNode root = null;

        private Dictionary<string, HierarchyNode> nodes = null;

        /// <summary>
        /// Hierarchy's constructor. Must be called only from Dimension entity
        /// </summary>
        /// <param name="_parent">his parent - the dimension entity</param>
        /// <param name="_hierarchy">the Hierarchy data</param>
        public Hierarchy(Dimension _parent, ESObjectData _hierarchy)
            : base(_parent, _hierarchy)
        {
            nodes = new Dictionary<string, HierarchyNode>();
        }

        #region IHierarchy Members

        public IDimension Dimension
        {
            get { return parent; }
        }

        public IHierarchyNodes Nodes
        {
            get { return RootNode.Nodes; }
        }

        /// <summary>
        /// The cache is checked first, so a node reached before is returned without calling the
        /// bridge again.
        /// </summary>
        public IHierarchyNode FindNode(string uniqueName)
        {
            if (string.IsNullOrEmpty(uniqueName))
            {
                return null;
            }

            if (nodes.ContainsKey(uniqueName))
            {
                return nodes[uniqueName];
            }

            // The bridge returns the path of items leading to the requested node, or null when
            // that unique name is unknown.
            var items = Bridge.GetHierarchyNode(DimensionData, Data, uniqueName);
            if (items == null)
            {
                //the node with this unique name was not found
                return null;
            }
            
            // The walk starts at RootNode, which also builds and caches the root before any path
            // item is looked up. Each item is created under the node before it, so the items must
            // come ordered from the top down. If the path is empty, the root itself is returned.
            HierarchyNode node = RootNode;
            foreach (var item in items)
            {
                // Items already in the cache are reused as they are, so only the missing tail of
                // the path becomes new nodes.
                node = GetOrCreateNode(node, item);
            }

            return node;
        }
        #endregion

        public bool Refresh()
        {
            // The unique name is read before data is overwritten, because the refresh returns null
            // for a deleted hierarchy and the name is still needed for the message.
            string uniqueName = data.uniqueName;
            data = Bridge.RefreshESObject(data);
            if (data == null)
            {
                throw new ObjectDeletedException(
                    String.Format("Hierarchy '{0}' was deleted or is not accessible.", uniqueName));
            }
            return true;
        }
        
        #region internal members
        /// <summary>
        /// internal method to return the dimension data from the parent metadata
        /// </summary>
        ///
        public ESDimensionData DimensionData
        {
            get
            {
                return parent.Data as ESDimensionData;
            }
        }

        /// <summary>
        /// Build all the tree from query service and returns the root node
        /// </summary>
        private RootHierarchyNode RootNode
        {
            get
            {
                if (root == null)
                {
                    // A null unique name asks the bridge for the top of the tree. Only the first
                    // returned item is used as the root.
                    var children = Bridge.GetHierarchyNode(DimensionData, Data, null);
                    root = new RootHierarchyNode(this, children.GetItem(0));
                    // The root is cached under its own unique name, so a path that includes the
                    // root resolves to this same instance and not to a duplicate.
                    nodes.Add(root.UniqueName, root);
                }
                return root;
            }
        }

        /// <summary>
        /// returns a hierarchy tree node either from cache or creates new one
        /// </summary>
        /// <param name="parent"></param>
        /// <param name="data"></param>
        /// <returns></returns>
        public HierarchyNode GetOrCreateNode(HierarchyNode parent, ESObjectData data)
        {
            // On a cache hit the parent argument is ignored. A node keeps the parent it was first
            // created with.
            if (nodes.ContainsKey(data.uniqueName))
            {
                return nodes[data.uniqueName];
            }
            else
            {
                // Every new node is registered here, so each unique name maps to exactly one node
                // within this hierarchy.
                HierarchyNode node = new HierarchyNode(parent, data);
                nodes.Add(node.UniqueName, node);
                return node;
            }
        }
        #endregion
    }

    /// <summary>
    /// this entity holds the collection of parameters of one Export Service.
    /// note that the Export Service must not to be a Query Service
    /// (the parameters for Query Services are hold inside the ExportServiceQueries entity)
    /// </summary>
    internal class ExportServiceParameters : ExportServiceObjects<ExportService, IExportServiceParameter>, IExportServiceParameters
    {
        /// <summary>
        /// the parent parameter (if this collection is a Sub Parameters collection)
        /// </summary>
        private ExportServiceParameter parentParameter = null;
        
        /// <summary>
        /// the internal collection of the parameters
        /// </summary>
        private List<ExportServiceParameter> parameters = null;

        /// <summary>
        /// main cnstructor of the ExportServiceParameters class
        /// </summary>
        /// <param name="_parent">the parameter's parent export service</param>
        /// <param name="_parentParameter">the parent parameter (if this collection is a Sub Parameters collection. other way - null)</param>
        public ExportServiceParameters(ExportService _parent, ExportServiceParameter _parentParameter)
            : base(_parent)
        {
            this.parentParameter = _parentParameter;
        }

        /// <summary>
        /// fills all the parameters to this collection
        /// </summary>
        protected override bool FillCollection()
        {
            parameters = new List<ExportServiceParameter>();
            ExportServiceParameter param;
            // A null name means this is the top level collection. Otherwise it holds the sub
            // parameters of parentParameter.
            string parentParameterName = parentParameter != null ? parentParameter.UniqueName : null;

            foreach (ESParameterData data in parent.ParametersData)
            {
                // At the top level only parameters with no cascading parent are taken. In a sub
                // collection only those whose cascading parent matches the parent parameter's
                // unique name are taken, compared case-insensitively. Each parameter therefore
                // lands in exactly one level.
                if ((parentParameterName == null && data.cascadingParent == null) ||
                   (parentParameterName != null && data.cascadingParent != null &&
                    string.Compare(parentParameterName, data.cascadingParent, true) == 0))
                {
                    // The parent parameter is passed on, so each parameter knows the level it
                    // belongs to.
                    param = new ExportServiceParameter(parent, parentParameter, data);
                    // The parameter is kept both in the keyed lookup and in the ordered list, so
                    // it can be found by name and also enumerated in source order.
                    objects.Add(data.uniqueName, param);
                    parameters.Add(param);
                }
            }
            return true;
        }

        /// <summary>
        /// returns all the parameters
        /// </summary>
        public List<ExportServiceParameter> Parameters
        {
            get
            {
                // OnAccess is called before parameters is read, because the list stays null until
                // FillCollection has run.
                OnAccess();
                return parameters;
            }
        }

        /// <summary>
        /// used to find recursively a parameter by its name
        /// </summary>
        /// <param name="uniqueName">the parameter's unique name</param>
        /// <returns>found parameter</returns>
        internal IExportServiceParameter FindParameter(string uniqueName)
        {
            // The search looks at this level first, so a name found here wins over the same name
            // in a sub collection.
            IExportServiceParameter parameter = this[uniqueName];
            if (parameter != null)
            {
                return parameter;
            }
            else
            {
                // The sub collections of this level are searched recursively, so deeper levels
                // are reached too. The first match in parameter order is returned.
                foreach (var param in this)
                {
                    var subParameters = param.Parameters as ExportServiceParameters;
                    parameter = subParameters != null ? subParameters.FindParameter(uniqueName) : param.Parameters[uniqueName];
                    if (parameter != null)
                    {
                        return parameter;
                    }
                }
                return null;
            }
        }
    }

    /// <summary>
    /// an enumeration type converter - helper structure
    /// </summary>
    internal class EnumConvertor 
    {
        /// <summary>
        /// converts a Bridge's ESObjectData.DataType into DataType type
        /// </summary>
        /// <param name="type">Bridge's ESObjectData.DataType</param>
        /// <returns>DataType</returns>
        public static DataType Convert(ESObjectData.DataType type)
        {
            switch (type)
            {
                case ESObjectData.DataType.Text:
                    return DataType.Text;
                
                case ESObjectData.DataType.Binary:
                    return DataType.Binary;
                
                case ESObjectData.DataType.Decimal:
                    return DataType.Decimal;

                case ESObjectData.DataType.Boolean:
                    return DataType.Boolean;
                
                case ESObjectData.DataType.Datetime:
                    return DataType.Datetime;

                // Tiny, small and plain integers all become Integer.
                case ESObjectData.DataType.TinyInteger:
                case ESObjectData.DataType.SmallInteger:
                case ESObjectData.DataType.Integer:
                    return DataType.Integer;

                case ESObjectData.DataType.BigInteger:
                    return DataType.BigInteger;

                // Hierarchy lookups take lists of node names.
                case ESObjectData.DataType.Hierarchy:
                    return DataType.List;

                // Any back end type that is not listed maps to Unknown rather than throwing.
                default:
                    return DataType.Unknown;
            }
        }

        /// <summary>
        /// converts a Bridge's ESParameterData.ParameterCondition into ParameterCondition type
        /// </summary>
        /// <param name="type">Bridge's ESParameterData.ParameterCondition</param>
        /// <returns>ParameterCondition</returns>
        public static ParameterCondition Convert(ESParameterData.ParameterCondition type)
        {
            switch (type)
            {
                
                case ESParameterData.ParameterCondition.Equal:
                    return ParameterCondition.Equal;

                case ESParameterData.ParameterCondition.Between:
                    return ParameterCondition.BetweenInclusive;

                case ESParameterData.ParameterCondition.NotBetween:
                    return ParameterCondition.NotBetweenInclusive;

                case ESParameterData.ParameterCondition.NotEqual:
                    return ParameterCondition.NotEqual;

                case ESParameterData.ParameterCondition.Greater:
                    return ParameterCondition.GreaterThan;

                case ESParameterData.ParameterCondition.Less:
                    return ParameterCondition.LessThan;

                case ESParameterData.ParameterCondition.GreaterOrEqual:
                    return ParameterCondition.GreaterThanOrEqual;

                case ESParameterData.ParameterCondition.LessOrEqual:
                    return ParameterCondition.LessThanOrEqual;

                case ESParameterData.ParameterCondition.StartsWith:
                    return ParameterCondition.StartsWith;

                case ESParameterData.ParameterCondition.NotStartsWith:
                    return ParameterCondition.NotStartsWith;

                case ESParameterData.ParameterCondition.Contains:
                    return ParameterCondition.Includes;

                case ESParameterData.ParameterCondition.NotContains:
                    return ParameterCondition.NotIncludes;

                case ESParameterData.ParameterCondition.EndsWith:
                    return ParameterCondition.EndsWith;

                case ESParameterData.ParameterCondition.NotEndsWith:
                    return ParameterCondition.NotEndsWith;

                case ESParameterData.ParameterCondition.Like:
                    return ParameterCondition.Like;

                case ESParameterData.ParameterCondition.NotLike:
                    return ParameterCondition.NotLike;

                case ESParameterData.ParameterCondition.In:
                    return ParameterCondition.InList;

                case ESParameterData.ParameterCondition.NotIn:
                    return ParameterCondition.NotInList;

                case ESParameterData.ParameterCondition.IsNull:
                    return ParameterCondition.IsNull;

                // Any back end condition that is not listed maps to Unknown.
                default:
                    return ParameterCondition.Unknown;
            }
        }

        /// <summary>
        /// converts a Bridge's ESParameterData.ValueSource into LookupValueSource type
        /// </summary>
        /// <param name="type">Bridge's ESParameterData.ValueSource</param>
        /// <returns>LookupValueSource</returns>
        public static LookupValueSource Convert(ESParameterData.ValueSource type)
        {
            switch (type)
            {
                case ESParameterData.ValueSource.ExportService:
                    return LookupValueSource.ExportService;

                case ESParameterData.ValueSource.ShortcutResolver:
                    return LookupValueSource.ShortcutResolver;

                // Every other source becomes Unknown.
                default:
                    return LookupValueSource.Unknown;
            }
        }

        /// <summary>
        /// converts a Bridge's ESObjectData.SortingOrder into ColumnSortingOrder type
        /// </summary>
        /// <param name="type">Bridge's ESObjectData.SortingOrder</param>
        /// <returns>ColumnSortingOrder</returns>
        public static ColumnSortingOrder Convert(ESObjectData.SortingOrder type)
        {
            switch (type)
            {
                case ESObjectData.SortingOrder.Ascending:
                    return ColumnSortingOrder.Ascending;

                case ESObjectData.SortingOrder.Descending:
                    return ColumnSortingOrder.Descending;

                // Any value other than Ascending or Descending becomes None. This mirrors the
                // reverse conversion below, so those three values survive a round trip.
                default:
                    return ColumnSortingOrder.None;
            }
        }
        
        
        /// <summary>
        /// converts a ColumnSortingOrder into Bridge's ESObjectData.SortingOrder type
        /// </summary>
        /// <param name="type">ColumnSortingOrder</param>
        /// <returns>Bridge's ESObjectData.SortingOrder</returns>
        public static ESObjectData.SortingOrder Convert(ColumnSortingOrder type)
        {
            switch (type)
            {
                case ColumnSortingOrder.Ascending:
                    return ESObjectData.SortingOrder.Ascending;

                case ColumnSortingOrder.Descending:
                    return ESObjectData.SortingOrder.Descending;

                default:
                    return ESObjectData.SortingOrder.None;
            }
        }
    }

    /// <summary>
    /// inherited from ExportServiceObjects entity
    /// this is an actual entity that contains the Export Services
    /// must be called only from the ExportServiceGroup entity
    /// </summary>
    internal class ExportServices : ExportServiceObjects<ExportServiceGroup, IExportService>, IExportServices
    {
        /// <summary>
        /// ExportServices constructor
        /// </summary>
        /// <param name="_parent">asigns parent Export Service Group</param>
        public ExportServices(ExportServiceGroup _parent) : base(_parent)
        {
        }

        /// <summary>
        /// fills the necessary export services into this collection
        /// </summary>
        protected override bool FillCollection()
        {
            // Only children of the ExportService type are requested from the group's data.
            var items = parent.Bridge.GetESChildObjects(parent.Data, ESObjectData.Type.Service);
            if (items == null)
            {
                // A null result reports that the fill failed. This is not treated as an empty
                // collection.
                return false;
            }
            ExportService service;
            foreach (ESObjectData data in items)
            {
                // Services are obtained through the root, so the same service is shared with other
                // collections that reach it.
                service = parent.Root.CreateOrGetService(parent, data);
                // A repeated unique name is skipped, and the first service returned under that
                // name is kept.
                if (!objects.ContainsKey(data.uniqueName))
                {
                    objects.Add(data.uniqueName, service);
                }
            }
            // An empty item list still counts as a successful fill.
            return true;
        }
    }

    /// <summary>
    /// this interfaces generalizes the access to the two main entities:
    /// ExportServiceLookupData and MetadataService
    /// sometimes we have to put the call on one of the above entities
    /// so this interface generalizes them becuase quite often they could
    /// be represented by the same entities
    /// </summary>
    /// 
    internal interface IRootAccessor<TRoot>
    {
        /// <summary>
        /// this method returns the DataServiceBridge
        /// </summary>
        IDataServiceBridge Bridge { get;}

        /// <summary>
        /// returns the root elements - they could be by itself
        /// </summary>
        TRoot Root { get; }
    }
}
