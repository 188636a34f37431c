#region Using directives

using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.Tools.Log;

using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;

#endregion

namespace AlnoLix.Tree
{
	/// <summary>
	///	IMPORTANT!! 
	/// </summary>
	/// <remarks>
	///	DO NOT MODIFY THIS FILE - IT IS AUTO-GENERATED.<br></br>
	///	ALL MANUAL CHANGES WILL BE LOST!
	/// </remarks> 
	public class SsoCustomUserPropertyValues : DataCollectionBase
	{

		protected internal SsoCustomUserPropertyValues(DataObjectBase Parent, bool ReadOnly) : base( Parent, ReadOnly ){}


		public SsoCustomUserPropertyValue this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object item = m_diction[key];
				// A missing key gives null unless the root is set to throw for absent members.
				if(item == null && Root().IndexerThrowsException)
				{	// Throw exception if requested member does not exist
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				else
					return (SsoCustomUserPropertyValue)item;
			}
		}
		
		public SsoCustomUserPropertyValue this[int Index]
		{
			get
			{	
				int i = -1;
				SsoCustomUserPropertyValue Obj = null;
				if (m_orderlist == null)
				{
					SsoCustomUserPropertyValuesEnumerator enu = GetEnumerator();
					while(enu.MoveNext())
					{
						i++;
						Obj = enu.Current;
						if (i == Index)
							return Obj;
					}
				}
				else
				{
					// When the order list is shorter than the index, members not yet listed are
					// appended with keys Count, Count+1 and so on, so positions stay contiguous
					// from zero.
					if (Index >= m_orderlist.Count)
					{
						// Dictionary order decides the positions of appended members, so they may
						// differ between runs.
						foreach( DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)(entry.Value);
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count,member.Identification());//had problems with indexes not begining at 0
						}
					}
					if (Index < m_orderlist.Count)
					{
						Guid key = m_orderlist[Index];
						// Goes through the Guid indexer, so a listed id no longer in the
						// collection can throw or give null.
						return this[key];
					}
				}
				return null;
			}
		}

		public SsoCustomUserPropertyValuesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new SsoCustomUserPropertyValuesEnumerator( base.GetEnumerator() );
		}

		/// <summary>
		///	Custom enumerator class for SsoCustomUserPropertyValues.
		/// </summary>
		public class SsoCustomUserPropertyValuesEnumerator
		{
			private IEnumerator baseEnumerator;
			public SsoCustomUserPropertyValuesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public SsoCustomUserPropertyValue Current
			{
				get
				{
					object current = baseEnumerator.Current;
					
					DictionaryEntry entry = (DictionaryEntry)current;
					return (SsoCustomUserPropertyValue)entry.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// THIS Method retrieves the trashcan related to the corresponding collection<br></br>
		/// CAUTION: ! elements have to obtain a valid refresh in order to return their valid properties
		/// !
		///	m_trashcan is a collection of DataObjectBase based Types.
		/// </summary>
		/// <returns></returns>		
		public SsoCustomUserPropertyValues RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			SsoCustomUserPropertyValues col = new SsoCustomUserPropertyValues(null, true);
			// A read-only copy without parent flagged as trash; it takes over the where clause to
			// select deleted rows on refresh.
			col.m_isTrash = true;
			col.Root(Root());
			col.m_WhereClause = m_WhereClause;

			foreach( DictionaryEntry entry in m_trashcan )
			{
				SsoCustomUserPropertyValue Obj = (SsoCustomUserPropertyValue)(entry.Value); 
				if (Obj != null) 
					col.m_diction.Add(Obj.Identification(), Obj);		
			}
			// Only when the cached trashcan is empty is the database asked, and the loaded members
			// are cached back for later calls.
			if(col.Count == 0)
			{
				try
				{
					col.Refresh(true);
					foreach (DataObjectBase objRef in col)
					{
						m_trashcan[objRef.Identification()] = objRef;
					}
				}
				catch( Exception e)
				{
					// A failed load is only logged, so the caller sees null instead of an
					// exception.
					LOG.WriteError(e);
				}
			}
			// An empty trashcan gives null, never an empty collection.
			if(col.Count == 0)
				return null;
			else
				return col;
		}

		public override string ObjectType(){ return "SsoPropertyValue"; }
		internal override string IdentificationColumn(){ return "ID"; }
		internal override bool IsSsoMember(){ return true; }
		internal override bool MultipleParentType(){ return true; }
		internal override bool CheckoutEnabled(){ return true; }

		internal SsoCustomUser Parent
		{
			get
			{	return (SsoCustomUser)m_Parent; }
		}	
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id;
			id = new Guid(dr[this.IdentificationColumn()].ToString());
			SsoCustomUserPropertyValue newMem = Root().Factory.CreateSsoCustomUserPropertyValue(id, this, IsReadOnly);
			// Objects already valid or checked out keep their in-memory state instead of being
			// overwritten from the row.
			if (newMem != null && !newMem.IsValid && !newMem.IsCheckedout)
			{				
				newMem.Refresh(dr);
			}
			try
			{
				// A missing or unconvertible status column is swallowed, leaving the member
				// without an initialised status.
				EObjectStatus objStatus = (EObjectStatus)(Convert.ToInt32(dr["StampStatus"]));
				newMem.InitStatus(objStatus,false);
				newMem.PostInitialize();
			}
			catch( Exception)
			{
			}			
			return newMem;
		}

		/// <summary>
		/// Create new object with a new Guid.
		/// </summary>
		/// <returns>The object</returns>
		public SsoCustomUserPropertyValue Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Create new object with the given Guid.
		/// </summary>
		/// <returns>The object</returns>
		/// <remarks>The object is this moment just in memory
		/// This is applicable only for decendents of DataCollectionBase </remarks> 
		public SsoCustomUserPropertyValue Add(Guid id)
		{
			OnAccess();
			SsoCustomUserPropertyValue value = null;
			if (!IsReadOnly)
			{
				SsoCustomUserPropertyValue newMem = Root().Factory.CreateSsoCustomUserPropertyValue(id, this, IsReadOnly);
				if (newMem != null)
				{
					// A new member starts as checked out and unsaved, and is linked to the
					// parent's id before it enters the collection.
					newMem.InitStatus( EObjectStatus.New, true );
					newMem.IDCombAuthObj = m_Parent.Identification();
					newMem.PostInitialize();
					this.AddMemberToCollection(newMem);
					value = newMem;
				}
			}
			else
			{
				// Read-only collections refuse creation instead of returning null.
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return value;

		}

	}	//	End of class SsoCustomUserPropertyValues

}	//	End of namespace
