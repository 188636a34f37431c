/*
 * Keeps the stored versions of one object in a hashtable keyed by version number. Init records the
 * root and parent, then fills the collection only if it is empty, using the history rows the
 * root's data layer returns for the parent's type and identifier. Each row passes through the
 * root's factory and RefreshStamp before being added under its StampVersion. Position, timestamp
 * and version lookups each run a linear pass with the typed enumerator.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Collection class for ModelSubcubeStep obejcts history.
    /// </summary>
    public class ModelSubcubeStepHistories : DictionaryBase
    {      
        /// <summary>
        /// Holds this instance as an IDictionary because DictionaryBase exposes Add and Contains
        /// only through explicit interface members; these calls land in the inner Hashtable.
        /// </summary>
        private IDictionary m_diction;
        Root m_Root;
        DataObjectBase m_Parent;   

        #region Construction
        internal ModelSubcubeStepHistories()
        {
            m_diction = this;
        }
        #endregion

        #region Methods
        /// <summary>
        /// Check if the hashtable contains the PrimaryKey.
        /// </summary>
        public bool Contains(long key)
        {
            // Keys outside the int range are rejected before the cast; otherwise an unchecked cast
            // would fold 4294967297 to 1 and could report a match for version 1.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        public void Clear()
		{
			
		}
        #endregion
  
        #region Construction      
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;

            // Passing null keeps the parent set by an earlier call.
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            
            InitializeCollection();
        }

        protected virtual bool InitializeCollection()
        {
            // The empty check makes repeated Init calls harmless: no second query and no duplicate
            // keys. It returns true only when it went to the database.
            if (Count == 0)
            {
                GetMembers();
                return true;
            }

            return false;
        }

        private void GetMembers()
        {
            try
            {
                // Guid.ToString yields lower-case hex, so ToUpper sends the identifier to the data
                // layer in upper case.
                DataTable table = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                foreach (DataRow dr in table.Rows)
                {
                    ModelSubcubeStepHistory obj = CreateMember(dr);
                    // A null from the factory drops that row silently.
                    if (obj != null)
                    {
                        AddMemberToCollection(obj);
                    }
                }
            }
            catch (Exception exc)
            {
                throw exc;
            }
        }
		
		/// <summary>
		/// Entries are keyed by StampVersion; a repeated version makes Hashtable.Add throw
		/// ArgumentException.
		/// </summary>
		internal void AddMemberToCollection(ModelSubcubeStepHistory Obj)
		{
			// Add the newly created DataObjectBase to the underlying hashtable
            m_diction.Add(Obj.StampVersion, Obj);
		}
        #endregion Construction

        #region Properties

        /// <summary>
        /// Access ModelSubcubeStep by position within the ordered list.
        /// </summary>
        public ModelSubcubeStepHistory this[int index]
        {
            get
            {
                // The counter begins at -1 so index 0 selects the first entry visited; an index
                // equal to Count, such as 2 with two entries, or a negative one, falls through to
                // null. Order is the Hashtable's enumeration order, not version order.
                int count = -1;
                ModelSubcubeStepHistory tempObj = null;

                ModelSubcubeStepHistoriesEnumerator tempEnum = GetEnumerator();
                while (tempEnum.MoveNext())
                {
                    count++;
                    tempObj = tempEnum.Current;
                    if (count == index)
                        return tempObj;
                }
                return null;
            }
        }

        /// <summary>.
        /// Get iterator.
        /// </summary>
        ModelSubcubeStepHistoriesEnumerator GetEnumerator()
        {
            return new ModelSubcubeStepHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Access ModelSubcubeStepHistory by time stamp.
        /// </summary>
        public ModelSubcubeStepHistory this[DateTime Index]
        {
            get
            {
                return this.TimeStamp(Index);
            }
        }

        /// <summary>
        /// Get the object corresponding to the time stamp - null if not found.
        /// </summary>
        private ModelSubcubeStepHistory TimeStamp(DateTime TimeStamp)
        {
            ModelSubcubeStepHistory tempObj = null;

            ModelSubcubeStepHistoriesEnumerator tempEnum = GetEnumerator();

            while (tempEnum.MoveNext())
            {
                tempObj = tempEnum.Current;
                if (tempObj != null)
                {
                    // The timestamp must equal StampTime to the tick; the first match found is
                    // returned.
                    if (tempObj.StampTime.Equals(TimeStamp))
                        return tempObj;
                }
            }

            return null;
        }
       
        /// <summary>
        /// Get the history corresponding to the specified version - null if not found.
        /// </summary>
        public ModelSubcubeStepHistory GetHistoryByVersion(int Version)
        {
            ModelSubcubeStepHistory tempObj = null;

            ModelSubcubeStepHistoriesEnumerator tempEnum = GetEnumerator();

            while (tempEnum.MoveNext())
            {
                tempObj = tempEnum.Current;
            
                // Compares StampVersion on each entry in turn instead of using the hashtable key.
                if (tempObj.StampVersion == Version)
                    return tempObj;
            }

            return null;
        }

        #endregion

        #region Enumerator

        public class ModelSubcubeStepHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public ModelSubcubeStepHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ModelSubcubeStepHistory Current
            {
                get
                {
                    object TempObj = baseEnumerator.Current;
                    // Each item from the base enumerator is a boxed DictionaryEntry whose Value
                    // holds the history object.
                    return (ModelSubcubeStepHistory)((DictionaryEntry)TempObj).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion
   
        #region Refresh

		protected internal ModelSubcubeStepHistory CreateMember(DataRow dr)
		{
			ModelSubcubeStepHistory tempObj =  m_Root.Factory.CreateModelSubcubeStepHistory(m_Root, m_Parent);
            if (tempObj != null)
            {
                // The row carries stamp information only; RefreshStamp takes it and the data
                // fields are left uncopied.
                tempObj.RefreshStamp(dr);
            }

			return  tempObj;
		}
        #endregion
    }
}
