/*
 * Keeps the stamped history entries of one parent data object in a hash table, keyed by version
 * number. Init records the root and the parent and then, only if nothing is loaded yet, asks the
 * root's data layer for the parent's history rows. Each row becomes a member through the root's
 * factory and is added under its version. The position, timestamp and version lookups all scan the
 * typed enumerator, so results follow hash table order, not the order of versions.
 */
using System;
using System.Collections;
using System.Data;

namespace AlnoLix.Tree
{
    public class VisualFrameworkPreferredRoleHistories : DictionaryBase
	{
		/// <summary>
		/// Refers to this instance as IDictionary, so Add and Contains go through DictionaryBase's
		/// interface implementation.
		/// </summary>
		private IDictionary m_diction;
		private Root m_Root;
        private DataObjectBase m_Parent;

		internal VisualFrameworkPreferredRoleHistories()
		{
			m_diction = this;
		}

		public bool Contains(long key)
		{
			// Checks the range before narrowing to int; otherwise 4294967297 would wrap to 1 and
			// report version 1 as present.
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);	
		}

		public void Clear()
		{
			//not allowed!
		}

        /// <summary>
        /// Parent replaces the stored parent only when it is non-null. Loading needs some parent to
        /// be stored by this call or an earlier one.
        /// </summary>
        public void Init(Root root, DataObjectBase Parent)
        {
            m_Root = root;
            if (Parent != null) m_Parent = Parent;
            InitializeCollection();
        }

        protected virtual bool InitializeCollection()
        {
            // An already filled collection is left as is and false is returned, so calling Init
            // again does not duplicate entries.
            if (this.Count == 0)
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
                // The parent's object type and its upper-cased identification select which history
                // rows come back.
                var dt = m_Root.Data.SelectHistoryIDs(this.m_Parent.ObjectType(), this.m_Parent.Identification().ToString().ToUpper());
              
                VisualFrameworkPreferredRoleHistory member;
                foreach (DataRow dr in dt.Rows) {
                    member = this.CreateMember(dr);
                    // A member the factory returns as null is left out. Two rows with the same
                    // version make the keyed Add throw, and earlier rows remain in the collection.
                    if (member != null) AddMemberToCollection(member);
                }
			    
            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }

        internal void AddMemberToCollection(VisualFrameworkPreferredRoleHistory Obj)
        {
            m_diction.Add(Obj.StampVersion, Obj);
        }

        public VisualFrameworkPreferredRoleHistory this[int index]
        {
            get
            {
                // Counts entries in hash table enumeration order until the count reaches index.
                // For example, index 2 returns the third entry enumerated, and an index below 0 or
                // past the end returns null.
                int i = -1;
                VisualFrameworkPreferredRoleHistory o = null;
                VisualFrameworkPreferredRoleHistoriesEnumerator enumerator = this.GetEnumerator();
                while (enumerator.MoveNext())
                {
                    i++;
                    o = enumerator.Current;
                    if (i == index) return o;
                }

                return null;
            }
        }

        private VisualFrameworkPreferredRoleHistoriesEnumerator GetEnumerator()
        {
            return new VisualFrameworkPreferredRoleHistoriesEnumerator(base.GetEnumerator());
        }

		public VisualFrameworkPreferredRoleHistory this[DateTime Index]
		{
			get
			{
				return this.TimeStamp(Index);
			}
		}

		private VisualFrameworkPreferredRoleHistory TimeStamp(DateTime TimeStamp)
		{
			VisualFrameworkPreferredRoleHistory member = null;
			VisualFrameworkPreferredRoleHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				member = enumerator.Current;
				// The DateTime must be equal, not merely close, and the first such entry
				// enumerated is returned.
				if (member != null) if (member.StampTime.Equals(TimeStamp)) return member;
			}
			
			return null;
		}

		public VisualFrameworkPreferredRoleHistory GetHistoryByVersion(int Version)
		{
			VisualFrameworkPreferredRoleHistory member = null;
			VisualFrameworkPreferredRoleHistoriesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				member = enumerator.Current;
				// Walks every entry and compares versions rather than looking the key up,
				// returning the first equal one or null.
				if (member.StampVersion == Version) return member;
			}
			return null;
		}

        protected internal VisualFrameworkPreferredRoleHistory CreateMember(DataRow dr)
        {
            // The factory builds the member for this root and parent, and RefreshStamp then fills
            // its stamp from the row. A null is returned unchanged.
            VisualFrameworkPreferredRoleHistory obj = this.m_Root.Factory.CreateVisualFrameworkPreferredRoleHistory(m_Root, m_Parent);
            if (obj != null) {
                obj.RefreshStamp(dr);
            }
            return obj;
        }

		public class VisualFrameworkPreferredRoleHistoriesEnumerator
		{

			private IEnumerator baseEnumerator;

			public VisualFrameworkPreferredRoleHistoriesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public VisualFrameworkPreferredRoleHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					// Entries from the hash table arrive as key/value pairs, and Current exposes
					// only the member stored as the value.
					DictionaryEntry de = (DictionaryEntry)current;
					return (VisualFrameworkPreferredRoleHistory)de.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
