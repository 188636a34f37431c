/*
 * Collection of the stored procedures that belong to one Model, keyed by Guid and built on
 * DataCollectionBase. Reads through the indexers and GetEnumerator first call CheckTimeStamp and
 * then OnAccess. Members can be found by Guid, by position (optionally through an order list) or
 * by case-insensitive name. CreateMember turns a loaded row into a member through the root's
 * factory, and Add creates a new member bound to the parent model. RummageTrashcan returns a
 * read-only collection of removed members, taken from the local trashcan or, when that is empty,
 * from a refreshed trash collection.
 */
using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary.SSO;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	/// <summary>ModelStoredProcedures system collection class</summary>
	public class ModelStoredProcedures : DataCollectionBase
	{
		#region Constructor and factory methods
		protected internal ModelStoredProcedures(DataObjectBase Parent, bool ReadOnly) : base (Parent,ReadOnly){}

		#endregion Constructor and factory methods
		
		#region Index Operator
		/// <summary>
		/// An unknown key returns null unless the root's IndexerThrowsException is set; in that
		/// case MemberDoesNotExistOrIsNotAccessibleException is thrown.
		/// </summary>
		public ModelStoredProcedure this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object member = m_diction[key];
				if(member==null && this.Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				return (ModelStoredProcedure) member;
			}
		}

		/// <summary>
		/// Without an order list, position follows enumeration order. With one, positions map to
		/// Guids, and when Index is past the list's end, dictionary members not yet listed are
		/// appended in turn. Example: the list holds 3 ids and the dictionary 5; Index 4 appends
		/// the two missing ids at positions 3 and 4, then returns the member at 4 through the Guid
		/// indexer, which may throw if the root says so.
		/// </summary>
		public ModelStoredProcedure this[int Index]
		{
			get
			{
				int myIndex = -1;
				ModelStoredProcedure myObj = null;
				
				if(m_orderlist == null)
				{
					ModelStoredProceduresEnumerator myEnumerator = GetEnumerator();
					while(myEnumerator.MoveNext())
					{
						myIndex ++;
						myObj = myEnumerator.Current;
						if(myIndex == Index)
						{
							return myObj;
						}
					}
				}
				else
				{
					if(Index >= m_orderlist.Count)
					{
						foreach(DictionaryEntry pair in m_diction)
						{
							DataObjectBase obj = (DataObjectBase) pair.Value;
							Guid id = obj.Identification();
							if(!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count, obj.Identification());
						}
					}
				
					if(Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				return null;
			}
		}	
		#endregion Index Operator

		#region public Methods
		public ModelStoredProcedures.ModelStoredProceduresEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelStoredProcedures.ModelStoredProceduresEnumerator(base.GetEnumerator());
		}
		#endregion public Methods

		#region Additional Methods (TVDataAccessTool: {Protected})
		public ModelStoredProcedures RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The result has no parent, is read-only and is flagged as trash, and it shares this
			// collection's root and where clause.
			ModelStoredProcedures removedObjs  = new ModelStoredProcedures(null, true);
			removedObjs.m_isTrash = true;
			removedObjs.Root(this.Root());
			removedObjs.m_WhereClause = m_WhereClause; // should be refreshed before extracting members from current collection
			foreach(DictionaryEntry pair in m_trashcan)
			{
				ModelStoredProcedure obj = (ModelStoredProcedure) pair.Value;
				if(obj != null) 
				{
					removedObjs.m_diction.Add(obj.Identification(), obj);
				}
			}
			// Only when the local trashcan yields nothing is the trash collection refreshed. Each
			// member found is stored in m_trashcan so that the next call can use it without
			// refreshing, and any error here is logged while the method carries on.
			if(removedObjs.Count == 0)
			{
				try
				{
					removedObjs.Refresh(true);
					foreach(DataObjectBase member in removedObjs)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(Exception ex)
				{
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}

			// Callers get null rather than an empty collection when no removed members exist.
			if(removedObjs.Count == 0)
			{
				return null;
			}
			return removedObjs;
		}

		public ModelStoredProcedure this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ModelStoredProcedure member = Name(memberName);
				if(member==null && this.Root().IndexerThrowsException) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
				return member;
			}
		}

		/// <summary>
		/// Calls Name directly, so it answers false rather than throwing even when
		/// IndexerThrowsException is set.
		/// </summary>
		public bool ContainsName(string name)
		{
			return (Name(name) != null);
		}
		
		/// <summary>
		/// Compares upper-cased names, so "Proc" and "PROC" match. A null argument returns null,
		/// members with a null Name are skipped, and the first match in enumeration order wins.
		/// </summary>
		private ModelStoredProcedure Name(string membername)
		{
			if(membername == null) return null;
			
			ModelStoredProcedure mem = null;
			ModelStoredProceduresEnumerator myEnumerator = GetEnumerator();
			while( myEnumerator.MoveNext() )
			{
				mem = myEnumerator.Current;
				if( mem!=null && mem.Name!=null && mem.Name.ToUpper().Equals(membername.ToUpper()) )
				{
					return mem;
				}
			}
			return null;
		}

		public override string ObjectType()
		{
			return "ModelStoredProcedure";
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
		
		internal Model Parent
		{
			get {return (Model) m_Parent;}
		}

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column's text is parsed into a Guid, and the factory builds the member for
			// that id.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ModelStoredProcedure mem = this.Root().Factory.CreateModelStoredProcedure(id, this, IsReadOnly);
			// Only a member that is neither valid nor checked out is refreshed from the row, so an
			// already loaded or locally edited member keeps its current values.
			if(mem!=null && !mem.IsValid && !mem.IsCheckedout)
			{
				mem.Refresh(dr);
			}
			// StampStatus is read as an int and cast to EObjectStatus before PostInitialize. Any
			// failure in this block is ignored, and the member is returned as it stands.
			try
			{
				EObjectStatus stampStatus= (EObjectStatus) Convert.ToInt32(dr["StampStatus"]);
				mem.InitStatus(stampStatus, false);
				mem.PostInitialize();
			}
			catch(Exception)
			{
			}
			return mem;
		}
		#endregion Additional Methods (TVDataAccessTool: {Protected})
		
		#region TVDataAccessTool: {Public, Protected} Methods		
		public ModelStoredProcedure Add()
		{
			return Add(Guid.NewGuid());
		}
		
		/// <summary>
		/// Throws CollectionIsReadOnlyException on a read-only collection. The new member is marked
		/// New, takes IDModel from the parent's identification and is post-initialized before it
		/// joins the collection; null is returned if the factory returns null.
		/// </summary>
		public ModelStoredProcedure Add(System.Guid id)
		{
			OnAccess();
			ModelStoredProcedure member = null;
			if(!IsReadOnly)
			{
				ModelStoredProcedure newMember = this.Root().Factory.CreateModelStoredProcedure(id, this, IsReadOnly);
				if(newMember != null)
				{
					newMember.InitStatus(EObjectStatus.New, true);
					newMember.IDModel = m_Parent.Identification();
					newMember.PostInitialize();
					AddMemberToCollection(newMember);
					member = newMember;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return member;
		}
		#endregion TVDataAccessTool: {Public, Protected} Methods	

		#region System IEnumerator wrapper class
		public class ModelStoredProceduresEnumerator
		{
			IEnumerator baseEnumerator;
			public ModelStoredProceduresEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			
			public ModelStoredProcedure Current
			{
				get 
				{
					object pair = baseEnumerator.Current;
					return (ModelStoredProcedure) ((DictionaryEntry) pair).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion System IEnumerator wrapper class
	}
}
