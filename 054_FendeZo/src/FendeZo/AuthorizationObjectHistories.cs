/*
 * Loads and serves the saved versions of one parent data object. Init records the parent, and on
 * the first call while the collection is empty GetMembers asks Root.Data for the parent's history
 * rows. Each row becomes an AuthorizationObjectHistory keyed by its StampVersion. Lookups by
 * position, time stamp or version all walk the same typed enumerator in hash table order, so none
 * of them relies on the keys being sorted.
 */
namespace FendeZo
{
    using System;
    using System.Collections;
    using System.ComponentModel;
    using System.Data;
    using System.Runtime.InteropServices;

    [Guid("e5e134b1-e6d2-4b8e-a81c-0fa1bbfaa2a6"), ClassInterface(ClassInterfaceType.AutoDual), Description("The history collection object for data type AuthorizationObject"), ComVisible(true)]
    public class AuthorizationObjectHistories : DictionaryBase
    {
        /// <summary>
        /// Points at this instance, because DictionaryBase implements IDictionary explicitly; Add
        /// and Contains are reached through this reference.
        /// </summary>
        private IDictionary m_diction;
        /// <summary>
        /// Set by Init and read by GetMembers and CreateMember; it stays null until Init gets a
        /// non-null parent.
        /// </summary>
        private DataObjectBase m_Parent;
        private Root m_Root;

        internal AuthorizationObjectHistories(Root root)
        {
            this.m_diction = this;
            this.m_Root = root;
        }

        [DispId(0xc350), Description("Tests if the member with the long/Key key is contained in this collection.")]
        public bool Contains(long key)
        {
            // The range check runs before the narrowing cast, so a long that int cannot hold
            // returns false instead of wrapping. For example, 4294967297 would otherwise become 1
            // and could match version 1.
            return key >= int.MinValue && key <= int.MaxValue && this.m_diction.Contains((int)key);
        }

        [DispId(0xc351), Description("This method is empty and does nothing. It prevents from being executed.")]
        public void Clear()
        {
        }

        [DispId(0xc352), Description("Init the collection with the object related to the parent only")]
        public void Init(DataObjectBase Parent)
        {
            try
            {
                // A null argument keeps any parent set earlier. If none was ever set, GetMembers
                // fails on the null parent and the error leaves as a COMTreeException.
                if (Parent != null)
                {
                    this.m_Parent = Parent;
                }
                this.InitializeCollection();
            }
            catch (Exception ex)
            {
                throw new COMTreeException(ex);
            }
        }

        protected virtual bool InitializeCollection()
        {
            // Loading happens only on an empty collection, so a second Init keeps the members
            // already read and does not pick up newer history rows.
            if (base.Count == 0)
            {
                this.GetMembers();
                return true;
            }
            return false;
        }

        private void GetMembers()
        {
            try
            {
                // The parent's identification is upper-cased before the query, and each returned
                // row yields one member.
                DataTable dt = this.m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
                foreach (DataRow dr in dt.Rows)
                {
                    AuthorizationObjectHistory history = this.CreateMember(dr);
                    if (history != null)
                    {
                        this.AddMemberToCollection(history);
                    }
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
        }

        internal void AddMemberToCollection(AuthorizationObjectHistory Obj)
        {
            // DictionaryBase stores entries in a hash table, so two rows with the same
            // StampVersion make this Add throw and stop the load.
            this.m_diction.Add(Obj.StampVersion, Obj);
        }

        [Description("Returns a AuthorizationObjectHistory by index. Returns null if no AuthorizationObjectHistory with the given index was found."), DispId(50010)]
        public AuthorizationObjectHistory Item(int index)
        {
            // The counter starts at -1 so the first entry is position 0. An index below 0, or at
            // least Count, runs the loop out and returns null; index 3 on three entries is one
            // such case.
            int i = -1;
            AuthorizationObjectHistory history = null;
            AuthorizationObjectHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                i++;
                history = enumerator.Current;
                if (i == index)
                {
                    return history;
                }
            }
            return null;
        }

        private AuthorizationObjectHistoriesEnumerator GetEnumerator()
        {
            return new AuthorizationObjectHistoriesEnumerator(base.GetEnumerator());
        }

        [Description("Returns a AuthorizationObjectHistory by time stamp.Returns null if no AuthorizationObjectHistory with the correct timestamp was found."), DispId(50011)]
        public AuthorizationObjectHistory ItemByTime(DateTime Index)
        {
            return this.TimeStamp(Index);
        }

        private AuthorizationObjectHistory TimeStamp(DateTime TimeStamp)
        {
            AuthorizationObjectHistory history = null;
            AuthorizationObjectHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                history = enumerator.Current;
                // The first entry whose StampTime equals the argument exactly wins; a time that
                // falls between two stamps finds nothing and yields null.
                if ((history != null) && history.StampTime.Equals(TimeStamp))
                {
                    return history;
                }
            }
            return null;
        }

        [Description("Returns a AuthorizationObjectHistory by version. Returns null if no AuthorizationObjectHistory with the given version was found."), DispId(50012)]
        public AuthorizationObjectHistory GetHistoryByVersion(int Version)
        {
            AuthorizationObjectHistory history = null;
            AuthorizationObjectHistoriesEnumerator enumerator = this.GetEnumerator();
            while (enumerator.MoveNext())
            {
                history = enumerator.Current;
                // A linear scan over the entries rather than a keyed lookup; returns null when no
                // version matches.
                if (history.StampVersion == Version)
                {
                    return history;
                }
            }
            return null;
        }

        protected internal AuthorizationObjectHistory CreateMember(DataRow dr)
        {
            // Each member is bound to the same root and parent, then fills its stamp data from the
            // row.
            AuthorizationObjectHistory history = new AuthorizationObjectHistory(this.m_Root, this.m_Parent);
            if (history != null)
            {
                history.RefreshStamp(dr);
            }
            return history;
        }

        public class AuthorizationObjectHistoriesEnumerator
        {
            private IEnumerator baseEnumerator;

            public AuthorizationObjectHistoriesEnumerator(IEnumerator baseEnum)
            {
                this.baseEnumerator = baseEnum;
            }

            public bool MoveNext()
            {
                return this.baseEnumerator.MoveNext();
            }

            public void Reset()
            {
                this.baseEnumerator.Reset();
            }

            public AuthorizationObjectHistory Current
            {
                get
                {
                    // Entries from the hash table enumerator are DictionaryEntry values, so the
                    // stored history is taken from Value.
                    return (AuthorizationObjectHistory) ((DictionaryEntry) this.baseEnumerator.Current).Value;
                }
            }
        }
    }
}
