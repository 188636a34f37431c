/*
 * Holds the history entries of one parent object, keyed by stamp version. Init stores the root and
 * parent, and GetMembers loads the parent's history rows only while the collection is still empty.
 * Each row is turned into an object by the root's factory and then added to the collection.
 * Entries can be read by position, by exact stamp time or by version. All three lookups walk the
 * same enumerator, which unwraps the inherited hashtable's entries into typed history objects.
 */
namespace AlnoLix.Tree 
{ 
	using System;
    using System.Collections;

    using System.Data;
    using System.Xml.Serialization;
    using System.Xml.Schema;
    using AlnoLix.ServerAPI;
    using AlnoLix.ServerAPI.Database;
    using AlnoLix.Tools;



    /// <summary>
    /// This class is a collection of all history objects for the requestes member
    /// </summary>
    public class ModelUserSettingHistories : System.Collections.DictionaryBase
    {
        /// <summary>
        /// Refers to this same instance, so adds and lookups go through the IDictionary view of the
        /// inherited hashtable.
        /// </summary>
        IDictionary m_diction;
        /// <summary>
        /// Supplies the data layer that selects the history rows and the factory that builds the
        /// objects; Init must set it before anything is loaded.
        /// </summary>
        Root m_Root;
        /// <summary>
        /// Object whose history is listed; its type and identification choose the rows.
        /// </summary>
        DataObjectBase m_Parent;

        #region Diction
        internal ModelUserSettingHistories()
        {
            m_diction = this;
        }

        /// <summary>
        /// The key is narrowed to int before the lookup, because a boxed long never equals a boxed
        /// int key. Out-of-range values return false instead of wrapping; 4294967297 would
        /// otherwise become 1.
        /// </summary>
        public bool Contains(long key)
        {
            return (key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key));
        }

        public void Clear()
        {
        }
        #endregion

        #region Initialization and refresh

        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            // A null Parent keeps whatever parent an earlier call stored.
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }

        protected virtual bool InitializeCollection()
        {
            // A collection that already has entries is not reloaded, so a second Init changes
            // nothing. An empty query result leaves it empty, and the next Init queries again.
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
                // Rows are chosen by the parent's object type and by its identification as an
                // upper-case string.
                DataTable IDs = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                ModelUserSettingHistory historyObject;
                foreach (DataRow dr in IDs.Rows)
                {
                    historyObject = CreateMember(dr);
                    // Rows for which the factory returns no object are skipped.
                    if (historyObject != null)
                    {
                        AddMemberToCollection(historyObject);
                    }
                }
            }
            catch (Exception exp)
            {
                throw exp;
            }
        }

        internal void AddMemberToCollection(ModelUserSettingHistory Obj)
        {
            // Entries are keyed by StampVersion, so a second entry with the same version makes Add
            // throw an ArgumentException.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Return a specified child by its index
        /// </summary>
        public ModelUserSettingHistory this[int index]
        {
            get
            {
                // Counts from zero while enumerating, so positions follow the hashtable's
                // enumeration order rather than version order. A negative or too-large index
                // returns null.
                int pos = -1;
                ModelUserSettingHistory d;
                ModelUserSettingHistoriesEnumerator enumerator = GetEnumerator();
                while (enumerator.MoveNext())
                {
                    pos++;
                    d = enumerator.Current;
                    if (pos == index)
                    {
                        return d;
                    }
                }

                return null;
            }
        }

        
        /// <summary>
        /// return all child member
        /// </summary>
        private ModelUserSettingHistoriesEnumerator GetEnumerator()
        {
            return new ModelUserSettingHistoriesEnumerator(base.GetEnumerator());
        }


        #endregion


        #region Timestamps
        public ModelUserSettingHistory this[DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }


        /// <summary>
        /// Linear scan using DateTime.Equals, which needs the same ticks; a time one tick off gives
        /// null.
        /// </summary>
        private ModelUserSettingHistory TimeStamp(DateTime TimeStamp)
        {
            ModelUserSettingHistory rv = null;

            ModelUserSettingHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                rv = enumerator.Current;
                if (rv != null)
                {
                    if (rv.StampTime.Equals(TimeStamp))
                    {
                        return rv;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Scans for the entry whose StampVersion matches; that same number is its dictionary key.
        /// </summary>
        public ModelUserSettingHistory GetHistoryByVersion(int Version)
        {
            ModelUserSettingHistory rv = null;

            ModelUserSettingHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                rv = enumerator.Current;
                if (rv.StampVersion == Version)
                {
                    return rv;
                }
            }

            return null;
        }

        #endregion

        #region Enumerator

        protected internal ModelUserSettingHistory CreateMember(DataRow dr)
        {
            ModelUserSettingHistory d;
            // The row goes to RefreshStamp before AddMemberToCollection keys the object by
            // StampVersion.
            d = m_Root.Factory.CreateModelUserSettingHistory(m_Root, m_Parent);
            if (d != null)
            {
                d.RefreshStamp(dr);
            }
            return d;
        }




        /// <summary>
        /// Class implementing enumerator around ModelUserSettingHistories

        /// </sumary>

        public class ModelUserSettingHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            /// <summary>
            /// Constructor

            /// </summary>
            public ModelUserSettingHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            #region IEnumerator Members

            /// <summary>
            /// Check if we can move

            /// </summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }

            /// <summary>
            /// Get current object

            /// </summary>
            public ModelUserSettingHistory Current
            {
                get
                {
                    // Each underlying item is a DictionaryEntry whose Value is the history object.
                    // Reading Current before MoveNext throws from the underlying enumerator.
                    DictionaryEntry o = (DictionaryEntry)baseEnumerator.Current;
                    return ((ModelUserSettingHistory)o.Value);
                }
            }

            /// <summary>
            /// Reset enuemrator

            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
            #endregion
        }
        #endregion
    }
}
