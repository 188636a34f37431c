/*
 * Typed collection of repository roles built on DataCollectionBase, which keeps the members in
 * m_diction keyed by GUID. Lookups by GUID and name check the timestamp and call OnAccess first.
 * They return null or throw depending on the root's IndexerThrowsException setting. Members come
 * from data rows through CreateMember or are made new through Add. RummageTrashcan gathers the
 * members held in the trashcan into a separate read-only collection.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class RepositoryRoles : DataCollectionBase
	{
		/// <summary>
		/// Constructory with params to be Subdirectory of Parent
		/// </summary>
		protected internal RepositoryRoles(DataObjectBase Parent,
														  bool ReadOnly)
			: base(Parent,
				   ReadOnly)
		{ }


		#region Indexers
		
		public RepositoryRole this[Guid key]
		{
			get
			{
				CheckTimeStamp(); // Timestamp kontrollieren
				this.OnAccess();
				object o  = m_diction[key];
				// A missing key gives null from the dictionary, and it only becomes an exception
				// when the root asks indexers to throw.
				if (o == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				else
				{
					return (RepositoryRole) o;
				}
			}
		}
		

		public RepositoryRole this[int Index]
		{
			get
			{
				int i=-1;
				RepositoryRole obj = null;
				// Without an order list, the position is counted over the enumeration order of
				// m_diction.
				if (m_orderlist == null)
				{
					RepositoryRolesEnumerator enumerator = this.GetEnumerator();
					while (enumerator.MoveNext())
					{
						i = i+1;
						obj = enumerator.Current;
						if (i==Index)
						{
							return obj;
						}
					}
				}
				else
				{
					// When the index is past the order list, members not yet listed are appended
					// with the next free position as key. With two listed ids and a third member
					// in the dictionary, index 2 appends that member's id at key 2 and then finds
					// it.
					if (Index>=m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase) entry.Value;
							Guid id = member.Identification();
							if(!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
						}
					}
					if (Index < m_orderlist.Count) 
					{
						Guid key =m_orderlist[Index];
						// Goes through the GUID indexer, so a listed id that is no longer in the
						// dictionary yields null or the not-accessible exception.
						return this[key];
					}
				}
		
				
				return null;
			}
		}
		public RepositoryRolesEnumerator GetEnumerator()
		{
			CheckTimeStamp(); // Timestamp kontrollieren
			OnAccess();
			return new RepositoryRolesEnumerator(base.GetEnumerator());
		}
		public RepositoryRoles RummageTrashcan()
		{
			CheckTimeStamp(); // Timestamp kontrollieren
			OnAccess();
			// The trash collection has no parent, is read-only and shares this collection's root
			// and where clause.
			RepositoryRoles trash = new RepositoryRoles(null,true);
			trash.m_isTrash = true;
			trash.Root(this.Root());
			trash.m_WhereClause = this.m_WhereClause;
			foreach (object o in m_trashcan) 
			{
				RepositoryRole obj = (RepositoryRole) ((DictionaryEntry) o).Value;
				if(obj !=  null)
				{
					trash.m_diction.Add(obj.Identification(), obj);
				}
			}
			// When the cached trashcan gives nothing, the trash collection is refreshed from the
			// data layer. Each member found is stored back in m_trashcan under its id, so later
			// calls reuse it.
			if (trash.Count == 0)
			{
				try
				{
					trash.Refresh(true);
					foreach (DataObjectBase member in trash)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(Exception ex)
				{
					// A failed refresh is logged rather than thrown, and the method then returns
					// null if nothing was found.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			
			if (trash.Count == 0)
			{
				return null;
			}
			return trash;
		}
		
		public RepositoryRole this[string memberName]
		{
			get
			{
				CheckTimeStamp(); // Timestamp kontrollieren
				this.OnAccess();
				RepositoryRole obj = Name(memberName) ;
				if (obj == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				}
				else
				{
					return obj;
				}
			}
		}

		/// <summary>
		/// checks if the memberName is part of the collection
		/// </summary>
		/// <param name="name">The Name to look for</param>
		/// <returns>True if found else false</returns>
		public bool ContainsName(string name)
		{
			return (Name(name)!=null);
		}


		private  RepositoryRole Name(string membername)
		{
			if( membername == null)
			{
				return null;
			}
			RepositoryRole obj = null;
			RepositoryRolesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				obj = enumerator.Current;
				// Names compare case-insensitively by upper-casing both sides; members without a
				// name are skipped and the first match in enumeration order wins.
				if (obj  != null &&  obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper())) 
				{
					return obj;
				}
			}
			return null;
		}
		#endregion
		public override string ObjectType()
		{
			return "RepositoryRole";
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


		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column's text is parsed as a GUID, so a missing or malformed value throws
			// here.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			RepositoryRole obj = Root().Factory.CreateRepositoryRole(id,this, IsReadOnly); // Filter auf sich selbst setzen
			// An object the factory returns already valid or checked out is not refreshed from the
			// row, so a checked-out object keeps its current values.
			if (obj !=null && !obj.IsValid && !obj.IsCheckedout)
			{
				obj.Refresh(dr);
			}
			try
			{
				// StampStatus is converted to an int and cast to EObjectStatus before the member
				// is initialized with it.
				EObjectStatus status = (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status,false);
				obj.PostInitialize();
			}
			catch(Exception e) 
			{} // ignored, because histroy tables doesnt have the property
			return obj;
		}

		#region methods for the explorer-view editor

		public RepositoryRole Add()
		{
			return Add(Guid.NewGuid());
		}

		public RepositoryRole Add(Guid id)
		{
			OnAccess();
			RepositoryRole obj = null;
			// A read-only collection refuses new members with CollectionIsReadOnlyException
			// instead of returning null.
			if (!this.IsReadOnly)
			{
				obj = Root().Factory.CreateRepositoryRole(id,this,this.IsReadOnly); // Filter auf sich selbst setzen
				if (obj != null)
				{
					// The member gets status New and runs PostInitialize before it is put into the
					// collection; a null from the factory is returned without being added.
					obj.InitStatus(EObjectStatus.New,true);
					obj.PostInitialize();
					AddMemberToCollection(obj);
				}
			}
			else
			{ // Fehlermeldung falls die Collections nur ReadOnly ist.
				throw new 
					CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}

		#endregion

#region RepositoryRoles Enumerator

		public class RepositoryRolesEnumerator
		{
			private IEnumerator baseEnumerator;

			public RepositoryRolesEnumerator(IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public RepositoryRole Current {
				get {
					object objKeyValuePair = baseEnumerator.Current;
					// Unwraps the DictionaryEntry from the base enumerator and casts its Value to
					// RepositoryRole.
					return (RepositoryRole) ((DictionaryEntry) objKeyValuePair).Value;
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
