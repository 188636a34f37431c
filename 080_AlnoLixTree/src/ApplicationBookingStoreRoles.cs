/*
 * Keeps ApplicationBookingStoreRole members in the Guid-keyed m_diction inherited from
 * DataCollectionBase. Each lookup by key, position or name, and each enumeration, first calls
 * CheckTimeStamp and OnAccess. CreateMember builds members from data rows through the root
 * factory, while Add creates new members with status New and links them to the parent when that
 * parent is an ApplicationBookingStore. RummageTrashcan returns a read-only, trash-flagged
 * collection of deleted members, loading it from data when the cached trashcan is empty.
 */
namespace AlnoLix.Tree
{
	using System;
	using AlnoLix.ServerAPI;

	public class ApplicationBookingStoreRoles : DataCollectionBase
	{
		protected internal ApplicationBookingStoreRoles(DataObjectBase Parent, bool ReadOnly):base(Parent, ReadOnly){}


		/// <summary>
		/// An unknown key returns null, unless the root's IndexerThrowsException is set, in which
		/// case it throws.
		/// </summary>
		public ApplicationBookingStoreRole this[System.Guid key]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				object o = m_diction[key];
				if (o==null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				return (ApplicationBookingStoreRole)o;
			}
		} 
	
		/// <summary>
		/// Without m_orderlist this walks the enumerator to the position. With an order list, an
		/// index past its end first appends the IDs of unlisted members under the next free
		/// numbers; for example, with two listed IDs and three members, index 2 appends the third
		/// member's ID as entry 2 and returns it through the Guid indexer. Anything still out of
		/// range returns null.
		/// </summary>
		public ApplicationBookingStoreRole this[int Index]
		{
			get
			{
				int i = -1;
				ApplicationBookingStoreRole Obj;
				if (m_orderlist == null)
				{
					ApplicationBookingStoreRolesEnumerator en = this.GetEnumerator();
					while (en.MoveNext())
					{
						i++;
						Obj = en.Current;
						if (i == Index)
							return Obj;
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
						foreach (System.Collections.DictionaryEntry de in m_diction)
						{
							DataObjectBase dob = (DataObjectBase)de.Value;
							System.Guid id = dob.Identification();
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
						}
					if (Index < m_orderlist.Count)
					{
						System.Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
			
		}


		public ApplicationBookingStoreRolesEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			return new ApplicationBookingStoreRolesEnumerator(base.GetEnumerator());
		}


		/// <summary>
		/// Non-null trashcan entries are copied into a new read-only collection without a parent
		/// that shares this root and where clause.
		/// </summary>
		public ApplicationBookingStoreRoles RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();
			ApplicationBookingStoreRoles ret = new ApplicationBookingStoreRoles(null, true);
			ret.m_isTrash = true;
			ret.Root(this.Root());
			ret.m_WhereClause = this.m_WhereClause;
			ApplicationBookingStoreRole objtmp;
			foreach (System.Collections.DictionaryEntry pair in m_trashcan)
			{
				objtmp = (ApplicationBookingStoreRole)pair.Value;
				if (objtmp != null)
					ret.m_diction.Add(objtmp.Identification(), objtmp);
			}
			// When the cache gave nothing, Refresh(true) loads the trash from data and stores
			// every result in m_trashcan for later calls; a failed load is only logged.
			if (ret.Count == 0)
			{
				try
				{
					ret.Refresh(true);
					foreach (DataObjectBase item in ret)
						m_trashcan[item.Identification()] = item;
				}
				catch (System.Exception dwcex)
				{
					AlnoLix.Tools.Log.LOG.WriteError(dwcex);
				}
			}
			// An empty result is returned as null, not as an empty collection.
			if (ret.Count == 0)
				return null;
			
			return ret;
		
		}

		/// <summary>
		/// Matching ignores case because both sides are upper-cased; a null name gives null, or
		/// throws when IndexerThrowsException is set.
		/// </summary>
		public ApplicationBookingStoreRole this[string memberName]
		{
			get
			{
				this.CheckTimeStamp();
				this.OnAccess();
				ApplicationBookingStoreRole Obj = this.Name(memberName);
				if (Obj == null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
				return Obj;
			}
			
		}
	
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}
	
		/// <summary>
		/// Returns the first match in enumeration order and skips members whose Name is null.
		/// </summary>
		private ApplicationBookingStoreRole Name(string membername)
		{
			if (membername == null)
				return null;
			ApplicationBookingStoreRole Obj = null;
			ApplicationBookingStoreRolesEnumerator en = this.GetEnumerator();
			while (en.MoveNext())
			{
				Obj = en.Current;
				if (Obj != null)
					if (Obj.Name != null)
						if (Obj.Name.ToUpper().Equals(membername.ToUpper()))
							return Obj;
			}
			return null;
		}

		/// <summary>
		/// Gives the same type string as ApplicationBookingStoreRole.OBJECT_TYPE, not the class
		/// name.
		/// </summary>
		public override string ObjectType()
		{
			return "ProjectOrModelRole";
		}

		
		
		internal override string IdentificationColumn()
		{
			return "ID";
		}
		
		internal override bool IsSsoMember()
		{
			return false;
		}
		
		internal override bool MultipleParentType()
		{
			return true;
		}
		
		internal override bool CheckoutEnabled()
		{ 
			return true;
		} 


		
		/// <summary>
		/// The ID column is parsed into a Guid. The row is applied only when the factory's member
		/// is neither valid nor checked out, so a loaded or edited member keeps its state.
		/// </summary>
		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			System.Guid ID = new System.Guid(dr[IdentificationColumn()].ToString());
			ApplicationBookingStoreRole Member = this.Root().Factory.CreateApplicationBookingStoreRole(ID, this, this.IsReadOnly);
			if (Member != null)
				if (!Member.IsValid)
					if (!Member.IsCheckedout)
						Member.Refresh(dr);
			// Status comes from the StampStatus column; any exception here, such as a missing or
			// unconvertible value, is swallowed and PostInitialize is then not called.
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus stampstatus = (AlnoLix.ServerAPI.Database.EObjectStatus)System.Convert.ToInt32(dr["StampStatus"]);
				Member.InitStatus(stampstatus, false);
				Member.PostInitialize();
			}
			catch (System.Exception)
			{}
			return Member;
		}


		public ApplicationBookingStoreRole Add()
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// A read-only collection throws CollectionIsReadOnlyException; a null from the factory
		/// returns null without adding anything.
		/// </summary>
		public ApplicationBookingStoreRole Add(System.Guid id)
		{
			this.OnAccess();
			ApplicationBookingStoreRole ret = null;
			if(!this.IsReadOnly)
			{
				ApplicationBookingStoreRole treeobj = this.Root().Factory.CreateApplicationBookingStoreRole(id, this, this.IsReadOnly);
				if (treeobj != null)
				{
					// The status is set to New before the parent link, because that link goes
					// through the ApplicationBookingStore setter with its CanChange and same-root
					// checks.
					treeobj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					if (m_Parent is ApplicationBookingStore)
						treeobj.ApplicationBookingStore = (ApplicationBookingStore)m_Parent;
					treeobj.PostInitialize();
					AddMemberToCollection(treeobj);
					ret = treeobj;
				}
			}
			else
				throw new CollectionIsReadOnlyException(this.ObjectType());
			return ret;
		}


		/// <summary>
		/// Current casts each DictionaryEntry value to ApplicationBookingStoreRole.
		/// </summary>
		public class ApplicationBookingStoreRolesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;
			public ApplicationBookingStoreRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ApplicationBookingStoreRole Current
			{
				get
				{
					object current = baseEnumerator.Current;
					return (ApplicationBookingStoreRole)((System.Collections.DictionaryEntry)current).Value;
				}
			}
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
	}
}
