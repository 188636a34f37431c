using System.Collections.Generic;
using Torvodex.List.Executor.ListObjectModel;

namespace Torvodex.List.Executor.ListToMdx
{
    /// <summary>How the cells of a dataspace with several members are combined (the name is the MDX function).</summary>
    public enum AggregationFunction
    {
        Sum,
        Aggregate,
        Avg,
        Min,
        Max,
        Count,
        Any,
        All
    }

    /// <summary>What the members of a dataspace dimension stand for.</summary>
    public enum DimensionEntryType
    {
        Element,
        Set
    }

    /// <summary>One dimension of a dataspace: its hierarchy and the members (or ranges) chosen on it.</summary>
    public class Dimension
    {
        public TypedString HierarchyUName { get; set; }
        public List<TypedString> Members { get; set; }
        public List<TypedString> Ranges { get; set; }
        public DimensionEntryType EntryType { get; set; }
    }

    /// <summary>The cells a list value is read from: a member choice per dimension and how they aggregate.</summary>
    public class Dataspace
    {
        public Dataspace()
        {
            Dimensions = new List<Dimension>();
            AggregationFunction = AggregationFunction.Sum;
        }

        public List<Dimension> Dimensions { get; set; }
        public AggregationFunction AggregationFunction { get; set; }
    }
}
