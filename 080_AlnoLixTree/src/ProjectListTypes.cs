using System;
using System.Data;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using System.Collections;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
    #region ProjecListTypes class
    /// <summary>
    /// Collection of project list types with lookups by id, name, enum and position, recovery from
    /// the trashcan, and creation of members.
    /// </summary>
    public class ProjectListTypes : DataCollectionBase
    {
        #region CtTor

        protected internal ProjectListTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
        {
        }
        #endregion Ctor

        #region Indexer
        /// <summary>
        /// Access to a specified member.
        /// </summary>
        public ProjectListType this[Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                DataObjectBase item = (DataObjectBase)(m_diction[key]);
                // Returns null for an unknown key unless the root is configured to make indexers
                // throw.
                if ((item == null) && (this.Root().IndexerThrowsException))
                {
                    throw (new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key));
                }
                return (ProjectListType)(item);
            }
        }
        #endregion Indexer

        #region Enumerator
        /// <summary>
        /// Access the members of the collection using a numeric index within a foreach().
        /// </summary>
        public ProjectListTypes.ProjectListTypesEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ProjectListTypes.ProjectListTypesEnumerator(base.GetEnumerator());
        }
        #endregion Enumerator

        #region Trashcan
        /// <summary>
        /// Returns a collection consisting of the members which are in the trashcan but have not been permanently deleted yet.
        /// </summary>
        /// <remarks>
        /// <para>
        /// Once a collection instance has been created the content is fixed. Therefore deleting members from the database later on obviously will not change membership of the instance.
        /// </para>
        /// <para>
        /// If Undelete() has been executed on all members of the recovered collection the content of the collection will obviously be empty.
        /// </para>
        /// </remarks>
        /// <returns>List of delelted objects</returns>
        /// <example> 
        /// <code>
        /// ProjectListTypes objs = root.Factory.CreateProjectListTypes();
        /// objs.Init(...);
        /// foreach(ProjectListType obj in objs)
        /// {
        ///     obj.Delete();
        /// }
        /// objs.Update();
        /// 
        /// ProjectListTypes recoveredObjs = objs.RummageTrashcan();
        /// 
        /// foreach(ProjectListType recoveredObj  in recoveredObjs)
        /// {
        ///     recoveredObj.Undelete();
        /// }
        /// recoveredObjs.Update();  // after this the recovered collection does not contain the members anymore. 
        /// </code>
        /// </example>
        public ProjectListTypes RummageTrashcan()
        {
            CheckTimeStamp();
            OnAccess();
            // Built read-only with no parent, and flagged as trash so Refresh loads deleted
            // members using the same where clause.
            ProjectListTypes result = new ProjectListTypes(null, true);
            result.m_isTrash = true;
            result.Root(this.Root());
            result.m_WhereClause = this.m_WhereClause;
            ProjectListType item;
            // Entries already in the trashcan cache are used first; the database is queried only
            // when the cache gives nothing.
            foreach (DictionaryEntry entry in m_trashcan)
            {
                item = (ProjectListType)entry.Value;
                if (item != null)
                {
                    result.m_diction.Add(item.Identification(), item);
                }
            }
            if (result.Count == 0)
            {
                try
                {
                    result.Refresh(true);
                    foreach (DataObjectBase resultItem in result)
                    {
                        // Stores the loaded items in the trashcan cache, so later calls return
                        // them without querying again.
                        m_trashcan[resultItem.Identification()] = resultItem; // Cache these items
                    }
                }
                catch (Exception ex)
                {
                    // Load failures are logged and swallowed, and the method then returns null.
                    LOG.WriteError(ex);
                }
            }
            if (result.Count == 0)
            {
                // An empty result gives null, not an empty collection, so callers must check for
                // null.
                return null;
            }
            return result;
        }
        #endregion Trashcan

        #region Name indexer and management
        /// <summary>
        /// Access to a specified member.
        /// </summary>
        /// <param name="memberName">Name of the searched member. Returns null if Name does not exist exactly once.</param>
        /// <returns>Found member or null if nothing is found.</returns>
        public ProjectListType this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                ProjectListType item = Name(memberName);
                if ((item == null) && (this.Root().IndexerThrowsException))
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
                }
                return item;
            }
        }
        /// <summary>
        /// Try to find a member of the collection with the Name memberName.
        /// </summary>
        /// <remarks>
        /// Hint: In most cases an indexer-access to a collection should not directly throw an exception if a member
        /// with a correct Name cannot be found. Most of the times a just-in-time check if the collection is empty or not is subject to the
        /// business application logics. For example if an "Address" collection does not contain a "Company address" right
        /// now it is not a bad programming style to throw an exception, however the descriptive collection manhandling methods "Contains", "ContainsId", "Name" and "Id" exists.
        /// </remarks>
        /// <param name="name">Name of the searched member.</param>
        /// <returns>True if a member with Name is found</returns>
        public bool ContainsName(string name)
        {
            ProjectListType member = Name(name);
            if (member == null)
            {
                return (false);
            }
            else
            {
                return (true);
            }
        }
        /// <summary>
        /// Returns the DataObjectBase member to the Name.
        /// Even though the collection-indexer will throw an exception, this method will just return <c>null</c > if the Name cannot be found.
        /// </summary>
        private ProjectListType Name(string membername)
        {
            // The comparison ignores case through ToUpper; for example "abc" finds "ABC". The
            // first match wins, even if the name appears more than once.
            if (membername == null) return (null);
            ProjectListType result = null;
            ProjectListTypes.ProjectListTypesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                result = enumerator.Current;
                if (result != null)
                {
                    if (result.Name != null)
                    {
                        if (result.Name.ToUpper().Equals(membername.ToUpper()))
                        {
                            return (result);
                        }
                    }
                }
            }
            return (null);
        }
        #endregion Name indexer and management

        #region EProjectListTypeType indexer
        /// <summary>
        /// Access to a specified member.
        /// </summary>
        public ProjectListType this[EProjectListType enumKey]
        {
            get
            {
                // Maps the enum to its fixed id and then uses the Guid indexer, with the same null
                // or throw behaviour.
                Guid id = ProjectListType.GetEnumID(enumKey);
                return this[id];
            }
        }
        #endregion EProjectListType indexer

        #region Overrides
        public override string ObjectType()
        {
            {
                return "ProjectListType";
            }
        }
        internal override string IdentificationColumn()
        {
            return ("ID");
        }
        internal override bool IsSsoMember()
        {
            return (false);
        }
        internal override bool MultipleParentType()
        {
            //just told the core is a mutilparent typed object (also the DataProviders get this information
            return true;
        }
        internal override bool CheckoutEnabled()
        {
            return false;
        }

        protected internal override DataObjectBase CreateMember(DataRow dr)
        {
            // new Guid throws FormatException when the id column holds text that is not a GUID.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());
            ProjectListType newMember = this.Root().Factory.CreateProjectListType(id, this, IsReadOnly);
            // Refreshes from the row only when the factory gave back an object that is neither
            // valid nor checked out, so a cached, already loaded member keeps its state.
            if (newMember != null && !(newMember.IsValid || newMember.IsCheckedout))
            {
                newMember.Refresh(dr);
            }
            // Status setup errors are swallowed; if newMember is null, the resulting
            // NullReferenceException is swallowed too and null is returned.
            try
            {
                EObjectStatus status = default(EObjectStatus);
                newMember.InitStatus(status, false);
                newMember.PostInitialize();
            }
            catch (Exception)
            {
            }
            return newMember;
        }
        #endregion Overrides

        public class ProjectListTypesEnumerator
        {
            IEnumerator baseEnumerator;
            public ProjectListTypesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return (baseEnumerator.MoveNext());
            }
            public ProjectListType Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (ProjectListType)((System.Collections.DictionaryEntry)obj).Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        public ProjectListType this[int Index]
        {
            get
            {
                int i = -1;
                ProjectListType result = null;
                if (m_orderlist == null)
                {
                    ProjectListTypes.ProjectListTypesEnumerator enumerator = GetEnumerator();
                    while (enumerator.MoveNext())
                    {
                        i++;
                        result = enumerator.Current;
                        if (i == Index)
                        {
                            return result;
                        }
                    }
                }
                else
                {
                    // When the index is past the known order, members not yet in the order list
                    // are appended at the end so it can reach them.
                    if (Index >= m_orderlist.Count)
                    {
                        DataObjectBase obj;
                        Guid id;
                        foreach (System.Collections.DictionaryEntry entry in m_diction)
                        {
                            obj = (DataObjectBase)entry.Value;
                            id = obj.Identification();
                            if (!(m_orderlist.ContainsValue(id)))
                            {
                                m_orderlist.Add(m_orderlist.Count, obj.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        // The position gives an id, which then goes through the Guid indexer and
                        // its missing-member rule.
                        Guid id = m_orderlist[Index];
                        return this[id];
                    }
                }
                return null;
            }
        }
        public ProjectListType Add()
        {
            // Creates a member with a fresh random id.
            return Add(System.Guid.NewGuid());
        }
        public ProjectListType Add(System.Guid id)
        {
            OnAccess();
            ProjectListType result = null;
            if (!this.IsReadOnly)
            {
                ProjectListType newdataObjectmember = this.Root().Factory.CreateProjectListType(id, this, IsReadOnly);
                if (newdataObjectmember != null)
                {
                    // A new member starts as new and valid, so the next Update inserts it.
                    newdataObjectmember.InitStatus(EObjectStatus.New, true);
                    newdataObjectmember.PostInitialize();
                    this.AddMemberToCollection(newdataObjectmember);
                    result = newdataObjectmember;
                }
                // else if the identifying attribute is not unique the member allready exists and is returned.
            }
            else
            {
                // A read-only collection, such as one returned by RummageTrashcan, always throws
                // here.
                throw (new CollectionIsReadOnlyException(this.ObjectType()));
            }
            return result;
        }
    }
    #endregion ProjectListTypes class
}
