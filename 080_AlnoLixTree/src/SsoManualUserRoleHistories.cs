/*
 * Keyed collection of SsoManualUserRoleHistory entries, keyed by StampVersion. Init stores the
 * root and parent, then InitializeCollection runs GetMembers only while the collection is empty.
 * GetMembers asks Data.SelectHistoryIDs for the parent's type and upper-case id and builds one
 * entry per row through the factory and RefreshStamp. Lookups by position, timestamp or version
 * all walk the dictionary enumerator linearly, so Init must come before any lookup.
 */
using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
	public class SsoManualUserRoleHistories : DictionaryBase
	{
        #region Internal
        internal SsoManualUserRoleHistories()
        {
            // m_diction is the DictionaryBase's own IDictionary view, so Add and Contains go
            // through the base storage.
            m_diction = this;
        }
        #endregion

        #region public methods and properties
        /// <summary>
        /// Boolean method that returns true if collection contains item with given key (stamp version)
        /// </summary>
        /// <param name="key">Stamp version</param>
        public bool Contains(long key)
        {
            // Keys are int stamp versions, so a long key is looked up as the matching int key.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        /// <summary>
        /// Clear method not yet supported
        /// </summary>
        public void Clear()
        {
        }
        #endregion

        #region private members

        /// <summary>
        /// Initiate the collection
        /// </summary>
        private void GetMembers()
        {
            try
            {
                // The parent id is passed as an upper-case string; m_Root and m_Parent must
                // already be set by Init, or this dereference fails.
                DataTable dt = m_Root.Data.SelectHistoryIDs(
                    m_Parent.ObjectType(),
                    m_Parent.Identification().ToString().ToUpper());
                SsoManualUserRoleHistory historyObj;
                foreach (DataRow dr in dt.Rows)
                {
                    historyObj = CreateMember(dr);
                    // Rows for which the factory returns null are skipped rather than added.
                    if (historyObj != null)
                    {
                        AddMemberToCollection(historyObj);
                    }
                }
            }
            catch (Exception e)
            {
                throw e;
            }
        }

        internal void AddMemberToCollection(SsoManualUserRoleHistory Obj)
        {
            // Keyed by StampVersion; adding a second entry with the same version throws
            // ArgumentException from the underlying hashtable.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Position follows the dictionary's enumeration order, not version order; an index out of
        /// range, negative included, returns null, e.g. with three entries, index 3 gives null.
        /// </summary>
        public SsoManualUserRoleHistory this[int index]
        {
            get
            {
                int i = -1;
                SsoManualUserRoleHistory member = null;
                SsoManualUserRoleHistories.SsoManualUserRoleHistoriesEnumerator enumer = GetEnumerator();
                while (enumer.MoveNext())
                {
                    i = i + 1;
                    member = enumer.Current;
                    if (i == index)
                    {
                        return (member);
                    }
                }               
                return (null);
            }
        }

        private SsoManualUserRoleHistoriesEnumerator GetEnumerator()
        {
            return new SsoManualUserRoleHistories.SsoManualUserRoleHistoriesEnumerator(base.GetEnumerator());
        }


        public SsoManualUserRoleHistory this[DateTime Index]
        {
            get
            {
                return (TimeStamp(Index));
            }
        }

        private SsoManualUserRoleHistory TimeStamp(DateTime TimeStamp)
        {
            SsoManualUserRoleHistory member = null;
            SsoManualUserRoleHistories.SsoManualUserRoleHistoriesEnumerator enumer = GetEnumerator();
            while (enumer.MoveNext())
            {
                member = enumer.Current;
                if (member != null)
                {
                    // DateTime.Equals needs an exact tick match, so a time that differs by any
                    // fraction returns null.
                    if (member.StampTime.Equals(TimeStamp))
                    {
                        return (member);
                    }
                }
            }

            return (null);
        }

        /// <summary>
        /// Linear scan that returns the first entry whose StampVersion equals Version, or null if
        /// none does.
        /// </summary>
        public SsoManualUserRoleHistory GetHistoryByVersion(int Version)
        {
            SsoManualUserRoleHistory member = null;
            SsoManualUserRoleHistories.SsoManualUserRoleHistoriesEnumerator enumer = GetEnumerator();
            while (enumer.MoveNext())
            {
                member = enumer.Current;
                if (member.StampVersion == Version)
                {
                    return (member);
                }
            }

            return (null);
        }

        /// <summary>
        /// Creates a Member object from a DataRow - used when refreshing a SsoManualUserRoleHistories Collection
        /// </summary>
        /// <param name="dr">DataRow containing the item data.</param>
        protected internal SsoManualUserRoleHistory CreateMember(DataRow dr)
        {
            // The new entry gets the root and parent from Init, and its stamp data is then filled
            // from the row.
            SsoManualUserRoleHistory member = m_Root.Factory.CreateSsoManualUserRoleHistory(m_Root, m_Parent);
            if (member != null)
            {
                member.RefreshStamp(dr);
            }
            return member;
        }
        #endregion


        #region Protected and internal methods

        /// <summary>
        /// Loads only when Count is 0 and returns true when it loaded; a filled collection is never
        /// reloaded, while an empty history is queried again on each Init.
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
        #endregion Protected and internal methods

        #region Private fields

        private readonly IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
        #endregion Private fields
    
        #region public internals

        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            // A null Parent keeps the previous m_Parent, so the first Init needs a non-null Parent
            // for GetMembers to work.
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }

        #endregion public internals

        #region Public enumerator class

        public class SsoManualUserRoleHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public SsoManualUserRoleHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return (baseEnumerator.MoveNext());
            }

            public SsoManualUserRoleHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // Dictionary entries are unwrapped to their Value, the history object; the
                    // key, StampVersion, is dropped.
                    return ((SsoManualUserRoleHistory)((DictionaryEntry)current).Value);
                }
            }

            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
        #endregion Public enumerator class

    }
}
