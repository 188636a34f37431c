/*
 * Keeps the stored history versions of one parent object in a dictionary keyed by version number.
 * Init records the root and parent and, while the collection is still empty, asks the root's data
 * layer for the parent's history rows by object type and upper-cased identification. The root's
 * factory turns each row into a member that is stamped from that row. Lookups by position,
 * timestamp or version then scan the entries through a typed enumerator.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.Dto;

namespace AlnoLix.Tree 
{
	///<summary>
	///Collection class for business logic object ApplicationBookingStoreAliasHistory;
	///This is a generated class and it's NOT recommended changing the content of this file.
	///</summary>
	public class ApplicationBookingStoreAliasHistories : DictionaryBase
	{

		/// <summary>
		/// Holds this same object as IDictionary, so the explicitly implemented Add and Contains of
		/// DictionaryBase can be called.
		/// </summary>
		private IDictionary m_diction;
        private Root m_Root;
        private DataObjectBase m_Parent;
		
		#region Construction methods

		internal ApplicationBookingStoreAliasHistories()
		{
			m_diction = this; 
		}

        public bool Contains(long key)
        {
            // The lookup always uses an int key. A long outside the int range returns false at
            // once, and 5L is looked up as the int 5.
            return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
        }

        public void Clear()
        {
        }


        /// <summary>
        /// Parent must be non-null on the first call, because loading reads its type and
        /// identification. A later null keeps the earlier parent.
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
		/// Initialize the collection and fix the privileges
		/// </summary>
		protected virtual bool InitializeCollection()
		{
			// Loads only when empty, so calling Init again on a filled collection neither
			// re-queries nor duplicates entries. The result tells whether a load ran.
			if(Count == 0)
			{
				GetMembers();
				return true;
			}

			return false;
		}
		#endregion

		#region Private and protected methods


		private void GetMembers()
		{
			try 
			{
                DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ApplicationBookingStoreAliasHistory newObj;

				foreach (DataRow dr in dt.Rows)
				{
					newObj = CreateMember(dr);
					if (newObj != null)
					{
						AddMemberToCollection(newObj);
					}
				}
			}
			catch (Exception ex)
			{
				throw ex;
			}
		}

		internal void AddMemberToCollection(ApplicationBookingStoreAliasHistory Obj)
		{
            // Members are keyed by StampVersion, so a second member with the same version throws,
            // because DictionaryBase rejects duplicate keys.
            m_diction.Add(Obj.StampVersion, Obj);
		}

		#endregion

		#region Properties, indexers
		

		/// <summary>
		/// Indexer method with index in a collection as argument. Index is started from zero.
		/// </summary>		
		public ApplicationBookingStoreAliasHistory this[int index]
		{
			get 
			{
				// Counts entries in dictionary enumeration order, which is neither insertion nor
				// version order. Index 2 returns the third entry visited, and a negative or too
				// large index returns null.
				int i = -1;
				ApplicationBookingStoreAliasHistory retVal = null;
				ApplicationBookingStoreAliasHistoriesEnumerator enu = GetEnumerator();
				while(enu.MoveNext())
				{
					i++;
					retVal = enu.Current;
					if (index == i)
					{
						return retVal;
					}
				}
				return null;
			}
		}

		/// <summary>
		/// Enumerator method.
		/// </summary>
		/// <returns>ApplicationBookingStoreAliasHistoriesEnumerator</returns>
		private ApplicationBookingStoreAliasHistories.ApplicationBookingStoreAliasHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationBookingStoreAliasHistories.ApplicationBookingStoreAliasHistoriesEnumerator(base.GetEnumerator());
		}
		
		/// <summary>
		/// Indexer method with the TimeStamp of the ApplicationBookingStoreAliasHistory member as argument.
		/// </summary>
		public ApplicationBookingStoreAliasHistory this[DateTime Index]
		{
			get
			{
				return TimeStamp(Index);
			}
		}

		private ApplicationBookingStoreAliasHistory TimeStamp(DateTime TimeStamp)
		{
			object retval = null;
			ApplicationBookingStoreAliasHistory tmp;
			ApplicationBookingStoreAliasHistories.ApplicationBookingStoreAliasHistoriesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				tmp = enu.Current;
				
				if (tmp != null)
				{
					// Returns the first member whose StampTime equals the argument exactly; with
					// no match the result is null.
					if(tmp.StampTime.Equals(TimeStamp))
					{
						retval = tmp;
						break;
					}
				}
			}
			return (ApplicationBookingStoreAliasHistory)retval;
		}

		public ApplicationBookingStoreAliasHistory GetHistoryByVersion(int Version)
		{
			ApplicationBookingStoreAliasHistory retval = null;
			ApplicationBookingStoreAliasHistory tmp;
			ApplicationBookingStoreAliasHistories.ApplicationBookingStoreAliasHistoriesEnumerator enu = GetEnumerator();
			while (enu.MoveNext())
			{
				tmp = enu.Current;
			    if(tmp.StampVersion == Version)
				{
					retval = tmp;
					break;
				}
			}
			return retval;
		}

		protected internal ApplicationBookingStoreAliasHistory CreateMember(DataRow dr)
		{
			ApplicationBookingStoreAliasHistory member;

			member = m_Root.Factory.CreateApplicationBookingStoreAliasHistory(m_Root, m_Parent);
            if (member != null)
            {
				// Fills the new member's stamp fields from the row. A null from the factory is
				// returned as is, and GetMembers skips it.
				member.RefreshStamp(dr);
            }
			return member;
		}

		public class ApplicationBookingStoreAliasHistoriesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			public ApplicationBookingStoreAliasHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ApplicationBookingStoreAliasHistory Current
			{
				get { 
					object current = baseEnumerator.Current;
					// Base entries are DictionaryEntry pairs, so the member is the entry's Value,
					// not the version key.
					return (ApplicationBookingStoreAliasHistory)((DictionaryEntry)current).Value; 
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion
	}
}
