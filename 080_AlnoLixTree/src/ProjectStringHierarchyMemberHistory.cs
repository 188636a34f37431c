namespace AlnoLix.Tree
{
	using System;
	using System.Data;
	using System.Collections;

    using AlnoLix.ServerAPI.Database;
    using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Security.Authorization;
	using AlnoLix.ServerLibrary;
	using AlnoLix.Tools;

	using Database = AlnoLix.ServerAPI.Database;
	
	/// <summary>
    /// Historical state of a StringHierarchyMember at a specific point in time
	/// </summary>
    public class ProjectStringHierarchyMemberHistory : HistoryBase
	{
		// data members
        private System.Guid m_ID = System.Guid.Empty;
		/// <summary>
		/// Every field below is filled only by RefreshMember; the public getters load the row first
		/// when the object is not yet Loaded.
		/// </summary>
		private System.Guid m_IDProjectStringHierarchy = System.Guid.Empty;
		private string m_Name;
        private System.Guid m_IDParentStringHierarchyMember = System.Guid.Empty;
		private System.Guid m_IDProjectSharedString = System.Guid.Empty;
		private double m_ChildOrder;

        internal ProjectStringHierarchyMemberHistory(DataObjectBase Parent)
			: base(Parent)
        {
        }
		
		/// <summary>
		/// sets all the data members
		/// </summary>
		/// <param name="dr">datarow containing the member values</param>
		internal override void RefreshMember(System.Data.DataRow dr)
		{
            m_ID = DWConvertion.ToGuid(dr["ID"]);
			m_IDProjectStringHierarchy = DWConvertion.ToGuid(dr["IDProjectStringHierarchy"]);
			m_Name = (string)dr["Name"];
            // A null parent column marks a root member and is stored as Guid.Empty, so callers
            // test for Guid.Empty rather than null.
            if (!(dr["IDParentStringHierarchyMember"] is System.DBNull))
            {
                m_IDParentStringHierarchyMember = DWConvertion.ToGuid(dr["IDParentStringHierarchyMember"]);
            }
            else
            {
                m_IDParentStringHierarchyMember = System.Guid.Empty;
            }
			m_IDProjectSharedString = DWConvertion.ToGuid(dr["IDProjectSharedString"]);
			m_ChildOrder = System.Convert.ToDouble(dr["ChildOrder"]);
		}
		
        public Guid ID
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ID;
			}
		}
		
        public Guid IDProjectStringHierarchy
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectStringHierarchy;
			}
		}
		
		public string Name
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_Name;
			}
		}
		
        public Guid IDParentStringHierarchyMember
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDParentStringHierarchyMember;
			}
		}
		
        public Guid IDProjectSharedString
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_IDProjectSharedString;
			}
		}
		
		public double ChildOrder
		{
			get
			{
				if (!Loaded)
				{
					GetMembers();
				}
				return m_ChildOrder;
			}
		}	
    }

    /// <summary>
	/// Collection of ProjectRole history objects.
	/// </summary>
    public class ProjectRoleHistories : DictionaryBase
	{
        /// <summary>
        /// Points at this instance, so the Add and Contains calls below go through the
        /// DictionaryBase IDictionary interface, which keys on the boxed value.
        /// </summary>
        private System.Collections.IDictionary m_diction;
		private Root m_Root;
		private DataObjectBase m_Parent;

        internal ProjectRoleHistories()
        {
            m_diction = this;
        }
		
		/// <summary>
		/// chekcs if key existes in collection
		/// </summary>
		/// <param name="key">key</param>
		/// <returns>true - if key exisits</returns>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		/// <summary>
		/// Hides DictionaryBase.Clear with an empty body, so a call through this type never drops
		/// loaded histories.
		/// </summary>
		public new void Clear()
		{
		}

        /// <summary>
		/// Initialize the ProjectRole history objects collection.
		/// </summary>
		/// <param name="root">  tree root</param>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent != null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
		
		/// <summary>
		/// Initialize the read-only collection.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loads only into an empty collection, so a second Init call does not reload or
			// duplicate entries.
			if(this.Count == 0)
			{
				GetMembers();
				return true;
			}
			else
			{
				return false;
			}
		}
		
		/// <summary>
		/// Gets the ProjectRole history members of the parent object
		/// </summary>
		private void GetMembers()
		{
			try
			{
				//Get all values that will satisfy the search
				DataTable dtbl=m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				
				
				ProjectRoleHistory obj;
                foreach (DataRow dr in dtbl.Rows)
				{
					obj = CreateMember(dr);
					if (obj != null)
					{
						AddMemberToCollection(obj);
					}
				}
			}
			catch(Exception ex)
			{
				// Rethrowing with "throw ex" resets the stack trace to this line.
				throw ex;
			}
		}
		
		/// <summary>
		/// add history object to collection
		/// </summary>
        /// <param name="Obj">ProjectRoleHistory object</param>
        internal void AddMemberToCollection(ProjectRoleHistory Obj)
		{
			// Keyed by StampVersion; two rows with the same version make Hashtable.Add throw an
			// ArgumentException and stop the load.
			m_diction.Add(Obj.StampVersion, Obj);
		}
		
		/// <summary>
		/// the item at the position
		/// </summary>
		/// <param name="index">position in collection</param>
		/// <returns>ProjectRoleHistory object at index</returns>
        public ProjectRoleHistory this[int index]
		{
			get
			{
				//Check if Index is in range
				int i = -1;
				ProjectRoleHistory member = null;
				ProjectRoleHistoriesEnumerator en = GetEnumerator();
				while(en.MoveNext())
				{
					i++;
					member = en.Current;
					if(i == index)
					{
						return member;
					}
				}
				return null;
			}
		}

        /// <summary>
        /// Returns the ProjectRoleHistoriesEnumerator.
        /// </summary>
        /// <returns>ProjectRoleHistoriesEnumerator</returns>
        private ProjectRoleHistoriesEnumerator GetEnumerator()
        {
            return new ProjectRoleHistoriesEnumerator(base.GetEnumerator());
        }

		/// <summary>
		/// get history object from collection by time
		/// </summary>
		public ProjectRoleHistory this[System.DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}
		
		/// <summary>
		/// history object at time
		/// </summary>
		/// <param name="TimeStamp">time</param>
		/// <returns>ProjectRoleHistory object at the time</returns>
        private ProjectRoleHistory TimeStamp(DateTime TimeStamp)
		{
            ProjectRoleHistory member = null;
            ProjectRoleHistoriesEnumerator en = GetEnumerator();
			while(en.MoveNext())
			{
                member = en.Current;
                if (member != null)
				{
					if (member.StampTime.Equals(TimeStamp))
					{
						return member;
					}
				}
			}
			return null;
		}

        /// <summary>
		/// gets an history object by the version number form the list
		/// </summary>
		/// <param name="Version">Version Number</param>
		/// <returns>ProjectRoleHistory history object</returns>
        public ProjectRoleHistory GetHistoryByVersion(int Version)
		{
            ProjectRoleHistory member = null;
            ProjectRoleHistoriesEnumerator en = GetEnumerator();
			while(en.MoveNext())
			{
				member = en.Current;
				// Current is never null here, because CreateMember results are added only when not
				// null.
				if(member.StampVersion == Version)
				{
					return member;
				}
			}
			return null;
		}

		/// <summary>
		/// Factory method - creates a new ProjectRoleHistory history object.
		/// </summary>
		/// <param name="dr">datarow containing the member</param>
        /// <returns>ProjectRoleHistory</returns>
        protected internal ProjectRoleHistory CreateMember(DataRow dr)
		{
            // The factory may return null; the caller skips such rows.
            ProjectRoleHistory obj = m_Root.Factory.CreateProjectRoleHistory(m_Root, m_Parent);
			
			//Init data members
			if (obj != null)
			{	
				obj.RefreshStamp(dr);
			}
			return obj;
		}


        /// <summary>
        /// ProjectRoleHistory object enumerator.
        /// </summary>
        public class ProjectRoleHistoriesEnumerator
        {
            private System.Collections.IEnumerator baseEnumerator;

            /// <summary>
            /// ProjectRoleHistoriesEnumerator constructor.
            /// </summary>
            /// <param name="baseEnum"></param>
            public ProjectRoleHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary>
            /// Advances to the next element of the collection.
            /// </summary>
            /// <returns></returns>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Gets the current element in the collection.
            /// </summary>
            public ProjectRoleHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Each base entry is a DictionaryEntry, so the history is its Value.
                    return (ProjectRoleHistory)((System.Collections.DictionaryEntry)current).Value;
                }
            }

            /// <summary>
            /// Sets the enumerator to its initial position, which is before
            /// the first element in the collection.
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
