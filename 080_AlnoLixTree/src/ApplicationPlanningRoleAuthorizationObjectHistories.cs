/*
 * Holds the stored history versions of one parent data object, keyed by each version's
 * StampVersion. Init records the Root and the parent. While the collection is still empty,
 * GetMembers asks m_Root.Data.SelectHistoryIDs for the parent's history rows and turns each row
 * into a history object through CreateMember and the Root's factory. The lookups by position, by
 * stamp time and by version each walk the same typed enumerator over the underlying hashtable, so
 * every lookup is one linear pass in hashtable order. Until Init runs, the collection holds
 * nothing unless AddMemberToCollection is called directly.
 */
using AlnoLix.Tree;

namespace AlnoLix.Tree
{
	public class ApplicationPlanningRoleAuthorizationObjectHistories : System.Collections.DictionaryBase
	{
	    /// <summary>
	    /// The instance seen through its own IDictionary interface. DictionaryBase implements Add
	    /// and Contains explicitly, so the constructor points this field at the object itself to
	    /// reach them. Every entry lands in the base class's inner hashtable.
	    /// </summary>
	    private System.Collections.IDictionary m_diction;

		#region Methods
		
		internal ApplicationPlanningRoleAuthorizationObjectHistories()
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
		/// Set by Init and read by GetMembers and CreateMember, so loading needs Init to have
		/// supplied a Root first.
		/// </summary>
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// Stores the Root and, when one is given, the parent, then loads the parent's history if
		/// nothing is loaded yet. A null Parent keeps whatever m_Parent already held, so a repeated
		/// call may pass null and still load for the earlier parent.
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
        /// Loads only into an empty collection and reports whether it did. It returns true after
        /// calling GetMembers and false when entries already exist, so a second Init neither
        /// reloads nor duplicates entries.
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
        /// Runs one query for the parent and adds one history object per returned row. Entries are
        /// keyed by StampVersion and the hashtable refuses duplicate keys, so two rows yielding the
        /// same version make Add throw ArgumentException. That exception is rethrown out of Init.
        /// </summary>
        private void GetMembers()
        {
            System.Data.DataTable dt;
            ApplicationPlanningRoleAuthorizationObjectHistory ApplicationPlanningRoleAuthorizationObjectHistoryTemp;
            try
            {
                // The parent is named by its ObjectType and by its Identification rendered as an
                // upper-case string, so the key text passed to SelectHistoryIDs is always
                // upper-case.
                dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    ApplicationPlanningRoleAuthorizationObjectHistoryTemp = CreateMember(dr);
                    // The factory may return null; such rows are skipped rather than added.
                    if (ApplicationPlanningRoleAuthorizationObjectHistoryTemp != null)
                    {
                        AddMemberToCollection(ApplicationPlanningRoleAuthorizationObjectHistoryTemp);
                    }
                }
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Keys the entry by the history's StampVersion. Being internal, it can also be called from
        /// elsewhere in the assembly, and the same duplicate-key rule applies there.
        /// </summary>
        internal void AddMemberToCollection(ApplicationPlanningRoleAuthorizationObjectHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
		#endregion // Initialize
		
		#region iEnumerator
        /// <summary>
        /// Returns the entry at a position by walking the collection from the start, so each call
        /// costs up to Count steps. Positions follow hashtable order, not ascending StampVersion,
        /// so index 0 need not be the oldest version. A negative index, or one at or beyond Count,
        /// ends the walk with null.
        /// </summary>
        public ApplicationPlanningRoleAuthorizationObjectHistory this[int index]
        {
            get
            {
                // Starts at -1 so the first MoveNext raises it to 0; for example, index 2 matches
                // on the third pass.
                int x = -1;
                ApplicationPlanningRoleAuthorizationObjectHistory member;
                ApplicationPlanningRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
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
		/// Private and hiding the base method, so only code inside this class gets typed entries. A
		/// foreach from outside still uses DictionaryBase.GetEnumerator and receives
		/// DictionaryEntry items.
		/// </summary>
		private new ApplicationPlanningRoleAuthorizationObjectHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationPlanningRoleAuthorizationObjectHistoriesEnumerator(base.GetEnumerator());
		}
    /// <summary>
    /// Thin wrapper over the hashtable enumerator that hands out each DictionaryEntry's Value cast
    /// to the history type. MoveNext and Reset pass straight through, and the keys are never
    /// exposed.
    /// </summary>
    public class ApplicationPlanningRoleAuthorizationObjectHistoriesEnumerator
    {
        System.Collections.IEnumerator baseEnumerator;

        public ApplicationPlanningRoleAuthorizationObjectHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
        {
            this.baseEnumerator = baseEnum;
        }
        public bool MoveNext() { return baseEnumerator.MoveNext(); }
        public ApplicationPlanningRoleAuthorizationObjectHistory Current
        {
            get
            {
                object current = baseEnumerator.Current;
                return (ApplicationPlanningRoleAuthorizationObjectHistory)((System.Collections.DictionaryEntry)current).Value;
            }
        }
        public void Reset() { baseEnumerator.Reset(); }
    }
    
		#endregion // Enumerator
		#endregion //iEnumerator

		
        #region Indexers


        /// <summary>
        /// Looks up a history by its stamp time and returns null when no entry matches.
        /// </summary>
        public ApplicationPlanningRoleAuthorizationObjectHistory this[System.DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }

        /// <summary>
        /// Linear search for the first entry whose StampTime.Equals the argument, so only an exact
        /// match counts. If several entries share a time, the one met first in hashtable order
        /// wins.
        /// </summary>
        private ApplicationPlanningRoleAuthorizationObjectHistory TimeStamp(System.DateTime TimeStamp)
        {
            ApplicationPlanningRoleAuthorizationObjectHistory value = null;
            ApplicationPlanningRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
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
        /// Finds the entry with the given StampVersion by scanning the values rather than by key
        /// lookup, and returns null when none matches.
        /// </summary>
        public ApplicationPlanningRoleAuthorizationObjectHistory GetHistoryByVersion(int Version)
        {
            ApplicationPlanningRoleAuthorizationObjectHistory value = null;
            ApplicationPlanningRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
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
        /// Asks the Root's factory for a history object tied to m_Root and m_Parent, then fills its
        /// stamp data from the row with RefreshStamp. A null from the factory is passed back for
        /// GetMembers to skip.
        /// </summary>
        internal protected ApplicationPlanningRoleAuthorizationObjectHistory CreateMember(System.Data.DataRow dr)
        {
            ApplicationPlanningRoleAuthorizationObjectHistory value = m_Root.Factory.CreateApplicationPlanningRoleAuthorizationObjectHistory(m_Root, m_Parent);
            if (value != null)
            {
                value.RefreshStamp(dr);
            }
            return value;
        } 
        #endregion
    }
}
