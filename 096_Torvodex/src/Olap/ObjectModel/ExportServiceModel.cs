/*
 * Wraps the provider's export service groups, parameters, values, columns, master-data dimensions
 * and hierarchy nodes in object-model classes that read through to the provider objects. Groups,
 * lookup dimensions, dimension hierarchies and child nodes are built on first access and cached in
 * fields. Services, parameter values and typed values are wrapped anew on each read. Parameter
 * collections, column names and typed value lists are copied once when they are constructed. A
 * hierarchy-typed value reaches its node through its parameter's lookup dimension, which finds the
 * hierarchy holding the provider node and then the wrapper for that node.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Bis = Dorveren.Reporting.DataProvider;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>A group of export services of a BIS alias, wrapping the provider's group.</summary>
    internal sealed class ExportServiceGroup : IExportServiceGroup
    {
        private readonly IDatabaseAlias alias;
        private readonly ExportServiceGroup parent;
        private readonly Bis.IExportServiceGroup group;
        /// <summary>
        /// Stays null until Groups is first read; after that the same collection is returned.
        /// </summary>
        private ExportServiceGroups groups;

        public ExportServiceGroup(IDatabaseAlias alias, ExportServiceGroup parent, Bis.IExportServiceGroup group)
        {
            this.alias = alias;
            this.parent = parent;
            this.group = group;
        }

        public IDatabaseAlias Alias { get { return alias; } }
        public ExportServiceGroup Parent { get { return parent; } }
        public Bis.IExportServiceGroup BISGroup { get { return group; } }
        public string UniqueName { get { return group.UniqueName; } }
        public string DisplayName { get { return group.DisplayName; } }
        public string Description { get { return group.Description; } }

        public IExportServiceGroups Groups
        {
            get
            {
                if (groups == null)
                {
                    groups = new ExportServiceGroups(this);
                }
                return groups;
            }
        }

        /// <summary>The services of the group, wrapped.</summary>
        public IEnumerable<IExportService> Services
        {
            get
            {
                // Services is an iterator, so every enumeration wraps each provider service in a
                // new ExportService. Two enumerations therefore give different wrapper objects for
                // the same service.
                foreach (Bis.IExportService service in group.Services)
                {
                    yield return new ExportService(this, service);
                }
            }
        }
    }

    /// <summary>Maps the provider's data types to the object model's.</summary>
    internal static class ExportServiceDataTypes
    {
        /// <summary>
        /// Integer and BigInteger both map to Integer, and List maps to Hierarchy. Any type without
        /// its own case falls back to Text.
        /// </summary>
        public static ExportServiceDataType From(Bis.DataType type)
        {
            switch (type)
            {
                case Bis.DataType.Decimal:
                    return ExportServiceDataType.Decimal;
                case Bis.DataType.Datetime:
                    return ExportServiceDataType.Datetime;
                case Bis.DataType.Boolean:
                    return ExportServiceDataType.Boolean;
                case Bis.DataType.Integer:
                case Bis.DataType.BigInteger:
                    return ExportServiceDataType.Integer;
                case Bis.DataType.List:
                    return ExportServiceDataType.Hierarchy;
                default:
                    return ExportServiceDataType.Text;
            }
        }
    }

    /// <summary>A parameter of an export service; a parameter with lookups takes nodes of its lookup dimension.</summary>
    internal sealed class ExportServiceParameter : IExportServiceParameter
    {
        /// <summary>
        /// The owning service, exposed as Service so callers can reach it from a parameter.
        /// </summary>
        private readonly ExportService service;
        private readonly Bis.IExportServiceParameter parameter;
        private MDMDimension lookupDimension;

        public ExportServiceParameter(ExportService service, Bis.IExportServiceParameter parameter)
        {
            this.service = service;
            this.parameter = parameter;
        }

        public ExportService Service { get { return service; } }
        public string UniqueName { get { return parameter.UniqueName; } }
        public string DisplayName { get { return parameter.DisplayName; } }
        public string Description { get { return parameter.Description; } }

        public ExportServiceDataType Type
        {
            // Having lookups overrides the provider's declared type. For example, a parameter
            // declared Integer that has lookups reports Hierarchy, and its values then resolve to
            // nodes.
            get { return parameter.HasLookups ? ExportServiceDataType.Hierarchy : ExportServiceDataTypes.From(parameter.Type); }
        }

        public bool HasShortcutValue { get { return parameter.HasShortcutValue; } }
        public bool HasRangeValue { get { return parameter.HasRangeValue; } }
        public bool HasListValue { get { return parameter.HasListValue; } }

        /// <summary>The provider's current value.</summary>
        public Bis.IParameterValue BISValue
        {
            get { return parameter.Value; }
        }

        public IParameterValue Value
        {
            // A new ParameterValue over this parameter is returned on every read; nothing is
            // cached here.
            get { return new ParameterValue(this); }
        }

        public IMDMDimension LookupDimension
        {
            get
            {
                // The wrapper is created once. When the provider has no lookup dimension, the
                // property returns null and the check is repeated on each read.
                if (lookupDimension == null && parameter.LookupDimension != null)
                {
                    lookupDimension = new MDMDimension(parameter.LookupDimension);
                }
                return lookupDimension;
            }
        }
    }

    internal sealed class ExportServiceParameters : IExportServiceParameters
    {
        /// <summary>
        /// Filled once in the constructor. Parameters the provider adds or removes later do not
        /// appear here.
        /// </summary>
        private readonly List<IExportServiceParameter> parameters;

        public ExportServiceParameters(ExportService service)
        {
            parameters = new List<IExportServiceParameter>();
            // Null provider parameters give an empty collection with Count 0.
            if (service.BISService.Parameters != null)
            {
                foreach (Bis.IExportServiceParameter parameter in service.BISService.Parameters)
                {
                    parameters.Add(new ExportServiceParameter(service, parameter));
                }
            }
        }

        public int Count { get { return parameters.Count; } }

        public IExportServiceParameter this[string uniqueName]
        {
            // The lookup ignores case, and the first match in provider order wins. A name that is
            // not found returns null.
            get { return parameters.FirstOrDefault(p => string.Compare(p.UniqueName, uniqueName, true) == 0); }
        }

        public IEnumerator<IExportServiceParameter> GetEnumerator() { return parameters.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>The unique names of the output columns of a service.</summary>
    internal sealed class OutputColumns : IOutputColumns
    {
        private readonly List<string> columns;

        public OutputColumns(ExportService service)
        {
            // A snapshot of the column unique names taken at construction. When the provider has
            // no columns, the list is empty.
            columns = service.BISService.Columns == null
                ? new List<string>()
                : service.BISService.Columns.Select(c => c.UniqueName).ToList();
        }

        public int Count { get { return columns.Count; } }
        public IEnumerator<string> GetEnumerator() { return columns.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>One value of a parameter, read from the provider's value.</summary>
    internal class TypedValue : ITypedValue
    {
        /// <summary>
        /// The parameter supplies both the value's type and the lookup dimension used to resolve
        /// hierarchy values.
        /// </summary>
        private readonly ExportServiceParameter parent;
        private readonly Bis.ITypedValue value;

        public TypedValue(ExportServiceParameter parent, Bis.ITypedValue value)
        {
            this.parent = parent;
            this.value = value;
        }

        /// <summary>
        /// The type is the parameter's type, so every value of a parameter with lookups reports
        /// Hierarchy.
        /// </summary>
        public ExportServiceDataType Type { get { return parent.Type; } }
        public int IntValue { get { return value.IntValue; } }
        public decimal DecimalValue { get { return value.DecimalValue; } }
        public string TextValue { get { return value.TextValue; } }
        public bool BooleanValue { get { return value.BooleanValue; } }
        public DateTime DateTimeValue { get { return value.DateTimeValue; } }

        public IMDMHierarchyNode HierarchyValue
        {
            get
            {
                // The result is null when the parameter has no lookup dimension. It is also null
                // when GetNode gets a null lookup value or cannot find the node's hierarchy.
                MDMDimension dimension = parent.LookupDimension as MDMDimension;
                return dimension == null ? null : dimension.GetNode(value.LookupValue);
            }
        }

        /// <summary>The value as shown: the node's name for a hierarchy value, else the value's text.</summary>
        public string Caption
        {
            get
            {
                // A hierarchy value shows its node's display name, or an empty string if the node
                // cannot be resolved. Every other type shows the provider value's text.
                if (Type == ExportServiceDataType.Hierarchy)
                {
                    IMDMHierarchyNode node = HierarchyValue;
                    return node == null ? string.Empty : node.DisplayName;
                }
                return value.ToString();
            }
        }

        /// <summary>
        /// Unlike Caption, this always returns the provider value's text, even for hierarchy
        /// values.
        /// </summary>
        public override string ToString()
        {
            return value.ToString();
        }
    }

    internal sealed class TypedValues : ITypedValues
    {
        private readonly List<ITypedValue> values = new List<ITypedValue>();

        /// <summary>
        /// A null source gives an empty list rather than an error.
        /// </summary>
        public TypedValues(ExportServiceParameter parent, Bis.ITypedValues source)
        {
            if (source != null)
            {
                foreach (Bis.ITypedValue value in source)
                {
                    values.Add(new TypedValue(parent, value));
                }
            }
        }

        public int Count { get { return values.Count; } }
        public IEnumerator<ITypedValue> GetEnumerator() { return values.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return GetEnumerator(); }
    }

    /// <summary>A master-data dimension of the provider with its hierarchies.</summary>
    internal sealed class MDMDimension : IMDMDimension
    {
        private readonly Bis.IDimension dimension;
        /// <summary>
        /// Created on first read of Hierarchies and reused after that.
        /// </summary>
        private MDMHierarchies hierarchies;

        public MDMDimension(Bis.IDimension dimension)
        {
            this.dimension = dimension;
        }

        public Bis.IDimension BISDimension { get { return dimension; } }
        public string UniqueName { get { return dimension.UniqueName; } }
        public string DisplayName { get { return dimension.DisplayName; } }
        public string Description { get { return dimension.Description; } }

        public IMDMHierarchies Hierarchies
        {
            get
            {
                if (hierarchies == null)
                {
                    hierarchies = new MDMHierarchies(this);
                }
                return hierarchies;
            }
        }

        /// <summary>The node of the object model for a node of the provider, or null.</summary>
        internal MDMHierarchyNode GetNode(Bis.IHierarchyNode node)
        {
            if (node == null)
            {
                return null;
            }
            // The cast holds because Hierarchies always returns the MDMHierarchies it created. The
            // node is looked up inside the hierarchy the provider node belongs to, and the result
            // is null when that hierarchy is not found.
            MDMHierarchy hierarchy = ((MDMHierarchies)Hierarchies).GetHierarchy(node.Hierarchy);
            return hierarchy == null ? null : hierarchy.GetNode(node);
        }
    }

    /// <summary>A node of a master-data hierarchy; its child nodes are read on first use.</summary>
    internal class MDMHierarchyNode : IMDMHierarchyNode
    {
        private readonly MDMHierarchyNode parent;
        private readonly Bis.IHierarchyNode node;
        /// <summary>
        /// Built on first read of Nodes, from BISElements, so the root subclass's override applies
        /// to it too.
        /// </summary>
        private MDMHierarchyNodes nodes;

        public MDMHierarchyNode(MDMHierarchyNode parent, Bis.IHierarchyNode node)
        {
            this.parent = parent;
            this.node = node;
        }

        public MDMHierarchyNode Parent { get { return parent; } }
        public Bis.IHierarchyNode BISNode { get { return node; } }
        public virtual string UniqueName { get { return node.UniqueName; } }
        public virtual string DisplayName { get { return node.DisplayName; } }
        public virtual string Description { get { return node.Description; } }

        /// <summary>The provider's child nodes.</summary>
        internal virtual IEnumerable<Bis.IHierarchyNode> BISElements
        {
            // A null child list is turned into an empty sequence, so a leaf node gives no children
            // instead of null.
            get { return node.Nodes ?? Enumerable.Empty<Bis.IHierarchyNode>(); }
        }

        public IMDMHierarchyNodes Nodes
        {
            get
            {
                if (nodes == null)
                {
                    nodes = new MDMHierarchyNodes(this);
                }
                return nodes;
            }
        }
    }

    /// <summary>The root above the top nodes of a hierarchy.</summary>
    internal sealed class MDMHierarchyRootNode : MDMHierarchyNode
    {
        private readonly MDMHierarchy hierarchy;

        /// <summary>
        /// The root has no parent and no provider node, so BISNode is null. For that reason, every
        /// base property that reads the node is overridden to read the hierarchy instead.
        /// </summary>
        public MDMHierarchyRootNode(MDMHierarchy hierarchy)
            : base(null, null)
        {
            this.hierarchy = hierarchy;
        }

        public override string UniqueName { get { return hierarchy.UniqueName; } }
        public override string DisplayName { get { return hierarchy.DisplayName; } }
        public override string Description { get { return hierarchy.Description; } }

        internal override IEnumerable<Bis.IHierarchyNode> BISElements
        {
            // The root's children are the hierarchy's top nodes. As with ordinary nodes, a null
            // list becomes empty.
            get { return hierarchy.BISHierarchy.Nodes ?? Enumerable.Empty<Bis.IHierarchyNode>(); }
        }
    }
}
