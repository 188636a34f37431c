using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;


// This file will be rewrited by generator. All changes made by hand will be lost.

namespace AlnoLix.Tree
{
    /// <summary>
    /// Collection of historic copies of ModelSetMember
    /// </summary>
    public class ModelSetMemberHistories : DictionaryBase
    {
        /// <summary>
        /// Members are keyed by StampVersion, so two rows with the same version make Dictionary.Add
        /// throw.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        internal ModelSetMemberHistories()
            : base()
        {
            m_diction = Dictionary;
        }

        #region Properties
        /// <summary>
        /// Returns true if collection contains the specific Object Type, resolved by TimeStamp.
        /// </summary>
        /// <param name="key"></param>
        public bool Contains(Int64 key)
        {
            return m_diction.Contains(key);
        }
        /// <summary>
        /// Clears the collection.
        /// </summary>
        public void Clear()
        {
        }
        #endregion
        #region Init
        /// <summary>
        /// Initialize collection.
        /// </summary>
        /// <param name="root">Instance of the transaction Root.</param>
        /// <param name="Parent">Parent of the collection.</param>
        public void Init(Root root, DataObjectBase Parent)
        {
            // A null Parent leaves m_Parent unchanged, and GetMembers then dereferences it.
            m_Root = root;
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }
        /// <summary>
        /// The collection is loaded through this function. If collection is not loaded, it will
        /// be loaded from database. If collection is already loaded, it will not be 
        /// reloaded from database.
        /// </summary>
        protected virtual bool InitializeCollection()
        {
            // History is loaded only while the collection is empty; a second Init with a filled
            // collection does not reload.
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
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                ModelSetMemberHistory history;
                foreach (DataRow myRow in dt.Rows)
                {
                    history = CreateMember(myRow);
                    if (history != null)
                    {
                        AddMemberToCollection(history);
                    }
                }
            }
            catch (Exception e)
            {
                // Rethrowing with "throw e" resets the exception's stack trace to this method.
                throw e;
            }
        }
        internal void AddMemberToCollection(ModelSetMemberHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }
        #endregion
        #region Indexers
        /// <summary>
        /// Returns a historic copy of the chosen ModelSetMember instance in this collection, depending on 
        /// the index-method of this collection-instance.
        /// </summary>
        /// <param name="index">Integer-index refering to an ID, or an ID. In the latter case the 
        /// collection is set to use ID based indexmode. This is default mode.</param>
        public ModelSetMemberHistory this[int index]
        {
            // Position follows the Hashtable's internal order, not version or time order.
            get
            {
                int pos = -1;
                ModelSetMemberHistory obj = null;
                ModelSetMemberHistoriesEnumerator enumerator = GetEnumerator();
                while (enumerator.MoveNext())
                {
                    pos++;
                    obj = enumerator.Current;
                    if (pos == index)
                    {
                        return obj;
                    }
                }
                return null;
            }
        }
        /// <summary>
        /// Return an enumerator that is meant for iterating over all instances of this 
        /// collection.
        /// </summary>
        private ModelSetMemberHistoriesEnumerator GetEnumerator()
        {
            return new ModelSetMemberHistoriesEnumerator(base.GetEnumerator());
        }

        /// <summary>
        /// Returns a historic copy of the chosen ModelSetMember instance in this collection, depending on 
        /// the index-method of this collection-instance.
        /// </summary>
        /// <param name="Index">DateTime index refering to a TimeStamp of the historic copy.</param>
        /// <returns></returns>
        public ModelSetMemberHistory this[DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }
        private ModelSetMemberHistory TimeStamp(DateTime TimeStamp)
        {
            ModelSetMemberHistory obj = null;
            ModelSetMemberHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                obj = enumerator.Current;
                if (obj != null)
                {
                    // Only an exact DateTime match counts, including ticks and Kind; the first
                    // match in enumeration order is returned.
                    if (obj.StampTime.Equals(TimeStamp))
                    {
                        return obj;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the item specified by the historical version.
        /// </summary>
        /// <param name="Version">The historical version that uniquely specifies a version number.</param>
        public ModelSetMemberHistory GetHistoryByVersion(int Version)
        {
            ModelSetMemberHistory obj = null;
            ModelSetMemberHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                obj = enumerator.Current;
                if (obj.StampVersion == Version)
                {
                    return obj;
                }
            }
            return null;
        }

        #endregion
        #region CreateMember
        /// <summary>
        /// Creating new Object in collection based on data row
        /// </summary>
        /// <param name="dr">Data row from where to collect data</param>
        /// <returns>Returns HistoricModelSetMember</returns>
        protected internal ModelSetMemberHistory CreateMember(DataRow dr)
        {
            // CreateMember fills only the stamp columns from the row; the full record comes from
            // the history object itself.
            ModelSetMemberHistory obj = m_Root.Factory.CreateModelSetMemberHistory(m_Root, m_Parent);
            if (obj != null)
            {
                obj.RefreshStamp(dr);
            }
            return obj;
        }
        #endregion
        #region Enumerator
        /// <summary>
        /// Class containing all members.
        /// </summary>
        public class ModelSetMemberHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            /// <summary>
            /// Constructor
            /// </summary>
            /// <param name="baseEnum">IEnumerator</param>
            public ModelSetMemberHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            /// <summary>
            /// Move to next element in collection.
            /// </summary>
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            /// <summary>
            /// Gets current element.
            /// <value></value>
            /// </summary>
            public ModelSetMemberHistory Current
            {
                get
                {
                    object obj = baseEnumerator.Current;
                    return (ModelSetMemberHistory)(((DictionaryEntry)obj).Value);
                }
            }
            /// <summary>
            /// Resets enumeration.
            /// </summary>
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion
    }
}
