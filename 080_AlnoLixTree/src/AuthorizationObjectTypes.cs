/*
 * Typed collection of authorization object types layered on DataCollectionBase. Lookups by Guid,
 * by name and by position go through CheckTimeStamp and OnAccess before reading the shared
 * dictionary; the positional indexer can also follow an explicit order list. The enum indexer maps
 * an enum value to its fixed Guid and reuses the Guid lookup. CreateMember and Add build members
 * through the root's factory and mark them New. RummageTrashcan returns a separate read-only
 * collection of trashed members, refilled from the database when the trashcan is empty.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;


namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for AuthorizationObjectTypes.
	/// </summary>
	public class AuthorizationObjectTypes : DataCollectionBase
	{
		#region Constructor

		protected internal AuthorizationObjectTypes (
			DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly) {}

		#endregion

		#region Indexers

		/// <summary>
		/// Return object by Identification
		/// </summary>
		public new AuthorizationObjectType this[Guid key]
		{
			// A missing key yields null unless the root's IndexerThrowsException flag is set, in
			// which case the lookup throws instead.
			get
			{
				CheckTimeStamp();
				OnAccess();

				object retObj = m_diction[key];
				if (retObj == null && Root().IndexerThrowsException) 
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

				return (AuthorizationObjectType)retObj;
			}
		}

		/// <summary>
		/// Return object by index
		/// </summary>
		public new AuthorizationObjectType this[int Index]
		{
			// Without an order list, the position follows dictionary enumeration order. With one,
			// members whose id is not yet listed are appended whenever the index reaches past the
			// list. For example, a list of 3 ids over 5 members with index 4 appends the 2 missing
			// ids at positions 3 and 4, then returns the member for position 4 through the Guid
			// indexer.
			get
			{
				int i = -1;
				AuthorizationObjectType obj = null;

				if(this.m_orderlist==null)
				{
					AuthorizationObjectTypesEnumerator Enumerator = this.GetEnumerator();
					while(Enumerator.MoveNext())
					{
						i++;
						obj = Enumerator.Current;
						if (i == Index)
							return obj;
					}
				}
				else
				{
					if(Index>=this.m_orderlist.Count)
					{
						foreach(DictionaryEntry entry in this.m_diction)
						{
							DataObjectBase myobj = (DataObjectBase)entry.Value;
							Guid id=myobj.Identification();
							if(!this.m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(this.m_orderlist.Count,myobj.Identification());
							}
						}
					}

					if(Index<this.m_orderlist.Count)
					{
						Guid id=this.m_orderlist[Index];
						return this[id];
					}
				}
				return null ;
			}
		}

		public new AuthorizationObjectTypesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new AuthorizationObjectTypesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Return collection of members in the trashcan
		/// </summary>
		public new AuthorizationObjectTypes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			AuthorizationObjectTypes col = new AuthorizationObjectTypes(null, true);
			col.m_isTrash = true;
			col.Root(Root());
			col.m_WhereClause = m_WhereClause;
			foreach(object member in m_trashcan)
			{
				AuthorizationObjectType obj = (AuthorizationObjectType)((DictionaryEntry)member).Value;
				if (obj != null)
				{
					col.m_diction.Add(obj.Identification(), obj);
				}
			}
			if (col.Count == 0)
			{
				try
				{
					col.Refresh(true);
					foreach(DataObjectBase obj in col)
					{
						m_trashcan[obj.Identification()] = obj;
					}
				}
				catch(Exception err)
				{
					AlnoLix.Tools.Log.LOG.WriteError(err);
				}
			}
			if (col.Count == 0)
				return null;
			return col;
		}

		/// <summary>
		/// Return object by name
		/// </summary>

		public new AuthorizationObjectType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();

				AuthorizationObjectType obj = Name(memberName);
				if (obj == null && Root().IndexerThrowsException) 
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);

				return obj ;
			}
		}

		public new bool ContainsName(string name)
		{
			return (Name(name) != null);
		}

		/// <summary>
		/// Return object by Name 
		/// </summary>
		private AuthorizationObjectType Name(string membername)
		{
			if (membername == null)
				return null;

			AuthorizationObjectType obj = null;

			AuthorizationObjectTypesEnumerator Enumerator = GetEnumerator();
			while(Enumerator.MoveNext())
			{
				obj = Enumerator.Current;
				if (obj != null)
					if (obj.Name != null && obj.Name.ToUpper().Equals(membername.ToUpper()))
						return obj ;

			}
			return null;
		}

		/// <summary>
		/// Return object by enum value..
		/// </summary>
		public AuthorizationObjectType this[EAuthorizationObjectType enumKey]
		{
			get
			{
				Guid key = AuthorizationObjectType.GetEnumID(enumKey);

				return this[key];
			}
		}

		#endregion

		#region Implement abstract
		
		public override string ObjectType()
		{
			return "AuthorizationObjectType";
		}

		internal override string IdentificationColumn()
		{
			return "ID";
		}

		internal override bool IsSsoMember ()
		{
			return false;
		}

		internal override bool MultipleParentType ()
		{
			return true;
		}

		internal override bool CheckoutEnabled ()
		{
			return false;
		}

		/// <summary>
		/// Refreshes the new member from the row only when it is neither valid nor checked out, so
		/// existing or edited state is not overwritten. Any exception from status initialisation is
		/// swallowed, and the member is returned regardless.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid Identification = new Guid (dr[IdentificationColumn()].ToString());
			AuthorizationObjectType member = Root().Factory.CreateAuthorizationObjectType (Identification, this, IsReadOnly);
			if (member != null && !member.IsValid && !member.IsCheckedout)
			{
				member.Refresh(dr);
			}
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus _status = AlnoLix.ServerAPI.Database.EObjectStatus.New;
				member.InitStatus(_status,false);
				member.PostInitialize();
		
			}
			catch(Exception)
			{
			}

			return member;
		}

		#endregion

		#region Add Method

		public AuthorizationObjectType Add ()
		{
			return Add (System.Guid.NewGuid());
		}

		/// <summary>
		/// A read-only collection throws instead of adding. A null factory result returns null and
		/// adds nothing.
		/// </summary>
		public AuthorizationObjectType Add (System.Guid id)
		{
			OnAccess();

			AuthorizationObjectType retObj = null;
			if (!IsReadOnly)
			{
				AuthorizationObjectType obj = Root().Factory.CreateAuthorizationObjectType(id, this, IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(ServerAPI.Database.EObjectStatus.New, true);
					obj.PostInitialize();

					AddMemberToCollection(obj);

					retObj = obj;
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());

			return retObj;
		}
		#endregion

		#region AuthorizationObjectTypesEnumerator

		public class AuthorizationObjectTypesEnumerator
		{
			private System.Collections.IEnumerator baseEnumerator;

			public AuthorizationObjectTypesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public AuthorizationObjectType Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (AuthorizationObjectType)((DictionaryEntry)obj).Value;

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
