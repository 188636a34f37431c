/*
 * Keeps the history versions of one parent object, one entry per StampVersion. Init stores the
 * Root and parent and, when the collection is empty, GetMembers fetches the parent's history rows
 * through m_Root.Data.SelectHistoryIDs. Each row becomes a history object via CreateMember and the
 * Root's factory. Position, time and version lookups all scan a typed enumerator over the inner
 * hashtable, so each is a single linear pass in hashtable order.
 */
using AlnoLix.Tree;

namespace AlnoLix.Tree
{
	public class ApplicationPlanningRolePermissionHistories : System.Collections.DictionaryBase
	{
	    /// <summary>
	    /// Points at the instance itself so the explicitly implemented IDictionary members Add and
	    /// Contains can be called. Entries are stored in DictionaryBase's inner hashtable.
	    /// </summary>
	    private System.Collections.IDictionary m_diction;

		#region Methods
		
		internal ApplicationPlanningRolePermissionHistories()
		{
			m_diction = this;
        }

		/// <summary>
		/// Keys are int stamp versions, so a long key is looked up as the matching int key.
		/// </summary>
		public bool Contains(long key)
		{

			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}
		
		public new void Clear()
		{

		}
		#endregion //Methods

		#region Initialize
		/// <summary>
		/// Filled by Init; GetMembers and CreateMember read them, so Init must supply a Root before
		/// anything loads.
		/// </summary>
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// Records the Root and, if non-null, the parent, then triggers a load when the collection
		/// is empty. Passing null for Parent leaves the previously stored parent in place.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent!= null)
			{
				m_Parent = Parent;
			}
			InitializeCollection();
		}
        /// <summary>
        /// Returns true after a load into an empty collection, false when entries already exist.
        /// This is what keeps repeated Init calls from adding the same versions again.
        /// </summary>
        protected virtual bool InitializeCollection()
        {
            if (Count == 0)
            {
                GetMembers();
                return true;
            }
            return false;
        }
        /// <summary>
        /// One query, one history object per row. Because keys are StampVersion values, a second
        /// row with the same version makes the hashtable's Add throw ArgumentException, which is
        /// rethrown to the Init caller.
        /// </summary>
        private void GetMembers()
        {
            System.Data.DataTable dt;
            ApplicationPlanningRolePermissionHistory ApplicationPlanningRolePermissionHistoryTemp;
            try
            {
                // The parent's Identification is converted to text and upper-cased before being
                // passed with its ObjectType.
                dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    ApplicationPlanningRolePermissionHistoryTemp = CreateMember(dr);
                    // Rows for which the factory returns null are left out of the collection.
                    if (ApplicationPlanningRolePermissionHistoryTemp != null)
                    {
                        AddMemberToCollection(ApplicationPlanningRolePermissionHistoryTemp);
                    }
                }
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Uses StampVersion as the key, so the duplicate-key ArgumentException applies to any
        /// internal caller as well.
        /// </summary>
        internal void AddMemberToCollection(ApplicationPlanningRolePermissionHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
		#endregion // Initialize
		
		#region iEnumerator
        /// <summary>
        /// Counts along the enumeration until the requested position is reached, costing up to
        /// Count steps per call. The order is the hashtable's, so position does not track version
        /// number. Out-of-range positions, including negative ones, return null.
        /// </summary>
        public ApplicationPlanningRolePermissionHistory this[int index]
        {
            get
            {
                // Begins below zero so that the first element is position 0; index 1 is therefore
                // matched on the second MoveNext.
                int x = -1;
                ApplicationPlanningRolePermissionHistory member;
                ApplicationPlanningRolePermissionHistoriesEnumerator enumerator = GetEnumerator();
                while (enumerator.MoveNext())
                {
                    x++;
                    member = enumerator.Current;
                    if (x == index)
                    {
                        return member;
                    }
                }
                return null;
            }
        }
		


		#region strongly typed enumerators
		/// <summary>
		/// Private, so code outside the class that enumerates the collection gets DictionaryEntry
		/// items from DictionaryBase instead of this typed wrapper.
		/// </summary>
		private new ApplicationPlanningRolePermissionHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationPlanningRolePermissionHistoriesEnumerator(base.GetEnumerator());
		}
    /// <summary>
    /// Casts the Value of each hashtable entry to the history type and forwards MoveNext and Reset
    /// unchanged.
    /// </summary>
    public class ApplicationPlanningRolePermissionHistoriesEnumerator
    {
        System.Collections.IEnumerator baseEnumerator;

        public ApplicationPlanningRolePermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
        {
            this.baseEnumerator = baseEnum;
        }
        public bool MoveNext() { return baseEnumerator.MoveNext(); }
        public ApplicationPlanningRolePermissionHistory Current
        {
            get
            {
                object current = baseEnumerator.Current;
                return (ApplicationPlanningRolePermissionHistory)((System.Collections.DictionaryEntry)current).Value;
            }
        }
        public void Reset() { baseEnumerator.Reset(); }
    }
    
		#endregion // Enumerator
		#endregion //iEnumerator

		
        #region Indexers


        /// <summary>
        /// Returns the history whose stamp time matches, or null.
        /// </summary>
        public ApplicationPlanningRolePermissionHistory this[System.DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }

        /// <summary>
        /// Scans the entries and returns the first whose StampTime.Equals the given time; a near
        /// but unequal time finds nothing. Ties go to whichever entry the hashtable yields first.
        /// </summary>
        private ApplicationPlanningRolePermissionHistory TimeStamp(System.DateTime TimeStamp)
        {
            ApplicationPlanningRolePermissionHistory value = null;
            ApplicationPlanningRolePermissionHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                value = enumerator.Current;
                if (value != null)
                {
                    if (value.StampTime.Equals(TimeStamp))
                    {
                        return value;
                    }
                }
            }
            return null;
        }
        
        /// <summary>
        /// Linear scan comparing each value's StampVersion with the argument; null when nothing
        /// matches.
        /// </summary>
        public ApplicationPlanningRolePermissionHistory GetHistoryByVersion(int Version)
        {
            ApplicationPlanningRolePermissionHistory value = null;
            ApplicationPlanningRolePermissionHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                value = enumerator.Current;
                if (value.StampVersion == Version)
                {
                    return value;
                }
            }
            return null;
        }
        #endregion

        #region Factory Methods
        /// <summary>
        /// Creates the history object through the Root's factory for m_Root and m_Parent and loads
        /// its stamp fields from the row. A null result is returned unchanged.
        /// </summary>
        internal protected ApplicationPlanningRolePermissionHistory CreateMember(System.Data.DataRow dr)
        {
            ApplicationPlanningRolePermissionHistory value = m_Root.Factory.CreateApplicationPlanningRolePermissionHistory(m_Root, m_Parent);
            if (value != null)
            {
                value.RefreshStamp(dr);
            }
            return value;
        } 
        #endregion
    }
}
