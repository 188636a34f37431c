namespace AlnoLix.Tree
{
    using System;
    using AlnoLix.Tools;
    using AlnoLix.Tools.Log;
    using System.Data;
    using System.Collections;
    using AlnoLix.ServerAPI.Database;

    /// <summary>
    /// Contains all members of type ProjectTask.
    /// </summary>
    public class ProjectTasks : DataCollectionBase
    {
        #region Constructors
        /// <summary>
        /// Constructor used to instantiate class
        /// </summary>
        /// <param name="Parent">DataObjectBase type, which will be parent of </param>
        /// <param name="ReadOnly">Information, if collection can upload data from database and can make additional operations</param>
        protected internal ProjectTasks(DataObjectBase Parent, bool ReadOnly)
            : base(Parent, ReadOnly)
        {
        }
		#endregion

        #region Indexers
        /// <summary>
        /// Looks the member up by its identifier. When nothing is found it returns null, unless the
        /// root is set to make indexers throw.
        /// </summary>
        public ProjectTask this[System.Guid key]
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
                return (ProjectTask)obj;
            }
        }
        /// <summary>
        /// Positional access. With no order list it walks the enumeration and stops at Index. With
        /// an order list, positions follow that list, so the result can differ from enumeration
        /// order.
        /// </summary>
        public ProjectTask this[int Index]
        {
            get
            {
                int i = -1;
                ProjectTask ret = null;
                if (m_orderlist == null)
                {
                    ProjectTasksEnumerator myEnumerator = GetEnumerator();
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
                    // Any member present in the dictionary but missing from the order list is
                    // appended at the end. This gives each one a position before the bounds check
                    // below. For example, with 3 ordered keys and 2 unlisted members, positions 3
                    // and 4 are assigned.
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
                    // A negative Index or one past the end returns null here and does not throw.
                    if (Index < m_orderlist.Count)
                    {
                        System.Guid key = m_orderlist[Index];
                        // This goes through the key indexer, so a listed key that is missing from
                        // the dictionary may throw, depending on IndexerThrowsException.
                        return this[key];
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// Gets the enumerator on the ProjectTasks collection.
        /// </summary>
        /// <returns>ProjectTasksEnumerator.</returns>
        public ProjectTasksEnumerator GetEnumerator()
        {
            CheckTimeStamp();
            OnAccess();
            return new ProjectTasksEnumerator(base.GetEnumerator());
        }
        /// <summary>
        /// Rummages the trashcan.
        /// </summary>
        public ProjectTasks RummageTrashcan()
        {
            // Returns a separate read-only collection that holds deleted members. It returns null
            // rather than an empty collection when nothing is found.
            CheckTimeStamp();
            OnAccess();

            // The trash collection has no parent. It takes the root and the where clause from this
            // collection, so a refresh runs against the same criteria.
            ProjectTasks ret = new ProjectTasks(null, true);
            ret.m_isTrash = true;
            ret.Root(Root());
            ret.m_WhereClause = m_WhereClause;

            foreach (object obj in m_trashcan)
            {
                ProjectTask tmp = (ProjectTask)((DictionaryEntry)obj).Value;
                if (tmp != null)
                {
                    ret.m_diction.Add(tmp.Identification(), tmp);
                }
            }
            // Only when the cached trashcan yields nothing is the database queried. Whatever it
            // returns is cached back into m_trashcan for later calls.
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
                    // A failed reload is logged and swallowed, so the caller sees null instead of
                    // an exception.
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
        /// Returns a ProjectTask instance with given member name.
        /// </summary>
        /// <param name="memberName">Member name</param>
        /// <returns>Type ProjectTask, casted as DataObjectBase</returns>
        public ProjectTask this[string memberName]
        {
            get
            {
                CheckTimeStamp();
                OnAccess();
                // The name match ignores case, and the first match in enumeration order wins when
                // names repeat.
                ProjectTask i = Name(memberName);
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
        /// Determines whether this instance of ProjectTask contains the name.
        /// </summary>
        /// <param name="name">The name.</param>
        /// <returns>
        /// 	<c>true</c> if the specified name contains name; otherwise, <c>false</c>.
        /// </returns>
        public bool ContainsName(string name)
        {
            // Uses the same case-insensitive scan as the name indexer, so it costs a full
            // enumeration per call.
            return !(Name(name) == null);
        }
        /// <summary>
        /// Gets object with given name.
        /// </summary>
        /// <param name="membername">Name of member</param>
        /// <returns>Type ProjectTask</returns>
        private ProjectTask Name(string membername)
        {
            if (membername == null)
            {
                return null;
            }
            ProjectTask tmp = null;
            ProjectTasksEnumerator myEnumerator = GetEnumerator();
            while (myEnumerator.MoveNext())
            {
                tmp = myEnumerator.Current;
                // Members with a null Name never match. Both sides are upper-cased with the
                // current culture before comparing.
                if (tmp != null && tmp.Name != null && tmp.Name.ToUpper().Equals(membername.ToUpper()))
                {
                    return tmp;
                }
            }
            return null;
        }
        /// <summary>
        /// Returns String "ProjectTask"
        /// </summary>
        /// <returns>Returns String "ProjectTask"</returns>
        public override string ObjectType()
        {
            return "ProjectTask";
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
        /// for NETAlnoLix.Tree.ProjectTask returns ture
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
            // The identification column value must parse as a Guid. A malformed value throws here,
            // before any member is created.
            Guid id = new Guid(dr[IdentificationColumn()].ToString());

            ProjectTask tmp = Root().Factory.CreateProjectTask(id, this, IsReadOnly);
            // Row data is applied only to members the factory returns as not yet valid and not
            // checked out. This avoids overwriting loaded or checked-out state.
            if (tmp != null && !tmp.IsValid && !tmp.IsCheckedout)
            {
                tmp.Refresh(dr);
            }
            try
            {
                // If the row has no readable StampStatus, the status and post-initialization steps
                // are skipped silently. The member is still returned.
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
        /// Creates the new member of type ProjectTask
        /// </summary>
        public ProjectTask Add()
        {
            return Add(System.Guid.NewGuid());
        }
        /// <summary>
        /// Creates the new member of type ProjectTask
        /// </summary>
        public ProjectTask Add(Guid id)
        {
            // Add throws on a read-only collection. It returns null only if the factory yields no
            // object.
            OnAccess();
            ProjectTask t = null;
            if (!IsReadOnly)
            {
                ProjectTask tmp = Root().Factory.CreateProjectTask(id, this, IsReadOnly);
                if (tmp != null)
                {
                    // The member is marked Inserted before its project link is set. It is linked
                    // to this collection's parent project before being added.
                    tmp.InitStatus(EObjectStatus.New, true);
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

        #region Enumerator

        /// <summary>
        /// This clas is used to to enumerate items in NETAlnoLix.Tree.ProjectTasks
        /// </summary>
        public class ProjectTasksEnumerator
        {
            private IEnumerator baseEnumerator;
            /// <summary>
            /// Used to instantiate instance of ProjectTasksEnumerator
            /// </summary>
            public ProjectTasksEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            /// <summary>
            /// Move to next item in ProjectTasks
            /// </summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            /// <summary>
            /// Gets the ProjectTask
            /// </summary>
            public ProjectTask Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    // Base enumeration yields DictionaryEntry items, and Current returns the
                    // entry's value cast to the member type.
                    return (ProjectTask)((DictionaryEntry)obj).Value;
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
