using System;
using System.Collections.Generic;
using System.Linq;
using Torvodex.List;
using Torvodex.Reporting.DatabaseObjectModel;

namespace Torvodex.Olap.ObjectModel
{
    /// <summary>A list over a hierarchy of a cube.</summary>
    public interface IOlapList : IList
    {
        IHierarchy Hierarchy { get; }

        /// <summary>The hierarchy the list is calculated on (its own, or the one its definition names).</summary>
        IHierarchy GetCalcedHierarchy();
    }

    /// <summary>The kinds of list under the names the member dialogs test them by.</summary>
    public static class ListTypes
    {
        public const ListType Olap = ListType.Server;
        public const ListType Custom = ListType.Client;
        public const ListType Relational = ListType.Relational;
    }

    /// <summary>Member lookups of lists and OLAP objects that the member dialogs call.</summary>
    public static class OlapMemberLookups
    {
        extension(IList list)
        {
            /// <summary>
            /// The names that still stand for members: for a list over a hierarchy those its cube
            /// confirms, for other lists all of them (nothing to check them against).
            /// </summary>
            public List<string> ValidateMembers(List<string> uniqueNames)
            {
                IOlapList olapList = list as IOlapList;
                IHierarchy hierarchy = olapList != null ? olapList.GetCalcedHierarchy() : null;
                ICube cube = hierarchy != null && hierarchy.Parent != null ? hierarchy.Parent.Parent : null;
                if (cube == null)
                {
                    return new List<string>(uniqueNames);
                }
                return uniqueNames.Where(cube.ValidateMember).ToList();
            }
        }

        extension(IHierarchy hierarchy)
        {
            /// <summary>The caption a unique name gives: its last part without brackets ("[D].[H].[2019]" gives "2019").</summary>
            public string GetMemberCaption(string uniqueName)
            {
                if (string.IsNullOrEmpty(uniqueName))
                {
                    return uniqueName;
                }
                int start = uniqueName.LastIndexOf(".[", StringComparison.Ordinal);
                string last = start >= 0 ? uniqueName.Substring(start + 1) : uniqueName;
                return last.TrimStart('[').TrimEnd(']').Replace("]]", "]");
            }

            /// <summary>The hierarchy's members; the OLAP database layer reads none yet, so null.</summary>
            public IMemberDataReader Members
            {
                get { return null; }
            }
        }

        extension(ILevel level)
        {
            /// <summary>The level's members; the OLAP database layer reads none yet, so null.</summary>
            public IMemberDataReader Members
            {
                get { return null; }
            }
        }

        extension(ISet set)
        {
            /// <summary>The set's members; the OLAP database layer reads none yet, so null.</summary>
            public IMemberDataReader Members
            {
                get { return null; }
            }
        }

        extension(IDimension dimension)
        {
            /// <summary>The unique name of the dimension's first hierarchy.</summary>
            public string DefaultHierarchyUniqueName
            {
                get
                {
                    IHierarchy first = dimension.Hierarchies.FirstOrDefault();
                    return first != null ? first.UniqueName : null;
                }
            }
        }
    }
}
