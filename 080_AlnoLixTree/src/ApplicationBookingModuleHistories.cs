/*
 * Loads and holds the stored history entries of one data object, keyed by their stamp version.
 * Init sets the root and parent. If the collection is empty, it asks the root's data layer for
 * history rows matching the parent's object type and uppercased identifier. Each row becomes an
 * entry through the root factory, which fills the entry's stamp from the row. Lookups by position,
 * time stamp or version all walk the typed enumerator, which unwraps each DictionaryEntry value.
 */
using AlnoLix.Tools;
using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
    /// <summary>
    /// This class represents a collection of all history elements for an AppClass <see cref="ApplicationBookingModule">ApplicationBookingModule</see>.
    /// </summary>
    public class ApplicationBookingModuleHistories : DictionaryBase
    {
        /// <summary>
        /// Refers to this same object as IDictionary, so Add and Contains reach the explicitly
        /// implemented dictionary members of DictionaryBase.
        /// </summary>
        private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;

        internal ApplicationBookingModuleHistories()
        {
            m_diction = this;
        }

        public bool Contains(long key)
        {
            // Keys are int stamp versions. The range check keeps the cast from truncating, so a
            // key such as 5000000000 yields false instead of matching some unrelated int key.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        public void Clear()
        {
        }

        /// <summary>
        /// Initializes the Histories
        /// </summary>
        /// <param name="root">The root this collection belongs to</param>
        /// <param name="Parent">The Dataobjectbase this collection is based on</param>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            // A null Parent keeps any earlier parent. GetMembers dereferences m_Parent, so the
            // first Init on an empty collection needs a non-null parent.
            if (Parent != null)
            {
                m_Parent = Parent;
            }
            InitializeCollection();
        }

        protected virtual bool InitializeCollection()
        {
            // Rows are loaded only while the collection is empty, so calling Init again on a
            // filled collection neither queries nor adds anything.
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
                DataTable dataTable = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dataTable.Rows)
                {
                    // A null from the factory is skipped rather than added.
                    ApplicationBookingModuleHistory member = CreateMember(dr);
                    if (member != null)
                    {
                        AddMemberToCollection(member);
                    }
                }
            }
            catch (Exception err)
            {
                throw err;
            }
        }
        internal void AddMemberToCollection(ApplicationBookingModuleHistory Obj)
        {
            // Hashtable keys must be unique, so two rows with the same stamp version make Add
            // throw an ArgumentException.
            m_diction.Add(Obj.StampVersion, Obj);
        }

        public ApplicationBookingModuleHistory this[int index]
        {
            get
            {
                // Counts entries in the hash table's enumeration order, not load order. Index 2
                // returns the third entry seen, and a negative or too large index returns null.
                int idx = -1;
                ApplicationBookingModuleHistory m_ApplicationBookingModuleHistory = null;
                ApplicationBookingModuleHistoriesEnumerator m_EnumApplicationBookingModuleHistory = GetEnumerator();
                while (m_EnumApplicationBookingModuleHistory.MoveNext())
                {
                    idx++;
                    m_ApplicationBookingModuleHistory = m_EnumApplicationBookingModuleHistory.Current;
                    if (idx == index)
                    {
                        return m_ApplicationBookingModuleHistory;
                    }
                }
                return null;
            }
        }

        private ApplicationBookingModuleHistoriesEnumerator GetEnumerator()
        {
            return new ApplicationBookingModuleHistoriesEnumerator(base.GetEnumerator());
        }

        public ApplicationBookingModuleHistory this[DateTime Index]
        {
            get
            {
                return TimeStamp(Index);
            }
        }

        private ApplicationBookingModuleHistory TimeStamp(DateTime TimeStamp)
        {
            ApplicationBookingModuleHistory m_ApplicationBookingModuleHistory = null;
            ApplicationBookingModuleHistoriesEnumerator m_EnumApplicationBookingModuleHistory = GetEnumerator();
            while (m_EnumApplicationBookingModuleHistory.MoveNext())
            {
                m_ApplicationBookingModuleHistory = m_EnumApplicationBookingModuleHistory.Current;
                if (m_ApplicationBookingModuleHistory != null)
                {
                    // DateTime.Equals compares ticks, so only an exact match is found. The first
                    // match wins, and null is returned if there is none.
                    if (m_ApplicationBookingModuleHistory.StampTime.Equals(TimeStamp))
                    {
                        return m_ApplicationBookingModuleHistory;
                    }
                }
            }
            return null;
        }

        public ApplicationBookingModuleHistory GetHistoryByVersion(int Version)
        {
            ApplicationBookingModuleHistory m_ApplicationBookingModuleHistory = null;
            ApplicationBookingModuleHistoriesEnumerator m_EnumApplicationBookingModuleHistory = GetEnumerator();
            while (m_EnumApplicationBookingModuleHistory.MoveNext())
            {
                m_ApplicationBookingModuleHistory = m_EnumApplicationBookingModuleHistory.Current;
                // Scans the values in order, although AddMemberToCollection keys each entry by
                // this same StampVersion.
                if (m_ApplicationBookingModuleHistory.StampVersion == Version)
                {
                    return m_ApplicationBookingModuleHistory;
                }
            }
            return null;
        }


        /// <summary>
        /// Creates a new ApplicationBookingModuleHistory object or an object based on is from this collection.
        /// </summary>
        /// <param name="row">contains data for object initialization</param>
        /// <returns>ApplicationBookingModuleHistory</returns>
        protected internal ApplicationBookingModuleHistory CreateMember(DataRow dr)
        {
            // Each history created here shares the collection's root and parent. RefreshStamp then
            // fills its stamp data from the row.
            ApplicationBookingModuleHistory NewMember = m_Root.Factory.CreateApplicationBookingModuleHistory(m_Root, m_Parent);
            if (NewMember != null)
            {
                NewMember.RefreshStamp(dr);
            }
            return NewMember;
        }

        public class ApplicationBookingModuleHistoriesEnumerator
        {
            IEnumerator baseEnumerator;
            public ApplicationBookingModuleHistoriesEnumerator(IEnumerator baseEnum)
            {
                baseEnumerator = baseEnum;
            }
            public bool MoveNext()
            {
                return baseEnumerator.MoveNext();
            }
            public ApplicationBookingModuleHistory Current
            {
                get
                {
                    object current = baseEnumerator.Current;
                    // The base enumerator yields DictionaryEntry pairs. Each value is a history
                    // object, and its key is that object's stamp version.
                    return (ApplicationBookingModuleHistory)((DictionaryEntry)current).Value;
                }
            }
            public void Reset()
            {
                baseEnumerator.Reset();
            }
        }
    }
}
