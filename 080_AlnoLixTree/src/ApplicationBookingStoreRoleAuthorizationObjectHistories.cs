/*
 * Holds the history entries of one parent tree object, keyed by each entry's StampVersion. Init
 * stores the root and parent, then loads only while the collection is empty: GetMembers asks the
 * root's data layer for the history IDs of the parent's object type and upper-cased ID, builds one
 * entry per row through the factory and RefreshStamp, and adds it under its version. Lookups by
 * position, timestamp or version all walk the inner table through the nested typed enumerator,
 * which unwraps each DictionaryEntry value.
 */
namespace AlnoLix.Tree
{
	using System;

	public class ApplicationBookingStoreRoleAuthorizationObjectHistories : System.Collections.DictionaryBase
	{
		/// <summary>
		/// Points at this instance seen as IDictionary, so Add and Contains go straight to the
		/// DictionaryBase inner table.
		/// </summary>
		private System.Collections.IDictionary m_diction;
		
		private Root m_Root;
		
		private DataObjectBase m_Parent; 

		internal ApplicationBookingStoreRoleAuthorizationObjectHistories()
		{
			m_diction = this;
		} 

		/// <summary>
		/// The range test runs before the cast, so a key outside int range returns false instead of
		/// wrapping; for example 5000000000 gives false, while 7 looks up the int key 7.
		/// </summary>
		public bool Contains(long key)
		{
			return key >= int.MinValue && key <= int.MaxValue && m_diction.Contains((int)key);
		}

		public void Clear()
		{ 			
		}

		/// <summary>
		/// A null Parent keeps whatever parent was stored before; GetMembers reads m_Parent, so a
		/// parent must be set by the time loading runs.
		/// </summary>
		public void Init(Root root, DataObjectBase Parent)
		{
			m_Root = root;
			if (Parent!=null)
				m_Parent = Parent;
			this.InitializeCollection();
		}

		/// <summary>
		/// Loads only when empty, so a second Init does not add the same versions again; returns
		/// whether a load happened.
		/// </summary>
		protected virtual bool InitializeCollection()
		{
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
				System.Data.DataTable dt = m_Root.Data.SelectHistoryIDs(m_Parent.ObjectType(), m_Parent.Identification().ToString().ToUpper());
				ApplicationBookingStoreRoleAuthorizationObjectHistory obj;
				foreach (System.Data.DataRow dr in dt.Rows)
				{
					obj = CreateMember(dr);
					// Rows for which the factory returns null are skipped.
					if (obj != null)
						AddMemberToCollection(obj);
				}

			}
			catch (System.Exception dwcEx)
			{
				throw dwcEx;
			}
			
		}

		internal void AddMemberToCollection(ApplicationBookingStoreRoleAuthorizationObjectHistory Obj)
		{
			// A second entry with the same StampVersion makes the inner Hashtable throw on Add.
			m_diction.Add(Obj.StampVersion, Obj);
		}

		/// <summary>
		/// Counts positions in the inner table's enumeration order, restarting from the first entry
		/// on every call; a negative index or one at or past Count returns null.
		/// </summary>
		public ApplicationBookingStoreRoleAuthorizationObjectHistory this[int index]
		{			
			get
			{
				int i = -1;
				ApplicationBookingStoreRoleAuthorizationObjectHistory Obj;
				ApplicationBookingStoreRoleAuthorizationObjectHistoriesEnumerator en = this.GetEnumerator();
				while (en.MoveNext())
				{
					i++;
					Obj = en.Current;
					if (i == index)
						return Obj;
				}
					
				return null;
			}
		}
		private ApplicationBookingStoreRoleAuthorizationObjectHistoriesEnumerator GetEnumerator()
		{
			return new ApplicationBookingStoreRoleAuthorizationObjectHistoriesEnumerator(base.GetEnumerator());
		}

		public ApplicationBookingStoreRoleAuthorizationObjectHistory this[DateTime Index]
		{
			get { return this.TimeStamp(Index); }
		}
		/// <summary>
		/// Returns the first entry whose StampTime is exactly equal to the given value, or null.
		/// </summary>
		private ApplicationBookingStoreRoleAuthorizationObjectHistory TimeStamp(DateTime TimeStamp)
		{
			ApplicationBookingStoreRoleAuthorizationObjectHistory Obj = null;
			ApplicationBookingStoreRoleAuthorizationObjectHistoriesEnumerator en = this.GetEnumerator();
			while (en.MoveNext())
			{
				Obj = en.Current;
				if (Obj != null)
					if (Obj.StampTime.Equals(TimeStamp))
						return Obj;
			}
			return null;
		} 

		/// <summary>
		/// Linear scan by version number; returns null when no entry has that version.
		/// </summary>
		public ApplicationBookingStoreRoleAuthorizationObjectHistory GetHistoryByVersion(int Version)
		{
			ApplicationBookingStoreRoleAuthorizationObjectHistory Obj = null;
			ApplicationBookingStoreRoleAuthorizationObjectHistoriesEnumerator en = this.GetEnumerator();
			while (en.MoveNext())
			{
				Obj = en.Current;
				if (Obj.StampVersion == Version)
					return Obj;
			} 
			return null;
		} 


		/// <summary>
		/// The new entry gets the stored root and parent and reads its stamp fields from the row.
		/// </summary>
		protected internal ApplicationBookingStoreRoleAuthorizationObjectHistory CreateMember(System.Data.DataRow dr)
		{
			ApplicationBookingStoreRoleAuthorizationObjectHistory Member = m_Root.Factory.CreateApplicationBookingStoreRoleAuthorizationObjectHistory(m_Root, m_Parent);
			if (Member != null)
				Member.RefreshStamp(dr);
			return Member;
		}

		public class ApplicationBookingStoreRoleAuthorizationObjectHistoriesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public ApplicationBookingStoreRoleAuthorizationObjectHistoriesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ApplicationBookingStoreRoleAuthorizationObjectHistory Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ApplicationBookingStoreRoleAuthorizationObjectHistory)((System.Collections.DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
