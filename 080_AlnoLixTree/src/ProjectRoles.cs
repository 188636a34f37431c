/*
 * Typed, Guid-keyed collection of ProjectRole members built on DataCollectionBase. Lookups by
 * Guid, by position or by role name first call CheckTimeStamp and OnAccess. Name lookups scan
 * every member and ignore case. CreateMember builds roles from rows through the root's factory.
 * Add creates new roles, tying them to the parent only when it is a Project. RummageTrashcan
 * collects deleted roles into a separate read-only collection, filled from the cached trashcan or,
 * failing that, from a refresh.
 */
namespace AlnoLix.Tree
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Data;

    using System.Xml.Serialization;
    using System.Xml.Schema;

    using AlnoLix.ServerAPI;
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;
        using AlnoLix.Tools.Log;


    /// <summary>
    /// This directory holds member information
    /// </summary>

    public class ProjectRoles : AlnoLix.Tree.DataCollectionBase
    {

        /// <summary> 
        /// Constructor
        /// </summary>

        protected internal ProjectRoles(DataObjectBase Parent, bool ReadOnly) :
            base(Parent, ReadOnly)
        {
        }

        /// <summary>
        /// Index of every with key
        /// </summary>
        public ProjectRole this[System.Guid key]
        {
            get
            {
                // Every Guid lookup first runs the inherited timestamp check and access hook.
                this.CheckTimeStamp();
                this.OnAccess();

                object o = this.m_diction[key];
                // Null is returned for an unknown Guid unless the root makes indexers throw.
                if (o == null && this.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }

                return (ProjectRole)o;
            }
        }


        public ProjectRole this[int Index]
        {
            get
            {
                // With no order list, the position is counted along the enumeration order.
                // Otherwise the order list maps the position to a Guid.
                int pos = -1;
                ProjectRole d = null;
                if (m_orderlist == null)
                {
                    ProjectRolesEnumerator e = this.GetEnumerator();
                    while (e.MoveNext())
                    {
                        pos++;
                        d = e.Current;
                        if (pos == Index)
                        {
                            return d;
                        }
                    }
                }
                else
                {
                    // An index at or past the list's end appends every unlisted member under the
                    // next integer key. For example, 1 listed and 3 present with index 1 appends
                    // two Guids under keys 1 and 2.
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase member = (DataObjectBase)entry.Value;
                            Guid indexguid = member.Identification();
                            if (!m_orderlist.ContainsValue(indexguid))
                            {
                                m_orderlist.Add(m_orderlist.Count, member.Identification());
                            }
                        }
                    }


                    // The mapped Guid is resolved through the Guid indexer, which may throw for a
                    // missing member.
                    if (Index < m_orderlist.Count)
                    {
                        Guid indexGuid = m_orderlist[Index];
                        return this[indexGuid];
                    }
                    return null;
                }

                // Reached when the enumeration ends first, which includes any negative index.
                return null;
            }
        }

        /// <summary> 
        /// Return all child member
        /// </summary>
        public ProjectRoles.ProjectRolesEnumerator GetEnumerator()
        {
            this.CheckTimeStamp();
            this.OnAccess();


            // The inherited enumerator is wrapped so callers get ProjectRole values directly.
            return new ProjectRolesEnumerator(base.GetEnumerator());
        }

        /// <summary> 
        /// Return all deleted member
        /// </summary>

        public ProjectRoles RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();

            // A parentless, read-only collection marked as trash, sharing this root and where
            // clause so a refresh covers the same scope.
            ProjectRoles _trashMembers = new ProjectRoles(null, true);
            _trashMembers.m_isTrash = true;
            _trashMembers.Root(this.Root());
            _trashMembers.m_WhereClause = this.m_WhereClause;
            // Deleted roles already held in m_trashcan are copied by identification, skipping
            // nulls.
            foreach (object diction in m_trashcan)
            {
                ProjectRole tmpMember = (ProjectRole)((DictionaryEntry)diction).Value;
                if (tmpMember != null)
                {
                    _trashMembers.m_diction.Add(tmpMember.Identification(), tmpMember);
                }
            }

            // If the cache held none, the trash is refreshed from the store. Each role found is
            // written back to m_trashcan, so later calls can use the cache.
            if (_trashMembers.Count == 0)
            {
                try
                {
                    _trashMembers.Refresh(true);
                    foreach (DataObjectBase member in _trashMembers)
                    {
                        m_trashcan[member.Identification()] = member;
                    }
                }
                catch (System.Exception e)
                {
                    LOG.WriteError(e);
                }

            }

            // An empty trash gives null instead of an empty collection.
            if (_trashMembers.Count == 0)
            {
                return null;
            }

            return _trashMembers;
        }


        /// <summary>
        /// Index of every with key
        /// </summary>
        public ProjectRole this[string memberName]
        {
            get
            {
                // Name lookups also run the timestamp check and access hook, and the scan in Name
                // runs them again through GetEnumerator.
                this.CheckTimeStamp();
                this.OnAccess();

                ProjectRole o = Name(memberName);
                // An unknown name gives null unless the root is set to throw from indexers.
                if (o == null && this.Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
                }

                return o;
            }
        }


        /// <summary>
        /// Iets if a member with name exists
        /// </summary>

        public bool ContainsName(string name)
        {
            // Goes straight to Name, so it never throws for an unknown name and is false for null.
            return (Name(name) != null);
        }


        /// <summary>
        /// Search over all members to find one with membername
        /// </summary>

        private ProjectRole Name(string membername)
        {
            // A null name matches nothing instead of failing in ToUpper.
            if (membername == null)
            {
                return null;
            }

            ProjectRole rv = null;

            ProjectRolesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                rv = enumerator.Current;
                // Both names are upper-cased before comparing, so "Admin" matches "ADMIN". Roles
                // with a null Name are skipped, and the first match in enumeration order wins.
                if ((rv != null) && rv.Name != null && rv.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return rv;
                }
            }

            return null;
        }

        /// <summary>
        /// Return the Type of this DataCollectioBase
        /// </sumary>

        public override string ObjectType()
        {
            // This type name is passed to the exceptions thrown by the indexers and by Add.
            return "ProjectOrModelRole";
        }

        internal override string IdentificationColumn()
        {
            // Column CreateMember reads to get each role's Guid.
            return "ID";
        }

        internal override bool IsSsoMember()
        {
            return false;
        }

        internal override bool MultipleParentType()
        {
            return true;
        }

        internal override bool CheckoutEnabled()
        {
            return true;
        }

        /// <summary> 
        /// Create a member from a datarow
        /// </summary>
        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // The identification column must hold Guid text, or parsing throws.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());

            ProjectRole d;
            d = Root().Factory.CreateProjectRole(id, this, IsReadOnly);

            if (d != null)
            {
                // Roles that are already valid or checked out are not refreshed from the row.
                if (!d.IsValid && !d.IsCheckedout)
                {
                    d.Refresh(dr);
                }
            }

            try
            {
                // Status comes from the StampStatus column. A missing column, bad value or null
                // role throws here and is swallowed, leaving the role without status or
                // PostInitialize.
                AlnoLix.ServerAPI.Database.EObjectStatus stampStatus = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                d.InitStatus(stampStatus, false);
                d.PostInitialize();
            }
            catch
            { }
            return d;
        }


        
        /// <summary> 
        /// Add a new members to the collection
        /// </summary>     
        public ProjectRole Add()
        {
            // Adds a role under a new random Guid.
            return Add(Guid.NewGuid());
        }

        /// <summary>
        /// Add a new member to the collection
        /// </summary>

        public ProjectRole Add(Guid id)
        {
            OnAccess();

            ProjectRole rv = null;
            // Read-only collections throw CollectionIsReadOnlyException; a null from the factory
            // makes Add return null.
            if (!IsReadOnly)
            {
                ProjectRole d = Root().Factory.CreateProjectRole(id, this, IsReadOnly);
                if (d != null)
                {
                    // The role is marked New, then linked to the parent only when the parent is a
                    // Project. PostInitialize runs before the role enters the collection.
                    d.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
                    if (m_Parent is Project)
                        d.Project = (Project)m_Parent;
                    d.PostInitialize();
                    AddMemberToCollection(d);

                    rv = d;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return rv;
        }

        #region ProjectRolesEnumerator
        /// <summary>
        /// Handling class around the enumeration

        /// </sumary>

        public class ProjectRolesEnumerator
        {

            private IEnumerator baseEnumerator;

            /// <summary>
            /// Constructor

            /// </summary>
            public ProjectRolesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            #region IEnumerator Members

            /// <summary>
            /// Check enumerator for next

            /// </summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Current value

            /// </summary>
            public ProjectRole Current
            {
                get
                {
                    object current = baseEnumerator.Current;

                    // Each underlying item is a DictionaryEntry holding the role as its Value.
                    return (ProjectRole)((DictionaryEntry)current).Value;
                }
            }
            /// <summary>
            /// Restes the iterator

            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }

            #endregion
        }

        #endregion
    }
}
