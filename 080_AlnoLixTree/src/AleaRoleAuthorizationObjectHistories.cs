/*
 * Holds the stored past versions of one parent object, loaded from the database and keyed by each
 * entry's StampVersion. Init records the root and parent and, if the collection is still empty,
 * GetMembers asks m_Root.Data.SelectHistoryIDs for rows matching the parent's object type and
 * upper-cased identification. It builds one entry per row through the root's factory and
 * RefreshStamp, then adds it. Lookups by position, by stamp time and by version walk the entries
 * through the typed enumerator; only Contains goes to the keyed store directly.
 */
using System;
using System.Collections;
using System.Data;
using System.Transactions;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;

namespace AlnoLix.Tree
{
    /// <summary>
    /// Past versions of a record, keyed by StampVersion; Contains looks a long key up as the
    /// matching int version.
    /// </summary>
    public class AleaRoleAuthorizationObjectHistories : DictionaryBase
    {
        /// <summary>
        /// Points at this object typed as IDictionary, so adds and lookups go through
        /// DictionaryBase's IDictionary members and its inner hashtable.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        internal AleaRoleAuthorizationObjectHistories() :
            base()
        {
            m_diction = this;
        }

        public bool Contains(long key)
        {
            // The range test runs first so the cast cannot wrap: 2147483648 returns false instead
            // of being read as -2147483648. The boxed int key matches only stored keys that are
            // ints of the same value.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        /// <summary>
        /// This hides DictionaryBase.Clear and has an empty body, so calling it on this type keeps
        /// every entry.
        /// </summary>
        public void Clear()
        {
        }

        /// <summary>
        /// Parent is replaced only when a non-null one is given. GetMembers reads m_Parent, so the
        /// first call needs a parent.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }

        /// <summary>
        /// Loads only when there are no entries and reports whether it did, so a second Init on a
        /// filled collection does not reload.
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

        private void GetMembers()
        {
            try
            {
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                AleaRoleAuthorizationObjectHistory Obj;

                // A null result from CreateMember is skipped, not added.
                foreach (DataRow dr in dt.Rows)
                {
                    Obj = CreateMember(dr);
                    if (Obj != null)
                    {
                        AddMemberToCollection(Obj);
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures go to the caller. Entries added before the failing row stay in the
                // collection.
                throw ex;
            }
        }

        internal void AddMemberToCollection(AleaRoleAuthorizationObjectHistory Obj)
        {
            // Two rows with the same StampVersion make the hashtable's Add throw an
            // ArgumentException.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        /// <summary>
        /// Counts from -1 while enumerating, so index 0 gives the first entry. A negative index, or
        /// one at or past Count, gives null. The order is the hashtable's, not version order.
        /// </summary>
        public AleaRoleAuthorizationObjectHistory this[int index]
        {
            get
            {
                int counter = -1;
                AleaRoleAuthorizationObjectHistory Obj = null;
                AleaRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
                while (enumerator.MoveNext())
                {
                    counter = counter + 1;
                    Obj = enumerator.Current;
                    if (counter == index)
                    {
                        return Obj;
                    }
                }
            return null;
            }
        }

        private AleaRoleAuthorizationObjectHistoriesEnumerator GetEnumerator()
        {
            return new AleaRoleAuthorizationObjectHistoriesEnumerator(base.GetEnumerator());
        }
        /// <summary>
        /// Returns the first entry whose StampTime equals the given DateTime exactly, or null; null
        /// entries are skipped.
        /// </summary>
        public AleaRoleAuthorizationObjectHistory this[DateTime Index] { get { return TimeStamp(Index); } }

        private AleaRoleAuthorizationObjectHistory TimeStamp(DateTime TimeStamp)
        {
            AleaRoleAuthorizationObjectHistory Obj = null;
            AleaRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                Obj = enumerator.Current;
                if (Obj != null)
                {
                    if (Obj.StampTime.Equals(TimeStamp))
                    {
                        return (Obj);
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Scans the entries instead of using the key, returning the first whose StampVersion
        /// equals Version, or null.
        /// </summary>
        public AleaRoleAuthorizationObjectHistory GetHistoryByVersion(int Version)
        {
            AleaRoleAuthorizationObjectHistory Obj = null;
            AleaRoleAuthorizationObjectHistoriesEnumerator enumerator = GetEnumerator();
            while (enumerator.MoveNext())
            {
                Obj = enumerator.Current;
                if (Obj.StampVersion == Version)
                {
                    return (Obj);
                }
            }
            return null;
        }

        /// <summary>
        /// The factory may return null, which is passed back unchanged. Otherwise RefreshStamp
        /// fills the new entry from the row.
        /// </summary>
        protected internal AleaRoleAuthorizationObjectHistory CreateMember(DataRow dr)
        {
            AleaRoleAuthorizationObjectHistory Obj = m_Root.Factory.CreateAleaRoleAuthorizationObjectHistory(m_Root,m_Parent);
            if (Obj != null)
            {
                Obj.RefreshStamp(dr);
            }
            return Obj;
        }

        /// <summary>
        /// Current casts each DictionaryEntry and then its Value, so every stored value must be an
        /// AleaRoleAuthorizationObjectHistory.
        /// </summary>
        public class AleaRoleAuthorizationObjectHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public AleaRoleAuthorizationObjectHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public AleaRoleAuthorizationObjectHistory Current
            {
                get
                {
                    DictionaryEntry cu = (DictionaryEntry)baseEnumerator.Current;
                    return (AleaRoleAuthorizationObjectHistory)cu.Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }

}
