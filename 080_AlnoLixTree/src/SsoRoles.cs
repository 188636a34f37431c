/*
 * Collection of SsoRole members held in the inherited Guid-keyed dictionary m_diction. Reads
 * usually pass through CheckTimeStamp and OnAccess first. Roles are looked up by id, by position
 * through an optional order list, or by case-insensitive name. Add creates new roles through
 * Root().Factory with status New, and RummageTrashcan returns deleted roles as a separate
 * read-only collection.
 */
using System;
using System.Collections;
using AlnoLix.Tools.Log;
namespace AlnoLix.Tree
{
	/// <summary>
	/// Summary description for SsoRoles.
	/// </summary>
	public class SsoRoles : DataCollectionBase
	{

		// reference structure

				
		// constructor
		protected internal SsoRoles (DataObjectBase Parent, bool ReadOnly) : base (Parent, ReadOnly) {			
		}

		
		// internal enumerator
		public class SsoRolesEnumerator 
		{
			private IEnumerator baseEnumerator;
			//constructor
			public  SsoRolesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			// do move next
			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}
			// return current item
			public SsoRole Current 
			{
				get 
				{
					object current = baseEnumerator.Current;
					return (SsoRole) ((DictionaryEntry) current).Value;
				}
			}
			// reset enumerator
			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		}		
		// to get item by Key
		public SsoRole this[Guid key] {

			get {
				// A missing key gives null, or an exception when Root().IndexerThrowsException is
				// true.
				this.CheckTimeStamp();
				this.OnAccess();

				object res = m_diction[key];
				if ( res == null && this.Root().IndexerThrowsException == true )
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(),key);
				}
				return (SsoRole) res;
			}

		}
		// to get item by Index in collection
		public SsoRole this[int Index] {

			get {

				int i = -1;

				SsoRole current = null;

				// With no order list, Index counts through the dictionary's enumeration order.
				// Negative or too large values end in null.
				if ( m_orderlist == null )
				{
					SsoRolesEnumerator enumerator = this.GetEnumerator();
					while (enumerator.MoveNext())
					{
						i = i + 1;
						current = enumerator.Current;
						if ( i == Index )
						{
							return current;
						}
					}					
				}
				else
				{
					// Roles absent from the order list are appended at the current Count, keeping
					// positions contiguous. For example, with 1 id listed and 2 roles stored,
					// Index 1 appends the second role under key 1 and returns it.
					if ( Index >= m_orderlist.Count )
					{
						DataObjectBase obj;
						Guid id;
						foreach ( DictionaryEntry entry in m_diction)
						{
							obj = (DataObjectBase) entry.Value;
							id = obj.Identification();
							if ( !m_orderlist.ContainsValue(id) )
							{
								m_orderlist.Add(m_orderlist.Count,obj.Identification());
							}
						}
					}
					if ( Index < m_orderlist.Count )
					{
						Guid key = m_orderlist[Index];
						// Goes through the Guid indexer, so the time-stamp check runs and a
						// vanished role may throw.
						return this[key];
					}

				}				
				return null;
			}

		}

		// to get enumerator for collection
		public SsoRolesEnumerator GetEnumerator() 
		{
			this.CheckTimeStamp();
			this.OnAccess();

			return new SsoRolesEnumerator(base.GetEnumerator());
		}
       
		// to get deleted contents of this collection
		public SsoRoles RummageTrashcan()
		{
			this.CheckTimeStamp();
			this.OnAccess();

			// The trash view has no parent, is read-only, carries the trash flag, and shares this
			// collection's root and where clause.
			SsoRoles col = new SsoRoles(null,true);
			col.m_isTrash = true;
			col.Root(this.Root());
			col.m_WhereClause = this.m_WhereClause;

			SsoRole obj;
			foreach (object o in this.m_trashcan)
			{
				obj = (SsoRole) ((System.Collections.DictionaryEntry) o ).Value;
				if ( obj != null )
				{
					col.m_diction.Add(obj.Identification(),obj);
				}
		  	}

			// An empty cache triggers Refresh, and each loaded role is written back into
			// m_trashcan by id for later calls. Exceptions are logged only, and the method then
			// returns null rather than an empty collection.
			if ( col.Count == 0 )
			{
				try
				{
					col.Refresh(true);
					foreach ( DataObjectBase member in col)
					{
						this.m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception ex)
				{
					LOG.WriteError(ex);
				}
			}
			if ( col.Count == 0 ) 
				return null;
			else 
				return col;
		}
		// to get item by name
		public SsoRole this[string memberName] {
			
			get {
				this.CheckTimeStamp();
				this.OnAccess();

				SsoRole obj = Name(memberName);
				if ( obj == null && this.Root().IndexerThrowsException == true )
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(),memberName);
				}
				return obj;
			}
		}
		public bool ContainsName(string name)
		{
			return Name(name) != null;
		}
		// to get item by name
		private SsoRole Name(string membername) 
		{
			if ( membername == null )
			{
				return null;
			}

			SsoRole current = null;
			SsoRolesEnumerator enumerator = this.GetEnumerator();
			while (enumerator.MoveNext())
			{
				current = enumerator.Current;
				if ( ( current != null ) )
				{
					if ( current.Name != null )
					{
						// Names match case-insensitively through ToUpper on both sides. Roles with
						// a null Name are skipped, and the first match wins.
						if ( current.Name.ToUpper().Equals(membername.ToUpper() ) )
						{
							return current;
						}
					}
				}
			}
			
			return null;
		}
		
		
		#region ReferenceStructure

		public override string ObjectType() { return "SsoRole"; }

		internal override string IdentificationColumn() { return "ID"; }

		internal override bool IsSsoMember() { return true; }

		internal override bool MultipleParentType() { return true; }
		
		internal override bool CheckoutEnabled() { return true; }

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID column must hold a Guid string, or the Guid constructor throws.
			Guid id =  new Guid(dr[this.IdentificationColumn()].ToString());
			SsoRole obj = this.Root().Factory.CreateSsoRole(id , this,this.IsReadOnly);
			if ( obj != null )
			{
				// Row data is applied only to a role that is neither valid nor checked out, so a
				// checked-out role is not overwritten.
				if ( obj.IsValid == false && obj.IsCheckedout == false )
				{
					obj.Refresh(dr);
				}
			}

			try
			{
				// Status comes from StampStatus. Any failure in this block is swallowed, and the
				// role is still returned.
				ServerAPI.Database.EObjectStatus status = (ServerAPI.Database.EObjectStatus) System.Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(status,false);
				obj.PostInitialize();
			}
			catch(Exception) {}
	
			return obj;
		}
		public SsoRole Add()
		{
			return this.Add(Guid.NewGuid());
		}
		public SsoRole Add(Guid id)
		{
			this.OnAccess();

			SsoRole obj = null;
						
			// A read-only collection throws CollectionIsReadOnlyException. Otherwise the new role
			// gets status New and joins the collection, and a null from the factory is returned
			// without being added.
			if (this.IsReadOnly == false )
			{
				obj = this.Root().Factory.CreateSsoRole(id, this,this.IsReadOnly);
				if ( obj != null )
				{
					obj.InitStatus(ServerAPI.Database.EObjectStatus.New,true);
					obj.PostInitialize();
					this.AddMemberToCollection(obj);					
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return obj;
		}
		#endregion
		
	}
	
}
