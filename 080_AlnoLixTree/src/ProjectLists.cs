namespace AlnoLix.Tree
{
    using System;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using System.Data;
    using System.Collections;
    using AlnoLix.ServerAPI.Database;

    /// <summary>
    /// Contains all members of type ProjectList.
    /// </summary>
    public class ProjectLists : DataCollectionBase
    {
        #region Constructors
        /// <summary>
        /// Constructor used to instantiate class
        /// </summary>
        /// <param name="Parent">DataObjectBase type, which will be parent of </param>
        /// <param name="ReadOnly">Information, if collection can upload data from database and can make additional operations</param>
        protected internal ProjectLists(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
		#endregion

        #region Indexers
        /// <summary>
        /// Returns null for an unknown key, unless the root makes indexers throw.
        /// </summary>
        public ProjectList this[System.Guid key]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                object obj = m_diction[key];
                if (obj == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                }
                return (ProjectList)obj;
            }
        }
        /// <summary>
        /// Positional access follows the order list when there is one, and appends unlisted
        /// dictionary members before the bounds check. Otherwise it counts through the enumeration.
        /// An out-of-range index returns null.
        /// </summary>
        public ProjectList this[int Index]
        {
            get
            {
                int i = -1;
                ProjectList ret = null;
                if (m_orderlist == null)
                {
                    ProjectListsEnumerator myEnumerator = GetEnumerator();
                    while (myEnumerator.MoveNext())
                    {
                        i++;
                        ret = myEnumerator.Current;
                        if (i == Index)
                        {
                            return ret;
                        }
                    }
                }
                else
                {
                    if (Index >= m_orderlist.Count)
                    {
                        foreach (DictionaryEntry entry in m_diction)
                        {
                            DataObjectBase dataObject = (DataObjectBase)entry.Value;
                            System.Guid key = dataObject.Identification();
                            if (!m_orderlist.ContainsValue(key))
                            {
                                m_orderlist.Add(m_orderlist.Count, dataObject.Identification());
                            }
                        }
                    }
                    if (Index < m_orderlist.Count)
                    {
                        System.Guid key = m_orderlist[Index];
                        return this[key];
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// Gets the enumerator on the ProjectLists collection.
        /// </summary>
        /// <returns>ProjectListsEnumerator.</returns>
        public ProjectListsEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ProjectListsEnumerator(base.GetEnumerator());
        }
        /// <summary>
        /// Rummages the trashcan.
        /// </summary>
        public ProjectLists RummageTrashcan()
        {
            // Deleted lists come back in a read-only, parentless collection that shares the root
            // and where clause. The result is null when none exist.
            CheckTimeStamp();
            OnAccess();

            ProjectLists ret = new ProjectLists(null, true);
            ret.m_isTrash = true;
            ret.Root(Root());
            ret.m_WhereClause = m_WhereClause;

            foreach (object obj in m_trashcan)
            {
                ProjectList tmp = (ProjectList)((DictionaryEntry)obj).Value;
                if (tmp != null)
                {
                    ret.m_diction.Add(tmp.Identification(), tmp);
                }
            }
            // The database is queried only if the cached trashcan is empty. Loaded members are
            // cached back, and errors are logged and swallowed.
            if (ret.Count == 0)
            {
                try
                {
                    ret.Refresh(true);
                    foreach (DataObjectBase dataObject in ret)
                    {
                        m_trashcan[dataObject.Identification()] = dataObject;
                    }
                }
                catch (Exception ex)
                {
                    LOG.WriteError(ex);
                }
            }
            if (ret.Count == 0)
            {
                return null;
            }
            return ret;
        }
        /// <summary>
        /// Returns a ProjectList instance with given member name.
        /// </summary>
        /// <param name="memberName">Member name</param>
        /// <returns>Type ProjectList, casted as DataObjectBase</returns>
        public ProjectList this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                ProjectList i = Name(memberName);
                if (i == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
                }
                return i;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Determines whether this instance of ProjectList contains the name.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <returns>
        /// 	<c>true</c> if the specified name contains name; otherwise, <c>false</c>.
        /// </returns>
        public bool ContainsName(string name)
        {
            return !(Name(name) == null);
        }
        /// <summary>
        /// Gets object with given name.
        /// </summary>
        /// <param name="membername">Name of member</param>
        /// <returns>Type ProjectList</returns>
        private ProjectList Name(string membername)
        {
            if (membername == null)
            {
                return null;
            }
            ProjectList tmp = null;
            ProjectListsEnumerator myEnumerator = GetEnumerator();
            while (myEnumerator.MoveNext())
            {
                tmp = myEnumerator.Current;
                // The name compare is case-insensitive, ignores null names, and returns the first
                // match.
                if (tmp != null && tmp.Name != null && tmp.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return tmp;
                }
            }
            return null;
        }
        /// <summary>
        /// Returns String "ProjectList"
        /// </summary>
        /// <returns>Returns String "ProjectList"</returns>
        public override string ObjectType()
        {
            return "ProjectList";
        }
        /// <summary>
        /// Returns Name of Identificator column "ID"
        /// </summary>
        /// <returns>Returns name of Identificator column "ID"</returns>
        internal override string IdentificationColumn()
        {
            return "ID";
        }
        /// <summary>
        /// Determines whether this instance is sso member.
        /// </summary>
        /// <returns>
        ///     return false
        /// </returns>
        internal override bool IsSsoMember()
        {
            return false;
        }
        /// <summary>
        /// with some object types false, with some true
        /// </summary>
        internal override bool MultipleParentType()
        {
            return true;
        }
        /// <summary>
        /// for NETAlnoLix.Tree.ProjectList returns ture
        /// </summary>
        /// <returns>true</returns>
        internal override bool CheckoutEnabled()
        {
            return true;
        }
        internal Project Parent
        {
            get
            {
                return (Project)m_Parent;
            }
        }
        #endregion
        #region Routines for members
        /// <summary>
        /// The routine on the basis of the read file (dr) return the created object
        /// type DataObjectBase
        /// </summary>
        protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
        {
            // The ID and IDProjectListType columns must both parse as Guids, otherwise member
            // creation throws.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());

            ProjectList tmp = Root().Factory.CreateProjectList(id, new Guid(dr["IDProjectListType"].ToString()), this, IsReadOnly);
            // Row data is not applied to members that are already valid or checked out.
            if (tmp != null && !tmp.IsValid && !tmp.IsCheckedout)
            {
                tmp.Refresh(dr);
            }
            try
            {
                // A missing or unreadable StampStatus is ignored, and the member is returned
                // without status initialization.
                EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
                tmp.InitStatus(status, false);
                tmp.PostInitialize();
            }
            catch (Exception)
            {

            }

            return tmp;
        }
        /// <summary>
        /// Creates the new member of type ProjectList
        /// </summary>
        public ProjectList Add(System.Guid idIDProjectListType)
        {
            return Add(System.Guid.NewGuid(), idIDProjectListType);
        }
        /// <summary>
        /// Creates the new member of type ProjectList
        /// </summary>
        public ProjectList Add(Guid id, System.Guid idIDProjectListType)
        {
            OnAccess();
            ProjectList t = null;
            // On a read-only collection this throws. When the factory returns nothing, null is
            // returned.
            if (!IsReadOnly)
            {
                ProjectList tmp = Root().Factory.CreateProjectList(id, idIDProjectListType, this, IsReadOnly);
                if (tmp != null)
                {
                    tmp.InitStatus(EObjectStatus.New, true);
                    // The list type is set on the member as well as passed to the factory, before
                    // the project link and post-initialization.
                    tmp.ProjectListTypeID = idIDProjectListType;
                    tmp.IDProject = m_Parent.Identification();
                    tmp.PostInitialize();
                    AddMemberToCollection(tmp);
                    t = tmp;
                }
            }
            else
            {
                throw new CollectionIsReadOnlyException(ObjectType());
            }
            return t;
        }
        #endregion
        #region Routines for details
        /// <summary>
        /// Get objects with some specific OwnerID
        /// </summary>
        /// <param name="OwnerID"></param>
        public ProjectLists GetObjectsWithOwnerID(string OwnerID)
        {
            ProjectLists ret = Root().Factory.CreateProjectLists(m_Parent, IsReadOnly);
            // Single quotes are doubled because the owner id is placed inside a quoted literal in
            // the where clause. For example, O'Neil becomes O''Neil.
            string ownerId = OwnerID == null ? null : OwnerID.Replace("'", "''");
            // The existing clause is wrapped in parentheses, so its own "or" terms cannot escape
            // the added owner filter.
            ret.Init("(" + m_WhereClause + ") and (@@OwnerID='" + ownerId + "')");
            return ret;
        }

        #endregion

        #region Enumerator

        /// <summary>
        /// This clas is used to to enumerate items in NETAlnoLix.Tree.ProjectLists
        /// </summary>
        public class ProjectListsEnumerator
        {
            private IEnumerator baseEnumerator;
            /// <summary>
            /// Used to instantiate instance of ProjectListsEnumerator
            /// </summary>
            public ProjectListsEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            /// <summary>
            /// Move to next item in ProjectLists
            /// </summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            /// <summary>
            /// Gets the ProjectList
            /// </summary>
            public ProjectList Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (ProjectList)((DictionaryEntry)obj).Value;
                }
            }
            /// <summary>
            /// Resets the enumerator
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }

	    #endregion

    }
}
