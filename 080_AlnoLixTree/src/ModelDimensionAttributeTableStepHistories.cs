/*
 * Holds the stored history versions of one parent, each under its StampVersion in DictionaryBase's
 * hashtable. Init saves the Root and parent, and on an empty collection GetMembers pulls the
 * parent's history rows from SelectHistoryIDs. Each row is turned into a
 * ModelDimensionAttributeTableStepHistory by CreateMember through the Root's factory. Lookups by
 * position, stamp time or version each make one pass over the entries in hashtable order.
 */
using System;
using System.Collections;
using AlnoLix.Tree;

namespace AlnoLix.Tree
{
    public class ModelDimensionAttributeTableStepHistories : DictionaryBase
	{
	    /// <summary>
	    /// This object cast to IDictionary, the only route to DictionaryBase's explicitly
	    /// implemented Add and Contains.
	    /// </summary>
	    private IDictionary m_diction;

		#region Methods
		
		internal ModelDimensionAttributeTableStepHistories()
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
		/// Written by Init, read by GetMembers and CreateMember; loading depends on the Root set
		/// here.
		/// </summary>
		private Root m_Root;
		private DataObjectBase m_Parent;

		/// <summary>
		/// Keeps the Root and a non-null parent, then loads the parent's history when the
		/// collection is empty. With a null Parent the earlier stored parent stays in use.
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
        /// Only an empty collection is loaded. The result is true if GetMembers ran and false if
        /// entries were already there, which stops a repeated Init from duplicating them.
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
        /// Queries once and adds an entry per row. Since StampVersion is the key, two rows with the
        /// same version cause an ArgumentException from the hashtable, and that exception is
        /// rethrown.
        /// </summary>
        private void GetMembers()
        {
            System.Data.DataTable dt;
            ModelDimensionAttributeTableStepHistory ModelDimensionAttributeTableStepHistoryTemp;
            try
            {
                // Upper-cases the string form of the parent's Identification before passing it
                // with the ObjectType.
                dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (System.Data.DataRow dr in dt.Rows)
                {
                    ModelDimensionAttributeTableStepHistoryTemp = CreateMember(dr);
                    // Skips rows for which the factory produced nothing.
                    if (ModelDimensionAttributeTableStepHistoryTemp != null)
                    {
                        AddMemberToCollection(ModelDimensionAttributeTableStepHistoryTemp);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }
        /// <summary>
        /// StampVersion is the key, so adding a version already held throws ArgumentException.
        /// </summary>
        internal void AddMemberToCollection(ModelDimensionAttributeTableStepHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
		#endregion // Initialize
		
		#region iEnumerator
        /// <summary>
        /// Finds the entry at a position by counting along the enumeration, so each call may take
        /// Count steps. The order is the hashtable's, not version order, and a position outside the
        /// range returns null.
        /// </summary>
        public ModelDimensionAttributeTableStepHistory this[int index]
        {
            get
            {
                // Begins at -1 so that the first entry counts as position 0.
                int x = -1;
                ModelDimensionAttributeTableStepHistory member;
                ModelDimensionAttributeTableStepHistoriesEnumerator enumerator = GetEnumerator();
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
		/// Private, so only members of this class see typed entries; enumerating from outside uses
		/// the base method and yields DictionaryEntry values.
		/// </summary>
		private new ModelDimensionAttributeTableStepHistoriesEnumerator GetEnumerator()
		{
			return new ModelDimensionAttributeTableStepHistoriesEnumerator(base.GetEnumerator());
		}
    /// <summary>
    /// Wraps the hashtable enumerator, casting each DictionaryEntry's Value to the step history
    /// type; MoveNext and Reset forward unchanged.
    /// </summary>
    public class ModelDimensionAttributeTableStepHistoriesEnumerator
    {
        IEnumerator baseEnumerator;

        public ModelDimensionAttributeTableStepHistoriesEnumerator(IEnumerator baseEnum)
        {
            this.baseEnumerator = baseEnum;
        }
        public bool MoveNext() { return baseEnumerator.MoveNext(); }
        public ModelDimensionAttributeTableStepHistory Current
        {
            get
            {
                object current = baseEnumerator.Current;
                return (ModelDimensionAttributeTableStepHistory)((DictionaryEntry)current).Value;
            }
        }
        public void Reset() { baseEnumerator.Reset(); }
    }
    
		#endregion // Enumerator
		#endregion //iEnumerator

		
        #region Indexers


        /// <summary>
        /// Looks up the history with this stamp time, or null.
        /// </summary>
        public ModelDimensionAttributeTableStepHistory this[System.DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }

        /// <summary>
        /// Returns the first entry in hashtable order whose StampTime.Equals the argument. Anything
        /// short of an exact match finds nothing.
        /// </summary>
        private ModelDimensionAttributeTableStepHistory TimeStamp(System.DateTime TimeStamp)
        {
            ModelDimensionAttributeTableStepHistory value = null;
            ModelDimensionAttributeTableStepHistoriesEnumerator enumerator = GetEnumerator();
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
        /// Scans for the entry whose StampVersion equals the argument and returns null when there
        /// is none.
        /// </summary>
        public ModelDimensionAttributeTableStepHistory GetHistoryByVersion(int Version)
        {
            ModelDimensionAttributeTableStepHistory value = null;
            ModelDimensionAttributeTableStepHistoriesEnumerator enumerator = GetEnumerator();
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
        /// Creates the history through the Root's factory for m_Root and m_Parent and loads its
        /// stamp data from the row; a null result goes back unchanged.
        /// </summary>
        internal protected ModelDimensionAttributeTableStepHistory CreateMember(System.Data.DataRow dr)
        {
            ModelDimensionAttributeTableStepHistory value = m_Root.Factory.CreateModelDimensionAttributeTableStepHistory(m_Root, m_Parent);
            if (value != null)
            {
                value.RefreshStamp(dr);
            }
            return value;
        } 
        #endregion
    }
}
