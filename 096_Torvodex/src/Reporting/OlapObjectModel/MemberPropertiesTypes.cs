using System.Collections.Generic;
using Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.Reporting.OlapObjectModel
{
    /// <summary>
    /// Class contain mapping of names and types of member properties.
    /// </summary>
    public static class MemberPropertiesTypes
    {
        /// <summary>
        /// Map of names and it types of member properties.
        /// </summary>
        private static Dictionary<string, MemberPropertyType> _map;

        /// <summary>
        /// Initializing map.
        /// </summary>
        static MemberPropertiesTypes()
        {
            // The default comparer is case-sensitive, so only upper-case names are recognised
            // here. For example, "key" gives Unknown.
            _map = new Dictionary<string, MemberPropertyType>();

            // Only KEY, ID and NAME count as system properties. The other standard properties
            // below are classed as user properties.
            _map.Add("KEY", MemberPropertyType.SYSTEM);
            _map.Add("ID", MemberPropertyType.SYSTEM);
            _map.Add("NAME", MemberPropertyType.SYSTEM);
            _map.Add("LEVEL_UNIQUE_NAME", MemberPropertyType.USER);
            _map.Add("LEVEL_NUMBER", MemberPropertyType.USER);
            _map.Add("MEMBER_NAME", MemberPropertyType.USER);
            _map.Add("MEMBER_UNIQUE_NAME", MemberPropertyType.USER);
            _map.Add("MEMBER_TYPE", MemberPropertyType.USER);
            _map.Add("MEMBER_CAPTION", MemberPropertyType.USER);
            _map.Add("MEMBER_KEY", MemberPropertyType.USER);
            _map.Add("CHILDREN_CARDINALITY", MemberPropertyType.USER);
            _map.Add("PARENT_LEVEL", MemberPropertyType.USER);
            _map.Add("PARENT_UNIQUE_NAME", MemberPropertyType.USER);
            _map.Add("DESCRIPTION", MemberPropertyType.USER);
            _map.Add("WRITABLE", MemberPropertyType.USER);
        }

        /// <summary>
        /// Returns type of member property.
        /// </summary>
        /// <param name="uniqueName">Property unique name.</param>
        /// <returns></returns>
        public static MemberPropertyType GetMemberPropertyType(this string uniqueName)
        {
            // Any name not in the map, in a different case, gives Unknown. A null name throws
            // ArgumentNullException.
            if (_map.ContainsKey(uniqueName))
                return _map[uniqueName];
            return MemberPropertyType.Unknown;
        }
    }
}
