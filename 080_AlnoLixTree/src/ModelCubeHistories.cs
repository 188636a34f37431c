/*
 * Holds the stored history versions of one model cube, keyed by StampVersion. Init keeps the Root
 * and parent. If nothing is loaded yet, GetMembers reads the parent's history rows through
 * SelectHistoryIDs and builds each into a ModelCubeHistory via CreateMember and the Root's
 * factory. The index, stamp time and version lookups each scan all entries in hashtable order.
 */
using AlnoLix.Tree;

namespace AlnoLix.Tree
{
	public class ModelCubeHistories : System.Collections.DictionaryBase
	{
	    /// <summary>
	    /// Refers to this object as IDictionary, because DictionaryBase implements Add and Contains
	    /// explicitly.
	    /// </summary>
	    private System.Collections.IDictionary m_diction;

		#region Methods
		
		internal ModelCubeHistories()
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
		/// Set only in Init; loading reads both.
		/// </summary>
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// Stores the Root and a non-null parent, then loads if empty. A null Parent keeps the
		/// parent already stored.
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
        /// Fills the collection only when Count is 0 and returns whether it did, so calling Init
        /// again adds nothing.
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
        /// One query and one entry per row; a repeated StampVersion raises ArgumentException from
        /// the hashtable, which is rethrown.
        /// </summary>
        private void GetMembers()
        {
            System.Data.DataTable dt;
            ModelCubeHistory ModelCubeHistoryTemp;
            try
            {
                // The parent's Identification is passed as upper-case text alongside its
                // ObjectType.
                dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    ModelCubeHistoryTemp = CreateMember(dr);
                    if (ModelCubeHistoryTemp != null)
                    {
                        AddMemberToCollection(ModelCubeHistoryTemp);
                    }
                }
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// Keys by StampVersion; duplicates throw.
        /// </summary>
        internal void AddMemberToCollection(ModelCubeHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
		#endregion // Initialize
		
		#region iEnumerator
        /// <summary>
        /// Walks the entries to the requested position, in hashtable order rather than version
        /// order. An index out of range returns null.
        /// </summary>
        public ModelCubeHistory this[int index]
        {
            get
            {
                int x = -1;
                ModelCubeHistory member;
                ModelCubeHistoriesEnumerator enumerator = GetEnumerator();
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
		/// Private typed enumerator; external enumeration uses the base one and yields
		/// DictionaryEntry items.
		/// </summary>
		private new ModelCubeHistoriesEnumerator GetEnumerator()
		{
			return new ModelCubeHistoriesEnumerator(base.GetEnumerator());
		}
    /// <summary>
    /// Exposes each hashtable Value as a ModelCubeHistory and forwards MoveNext and Reset.
    /// </summary>
    public class ModelCubeHistoriesEnumerator
    {
        System.Collections.IEnumerator baseEnumerator;

        public ModelCubeHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
        {
            this.baseEnumerator = baseEnum;
        }
        public bool MoveNext() { return baseEnumerator.MoveNext(); }
        public ModelCubeHistory Current
        {
            get
            {
                object current = baseEnumerator.Current;
                return (ModelCubeHistory)((System.Collections.DictionaryEntry)current).Value;
            }
        }
        public void Reset() { baseEnumerator.Reset(); }
    }
    
		#endregion // Enumerator
		#endregion //iEnumerator

		
        #region Indexers


        public ModelCubeHistory this[System.DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }

        /// <summary>
        /// Returns the first entry whose StampTime.Equals the argument, or null when there is no
        /// exact match.
        /// </summary>
        private ModelCubeHistory TimeStamp(System.DateTime TimeStamp)
        {
            ModelCubeHistory value = null;
            ModelCubeHistoriesEnumerator enumerator = GetEnumerator();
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
        /// Linear scan for a matching StampVersion; null when none matches.
        /// </summary>
        public ModelCubeHistory GetHistoryByVersion(int Version)
        {
            ModelCubeHistory value = null;
            ModelCubeHistoriesEnumerator enumerator = GetEnumerator();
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
        /// Gets a ModelCubeHistory from the Root's factory and fills its stamp data from the row;
        /// null is passed through.
        /// </summary>
        internal protected ModelCubeHistory CreateMember(System.Data.DataRow dr)
        {
            ModelCubeHistory value = m_Root.Factory.CreateModelCubeHistory(m_Root, m_Parent);
            if (value != null)
            {
                value.RefreshStamp(dr);
            }
            return value;
        } 
        #endregion
    }
}
