// Stand-in for the OLAP (MDX/XMLA) server behind a database alias, which can't be had here. It
// holds cubes as lists of member unique names and answers MDX the way the reporting code reads a
// server: a query naming an unknown cube or member fails, any other query gives an empty result.
// Its metadata (cubes, dimensions, hierarchies, measures, members) is read from those members
// (see OlapMetadata.cs).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace OlapServer
{
    public class OlapServer : IOlapDatabase
    {
        private static readonly Regex FromCube = new Regex(@"\bfrom\s+\[([^\]]+)\]", RegexOptions.IgnoreCase);
        private static readonly Regex MemberName = new Regex(@"\[[^\]]+\](\.\[[^\]]+\])+");
        private static readonly Regex Calculated = new Regex(@"\bmember\s+(\[[^\]]+\](\.\[[^\]]+\])+)\s+as", RegexOptions.IgnoreCase);

        private readonly DatabaseDescriptor descriptor;
        private readonly Dictionary<string, HashSet<string>> cubes = new Dictionary<string, HashSet<string>>(StringComparer.OrdinalIgnoreCase);
        private readonly Dictionary<string, DateTime> updated = new Dictionary<string, DateTime>(StringComparer.OrdinalIgnoreCase);
        private readonly List<string> queries = new List<string>();

        public OlapServer(DatabaseDescriptor descriptor)
        {
            this.descriptor = descriptor;
        }

        /// <summary>Adds a member (by unique name, e.g. [Time].[2024]) to a cube, creating the cube.</summary>
        public void AddMember(string cube, string uniqueName)
        {
            HashSet<string> members;
            if (!cubes.TryGetValue(cube, out members))
            {
                members = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
                cubes.Add(cube, members);
            }
            members.Add(uniqueName);
            updated[cube] = DateTime.Now;
        }

        /// <summary>The MDX statements received, oldest first.</summary>
        public IList<string> Queries
        {
            get { return queries; }
        }

        public DatabaseDescriptor Descriptor
        {
            get { return descriptor; }
        }

        /// <summary>The cubes the server holds, in the order they were made.</summary>
        public ICubes Cubes
        {
            get { return new Cubes(cubes.Select(c => new Cube(c.Key, c.Value, updated[c.Key]))); }
        }

        public IDataSet ExecuteDataSet(string mdx)
        {
            queries.Add(mdx);
            Match from = FromCube.Match(mdx);
            HashSet<string> members;
            if (!from.Success || !cubes.TryGetValue(from.Groups[1].Value, out members))
            {
                throw new InvalidOperationException("The cube was not found.");
            }
            // Member references are checked only where their hierarchy is one the cube knows;
            // calculated members and named sets of the query are not.
            var hierarchies = new HashSet<string>(members.Select(m => m.Substring(0, m.IndexOf("].", StringComparison.Ordinal) + 1)), StringComparer.OrdinalIgnoreCase);
            var calculated = new HashSet<string>(Calculated.Matches(mdx).Cast<Match>().Select(m => m.Groups[1].Value), StringComparer.OrdinalIgnoreCase);
            foreach (Match member in MemberName.Matches(mdx.Substring(0, from.Index)))
            {
                string name = member.Value;
                if (calculated.Contains(name)) continue;
                string hierarchy = name.Substring(0, name.IndexOf("].", StringComparison.Ordinal) + 1);
                if (hierarchies.Contains(hierarchy) && !members.Contains(name))
                {
                    throw new InvalidOperationException("The member '" + name + "' was not found in the cube.");
                }
            }
            return new EmptyDataSet();
        }

        private sealed class EmptyDataSet : IDataSet
        {
            public void Close() { }
        }
    }
}
