/*
 * Builds a tree of roles from XML. A root role has the fixed identity and display name "Roles" and
 * loads its children recursively through one shared XmlLoader. Each role exposes only its direct
 * children, by index and by enumeration.
 */
using System.Collections;
using System.Collections.Generic;

namespace Torvodex.Dorveren.SsoProvider2
{
    public sealed class Role : SecurityObject, IEnumerable<Role>
    {
        private List<Role> roles;

        bool isRoot;
        internal Role(bool root)
        {
            roles = new List<Role>();
            isRoot = root;

            if (isRoot)
            {
                m_identity = "Roles";
                m_displayName = "Roles";
            }
        }

        public int ChildCount
        {
            get { return roles.Count; }
        }

        /// <summary>
        /// An index outside 0 to ChildCount - 1 throws, as the list indexer does.
        /// </summary>
        public Role this[int index]
        {
            get { return roles[index]; }
        }

        #region IEnumerable<Role> Members

        public IEnumerator<Role> GetEnumerator()
        {
            return roles.GetEnumerator();
        }

        #endregion

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            return roles.GetEnumerator();
        }

        #endregion

        /// <summary>
        /// The root skips base.Load, which keeps its fixed names. Each child node is selected,
        /// loaded recursively as a non-root role and added. It is then unselected so the loader is
        /// back at this level for the next index.
        /// </summary>
        internal override void Load(XmlLoader loader)
        {
            if (!isRoot)
                base.Load(loader);

            Role newRole;

            for (int i = 0; i < loader.NodesCount; i++)
            {
                loader.SelectElement(i);
                newRole = new Role(false);
                newRole.Load(loader);
                roles.Add(newRole);
                loader.UnSelectElement();
            }
        }
    }
}
