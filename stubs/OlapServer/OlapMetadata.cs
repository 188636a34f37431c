// Stand-in for the metadata of the OLAP server (see OlapServer.cs): the cubes, dimensions,
// hierarchies, levels and measures read from the member unique names a cube holds. A member's
// first part names its dimension, which has one hierarchy of the same name ([Time].[2024] lies
// in [Time]); [Measures] is the measure dimension; each further part is one level deeper.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace OlapServer
{
    internal sealed class Cubes : ICubes
    {
        private readonly List<Cube> cubes;

        public Cubes(IEnumerable<Cube> cubes)
        {
            this.cubes = cubes.ToList();
        }

        public ICube this[string name]
        {
            get { return cubes.FirstOrDefault(c => string.Equals(c.UniqueName, name, StringComparison.OrdinalIgnoreCase)); }
        }

        public IEnumerator GetEnumerator()
        {
            return cubes.GetEnumerator();
        }
    }

    internal sealed class Cube : ICube
    {
        private const string MeasuresName = "[Measures]";
        private readonly string name;
        private readonly HashSet<string> members;
        private readonly DateTime updated;

        public Cube(string name, HashSet<string> members, DateTime updated)
        {
            this.name = name;
            this.members = members;
            this.updated = updated;
        }

        public string UniqueName { get { return name; } }
        public string Caption { get { return name; } }
        public string Description { get { return string.Empty; } }

        public IDimensions Dimensions
        {
            get { return new Dimensions(Read(false)); }
        }

        public IDimensions MeasureDimensions
        {
            get { return new Dimensions(Read(true)); }
        }

        public CubeType CubeType { get { return CubeType.DATACUBE; } }
        public DateTime LastSchemaUpdate { get { return updated; } }
        public DateTime LastDataUpdate { get { return updated; } }
        public CubeWritableState IsWritable { get { return CubeWritableState.ReadOnly; } }
        public IEnumerable<IKPI> KPIs { get { return Enumerable.Empty<IKPI>(); } }

        public SapVariables SapVariables
        {
            get { return new SapVariables { ParentCubeUniqueName = name }; }
        }

        public bool ValidateMember(string member)
        {
            return member != null && members.Contains(member);
        }

        /// <summary>Whether the cube holds the member in that dimension and hierarchy (either may be left empty); tells the info its caption and level.</summary>
        public bool ValidateMember(string member, string dimension, string hierarchy, IOlapMemberInfo info)
        {
            if (!ValidateMember(member))
                return false;
            string[] parts = Parts(member);
            if (!string.IsNullOrEmpty(dimension) && !string.Equals(dimension, parts[0], StringComparison.OrdinalIgnoreCase))
                return false;
            if (!string.IsNullOrEmpty(hierarchy) && !string.Equals(hierarchy, parts[0], StringComparison.OrdinalIgnoreCase))
                return false;
            if (info != null)
                info.SetMemberInfo(member, MemberCaption(parts), parts.Length - 1);
            return true;
        }

        public bool IsMemberUniqueName(string memberUniqueName)
        {
            return ValidateMember(memberUniqueName);
        }

        /// <summary>The first member (by unique name) of that caption, and its hierarchy.</summary>
        public bool GetMemberUNamefromCaption(string memberCaption, out string memberUName, out string hierarchyUName)
        {
            memberUName = members.OrderBy(m => m, StringComparer.OrdinalIgnoreCase)
                .FirstOrDefault(m => string.Equals(MemberCaption(Parts(m)), memberCaption, StringComparison.OrdinalIgnoreCase));
            hierarchyUName = memberUName == null ? string.Empty : Parts(memberUName)[0];
            if (memberUName == null)
                memberUName = string.Empty;
            return hierarchyUName.Length > 0;
        }

        private IEnumerable<Dimension> Read(bool measures)
        {
            return members.Select(m => Parts(m))
                .GroupBy(p => p[0], StringComparer.OrdinalIgnoreCase)
                .Where(g => string.Equals(g.Key, MeasuresName, StringComparison.OrdinalIgnoreCase) == measures)
                .OrderBy(g => g.Key, StringComparer.OrdinalIgnoreCase)
                .Select(g => new Dimension(g.Key, measures ? DimensionType.Measure : DimensionType.Regular, g.Max(p => p.Length) - 1));
        }

        /// <summary>The bracketed parts of a unique name: [Time].[2024] gives "[Time]", "[2024]".</summary>
        internal static string[] Parts(string uniqueName)
        {
            return uniqueName.Split(new[] { "]." }, StringSplitOptions.None)
                .Select(p => p.EndsWith("]") ? p : p + "]").ToArray();
        }

        private static string MemberCaption(string[] parts)
        {
            return parts[parts.Length - 1].Trim('[', ']').TrimStart('&').Trim('[', ']');
        }
    }

    internal sealed class Dimensions : IDimensions
    {
        private readonly List<Dimension> dimensions;

        public Dimensions(IEnumerable<Dimension> dimensions)
        {
            this.dimensions = dimensions.ToList();
        }

        public IEnumerator GetEnumerator()
        {
            return dimensions.GetEnumerator();
        }
    }

    internal sealed class Dimension : IDimension
    {
        private readonly string name;
        private readonly DimensionType type;
        private readonly Hierarchy hierarchy;

        public Dimension(string name, DimensionType type, int levels)
        {
            this.name = name;
            this.type = type;
            hierarchy = new Hierarchy(name, levels);
        }

        public string UniqueName { get { return name; } }
        public string Caption { get { return name.Trim('[', ']'); } }
        public string Description { get { return string.Empty; } }
        public DimensionType DimensionType { get { return type; } }
        public IEnumerable Hierarchies { get { return new[] { hierarchy }; } }
        public IEnumerable<INamedSet> NamedSets { get { return Enumerable.Empty<INamedSet>(); } }
    }

    internal sealed class Hierarchy : IHierarchy
    {
        private readonly string name;
        private readonly int levels;

        public Hierarchy(string name, int levels)
        {
            this.name = name;
            this.levels = levels;
        }

        public string UniqueName { get { return name; } }
        public string Caption { get { return name.Trim('[', ']'); } }
        public string Description { get { return string.Empty; } }

        /// <summary>One level a depth of its members.</summary>
        public IEnumerable Levels
        {
            get { return Enumerable.Range(1, levels).Select(i => new Level()).ToList(); }
        }

        public string DisplayFolder { get { return string.Empty; } }
        public IEnumerable<INamedSet> NamedSets { get { return Enumerable.Empty<INamedSet>(); } }
    }

    internal sealed class Level : ILevel
    {
        public bool HasUnaryOperator { get { return false; } }
    }
}
