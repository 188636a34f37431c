/*
 * Collects the stored history versions of one parent, keyed by StampVersion in DictionaryBase's
 * hashtable. Loading happens in Init: it keeps the Root and parent, and if the collection is empty
 * GetMembers queries SelectHistoryIDs for that parent. Each row is then built into a history
 * object by CreateMember through the Root's factory. Lookups by index, stamp time or version scan
 * all entries through the typed enumerator in hashtable order.
 */
using AlnoLix.Tree;

namespace AlnoLix.Tree
{
	public class ApplicationPlanningUserPermissionHistories : System.Collections.DictionaryBase
	{
	    /// <summary>
	    /// Self-reference typed as IDictionary, needed because DictionaryBase exposes Add and
	    /// Contains only through that interface.
	    /// </summary>
	    private System.Collections.IDictionary m_diction;

		#region Methods
		
		internal ApplicationPlanningUserPermissionHistories()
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
		/// Assigned in Init and needed by GetMembers and CreateMember; without a prior Init there
		/// is no Root to load through.
		/// </summary>
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// Saves the Root and any non-null parent, then loads once. A null Parent means the stored
		/// parent from an earlier call is used again.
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
        /// Guard against reloading: only an empty collection is filled. It returns true when
        /// GetMembers ran and false otherwise.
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
        /// Builds one entry per row returned for the parent. Two rows with the same StampVersion
        /// collide on the hashtable key, and the resulting ArgumentException is rethrown.
        /// </summary>
        private void GetMembers()
        {
            System.Data.DataTable dt;
            ApplicationPlanningUserPermissionHistory ApplicationPlanningUserPermissionHistoryTemp;
            try
            {
                // Identification is sent as an upper-case string together with the parent's
                // ObjectType.
                dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    ApplicationPlanningUserPermissionHistoryTemp = CreateMember(dr);
                    // A null from CreateMember means the row is dropped.
                    if (ApplicationPlanningUserPermissionHistoryTemp != null)
                    {
                        AddMemberToCollection(ApplicationPlanningUserPermissionHistoryTemp);
                    }
                }
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Adds under StampVersion; a version already present makes the hashtable throw
        /// ArgumentException.
        /// </summary>
        internal void AddMemberToCollection(ApplicationPlanningUserPermissionHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
		#endregion // Initialize
		
		#region iEnumerator
        /// <summary>
        /// Position lookup by walking entries from the start, so up to Count steps per call.
        /// Positions follow hashtable order rather than version order, and any position outside 0
        /// to Count-1 yields null.
        /// </summary>
        public ApplicationPlanningUserPermissionHistory this[int index]
        {
            get
            {
                // Set to -1 so the counter reads 0 on the first entry; for instance, index 0
                // returns on the first pass.
                int x = -1;
                ApplicationPlanningUserPermissionHistory member;
                ApplicationPlanningUserPermissionHistoriesEnumerator enumerator = GetEnumerator();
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
		/// Hides the base enumerator only inside this class; outside callers enumerating the
		/// collection still get DictionaryEntry values.
		/// </summary>
		private new ApplicationPlanningUserPermissionHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationPlanningUserPermissionHistoriesEnumerator(base.GetEnumerator());
		}
    /// <summary>
    /// Typed view of the hashtable enumerator: Current returns the entry's Value cast to the
    /// history type, and the other members forward directly.
    /// </summary>
    public class ApplicationPlanningUserPermissionHistoriesEnumerator
    {
        System.Collections.IEnumerator baseEnumerator;

        public ApplicationPlanningUserPermissionHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
        {
            this.baseEnumerator = baseEnum;
        }
        public bool MoveNext() { return baseEnumerator.MoveNext(); }
        public ApplicationPlanningUserPermissionHistory Current
        {
            get
            {
                object current = baseEnumerator.Current;
                return (ApplicationPlanningUserPermissionHistory)((System.Collections.DictionaryEntry)current).Value;
            }
        }
        public void Reset() { baseEnumerator.Reset(); }
    }
    
		#endregion // Enumerator
		#endregion //iEnumerator

		
        #region Indexers


        /// <summary>
        /// Time-based lookup that returns null when no history has exactly that stamp time.
        /// </summary>
        public ApplicationPlanningUserPermissionHistory this[System.DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }

        /// <summary>
        /// First entry, in hashtable order, whose StampTime.Equals the argument is returned;
        /// without an exact match the result is null.
        /// </summary>
        private ApplicationPlanningUserPermissionHistory TimeStamp(System.DateTime TimeStamp)
        {
            ApplicationPlanningUserPermissionHistory value = null;
            ApplicationPlanningUserPermissionHistoriesEnumerator enumerator = GetEnumerator();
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
        /// Compares each entry's StampVersion in turn and returns the match or null.
        /// </summary>
        public ApplicationPlanningUserPermissionHistory GetHistoryByVersion(int Version)
        {
            ApplicationPlanningUserPermissionHistory value = null;
            ApplicationPlanningUserPermissionHistoriesEnumerator enumerator = GetEnumerator();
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
        /// The Root's factory supplies a history bound to m_Root and m_Parent, and RefreshStamp
        /// loads its stamp data from the row. A null from the factory is handed back so the caller
        /// can skip it.
        /// </summary>
        internal protected ApplicationPlanningUserPermissionHistory CreateMember(System.Data.DataRow dr)
        {
            ApplicationPlanningUserPermissionHistory value = m_Root.Factory.CreateApplicationPlanningUserPermissionHistory(m_Root, m_Parent);
            if (value != null)
            {
                value.RefreshStamp(dr);
            }
            return value;
        } 
        #endregion
    }
}
