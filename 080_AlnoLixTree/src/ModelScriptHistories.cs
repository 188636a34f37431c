/*
 * Collects the stored versions of one object in a hashtable keyed by version number. Init binds
 * the root and parent and, while the collection is still empty, asks the root's data layer for the
 * parent's history rows. The root's factory turns each row into a history object, which takes only
 * its stamp information from the row and is added under its StampVersion. Lookups by position,
 * timestamp or version all walk the entries with the typed enumerator, so their cost grows with
 * the number of versions.
 */
using System;
using System.Data;
using System.Collections;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Collection class for ModelScript obejcts history.
    /// </summary>
    public class ModelScriptHistories : DictionaryBase
    {      
        /// <summary>
        /// Points at this instance through IDictionary because DictionaryBase implements Add and
        /// Contains only explicitly; calls through it reach the inner Hashtable.
        /// </summary>
        private IDictionary m_diction;
        Root m_Root;
        DataObjectBase m_Parent;   

        #region Construction
        internal ModelScriptHistories()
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
            // The range check guards the int cast: an unchecked cast would turn 4294967297 into 1
            // and could match a version that was never asked for.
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

            // A null Parent leaves the previously set parent in place instead of clearing it.
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            
            InitializeCollection();
        }

        protected virtual bool InitializeCollection()
        {
            // Loading only when empty means a second Init neither queries again nor re-adds
            // entries; the return value tells whether a load was attempted.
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
                // The parent's identifier is passed as upper-case text, since Guid.ToString
                // produces lower-case hex digits.
                DataTable table = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());

                foreach (DataRow dr in table.Rows)
                {
                    ModelScriptHistory obj = CreateMember(dr);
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
		/// Keys are StampVersion values, so two rows with the same version make Hashtable.Add throw
		/// ArgumentException.
		/// </summary>
		internal void AddMemberToCollection(ModelScriptHistory Obj)
		{
			// Add the newly created DataObjectBase to the underlying hashtable
            m_diction.Add(Obj.StampVersion, Obj);
		}
        #endregion Construction

        #region Properties

        /// <summary>
        /// Access ModelScript by position within the ordered list.
        /// </summary>
        public ModelScriptHistory this[int index]
        {
            get
            {
                // Counting starts at -1 so the first entry matches index 0; with three entries,
                // index 3 or any negative index ends the loop and yields null. Positions follow
                // the Hashtable's enumeration order, which is not tied to version order.
                int count = -1;
                ModelScriptHistory tempObj = null;

                ModelScriptHistoriesEnumerator tempEnum = GetEnumerator();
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
        ModelScriptHistoriesEnumerator GetEnumerator()
        {
            return new ModelScriptHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Access ModelScriptHistory by time stamp.
        /// </summary>
        public ModelScriptHistory this[DateTime Index]
        {
            get
            {
                return this.TimeStamp(Index);
            }
        }

        /// <summary>
        /// Get the object corresponding to the time stamp - null if not found.
        /// </summary>
        private ModelScriptHistory TimeStamp(DateTime TimeStamp)
        {
            ModelScriptHistory tempObj = null;

            ModelScriptHistoriesEnumerator tempEnum = GetEnumerator();

            while (tempEnum.MoveNext())
            {
                tempObj = tempEnum.Current;
                if (tempObj != null)
                {
                    // DateTime.Equals compares ticks, so only an exact match counts, and the first
                    // such entry met is returned.
                    if (tempObj.StampTime.Equals(TimeStamp))
                        return tempObj;
                }
            }

            return null;
        }
       
        /// <summary>
        /// Get the history corresponding to the specified version - null if not found.
        /// </summary>
        public ModelScriptHistory GetHistoryByVersion(int Version)
        {
            ModelScriptHistory tempObj = null;

            ModelScriptHistoriesEnumerator tempEnum = GetEnumerator();

            while (tempEnum.MoveNext())
            {
                tempObj = tempEnum.Current;
            
                // Scans the entries rather than looking up the key, comparing each StampVersion
                // with the requested version.
                if (tempObj.StampVersion == Version)
                    return tempObj;
            }

            return null;
        }

        #endregion

        #region Enumerator

        public class ModelScriptHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public ModelScriptHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            public ModelScriptHistory Current
            {
                get
                {
                    object TempObj = baseEnumerator.Current;
                    // The Hashtable enumerator yields DictionaryEntry values, so Current unboxes
                    // the entry and casts its Value to the history type.
                    return (ModelScriptHistory)((DictionaryEntry)TempObj).Value;
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion
   
        #region Refresh

		protected internal ModelScriptHistory CreateMember(DataRow dr)
		{
			ModelScriptHistory tempObj =  m_Root.Factory.CreateModelScriptHistory(m_Root, m_Parent);
            if (tempObj != null)
            {
                // Only RefreshStamp is applied to the row from SelectHistoryIDs; the data fields
                // are not copied here.
                tempObj.RefreshStamp(dr);
            }

			return  tempObj;
		}
        #endregion
    }
}
