/*
 * Typed collection of ModelDimensionAttributeTable objects, stored in the base dictionary by Guid.
 * It can be read by Guid, by position or by enumeration, and Add creates new tables. The Guid
 * indexer and enumerator call CheckTimeStamp and OnAccess before reading. Loaded rows become
 * members through CreateMember, and RummageTrashcan returns deleted members as a separate
 * read-only collection. Add links a new table to its dimension only when the parent collection
 * belongs to a ModelDimension.
 */
using System;
using System.Collections;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	public class ModelDimensionAttributeTables:DataCollectionBase
	{
		#region Properties
		public ModelDimensionAttributeTable this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				// A key not in the dictionary yields null, or throws if the root's
				// IndexerThrowsException is set.
				object obj = m_diction[key];
				if (obj==null)
				{
					if (this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(),key);
					}
				} 
				return (ModelDimensionAttributeTable)obj;
			}
		}
		public ModelDimensionAttributeTable this[int Index]
		{
			get
			{
				int i=-1;
				ModelDimensionAttributeTable member = null;
				// With no order list, the index counts members as the enumerator yields them, and
				// an index past the end gives null.
				if (m_orderlist == null)
				{
					ModelDimensionAttributeTables.ModelDimensionAttributeTablesEnumerator e = GetEnumerator();
					while(e.MoveNext())
					{
						i++;
						member = e.Current;
						if (i==Index)
						{
							return member;
						}
					}
				} 
				else
				{ 
					// An index at or past the order list's length first appends every unlisted
					// dictionary member under keys Count, Count+1 and so on. The position is then
					// resolved to a Guid and read through the Guid indexer, and an index still out
					// of range gives null.
					if (Index>=m_orderlist.Count)
					{
						DataObjectBase dob;
						Guid guid;
						foreach (DictionaryEntry de in m_diction)
						{
							dob = (DataObjectBase)de.Value;
							guid = dob.Identification();
							if(m_orderlist.ContainsValue(guid) == false)
							{
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
							}
						}  
					}
					if (Index<m_orderlist.Count)
					{
						Guid indexguid = m_orderlist[Index];
						return this[indexguid];
					}
				}
				return null;
			}
		}
		#endregion
		#region construction/destruction
		protected internal ModelDimensionAttributeTables(DataObjectBase Parent,
			bool ReadOnly):
			base(Parent, ReadOnly)
		{
			
		}
		#endregion
		#region Methods
		public ModelDimensionAttributeTables.ModelDimensionAttributeTablesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ModelDimensionAttributeTables.ModelDimensionAttributeTablesEnumerator(base.GetEnumerator());
		}
		/// <summary>
		/// The trash view is a new read-only collection with the same root and where clause, seeded
		/// from the non-null entries in m_trashcan.
		/// </summary>
		public ModelDimensionAttributeTables RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ModelDimensionAttributeTables list = new ModelDimensionAttributeTables(null, true);
			list.m_isTrash = true;
			list.Root(this.Root());
			list.m_WhereClause = m_WhereClause;
			ModelDimensionAttributeTable obj;
			foreach (DictionaryEntry de in m_trashcan)
			{	
				obj = (ModelDimensionAttributeTable)de.Value;
				if (obj != null)
				{
					list.m_diction.Add(obj.Identification(),obj);
				}
			}
			// An empty trash cache triggers Refresh(true), whose results are stored back into
			// m_trashcan. Failures are only logged, and a trash view with no members is returned
			// as null.
			if (list.Count == 0)
			{
				try
				{
					list.Refresh(true);
					foreach (DataObjectBase dob in list)
					{
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch(Exception ex)
				{
					LOG.WriteError(ex);
				}
			} 
			if (list.Count==0) 
			{
				return null;
			} 
			return list;
		}
		public override string ObjectType()
		{return "ModelDimensionAttributeTable";}
		internal override string IdentificationColumn()
		{return "ID";}
		internal override bool IsSsoMember()
		{return false;}
		internal override bool MultipleParentType()
		{return true;}

        internal override bool CheckoutEnabled()
        { return true; }

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The Guid is parsed from the ID column's string form, and a row without a readable ID
			// throws before the factory is called.
			System.Guid ID = new System.Guid(dr[this.IdentificationColumn()].ToString());
			ModelDimensionAttributeTable member = this.Root().Factory.CreateModelDimensionAttributeTable(ID, this,this.IsReadOnly);
			if (member != null)
			{
				// Only members that are neither valid nor checked out are refreshed from the row,
				// so existing in-memory state is kept.
				if (!member.IsValid && !member.IsCheckedout)
				{
					member.Refresh(dr);
				}
				try
				{
					// Exceptions from the StampStatus conversion, InitStatus or PostInitialize are
					// caught and dropped, and the member is returned anyway.
					EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					member.InitStatus(status,false);
					member.PostInitialize();
				} 
				catch(Exception ex)
				{
					ex.GetType();
				}
			}
			return member;
		}
		public ModelDimensionAttributeTable Add()
		{
			return Add(System.Guid.NewGuid());
		}
		public ModelDimensionAttributeTable Add(System.Guid id)
		{
			OnAccess();
			ModelDimensionAttributeTable obj = null;
			// Adding to a read-only collection throws CollectionIsReadOnlyException.
			if (!this.IsReadOnly)
			{
				ModelDimensionAttributeTable member = this.Root().Factory.CreateModelDimensionAttributeTable(id, this, this.IsReadOnly);
				if (member != null)
				{
					member.InitStatus(EObjectStatus.New,true);
					// The parent dimension is assigned through the ModelDimension setter, so its
					// root check and change marking apply. With any other parent, the link is left
					// empty.
					if (m_Parent is ModelDimension)
					{
						member.ModelDimension = (ModelDimension)m_Parent;
					}					
					member.PostInitialize();
					AddMemberToCollection(member);
					obj = member;
				}
			} 
			else  
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}
		#endregion
		#region Enumerator
		/// <summary>
		/// Casts each DictionaryEntry value from the base enumerator to
		/// ModelDimensionAttributeTable.
		/// </summary>
		public class ModelDimensionAttributeTablesEnumerator
		{
			private IEnumerator baseEnumerator; 
			public ModelDimensionAttributeTablesEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			public ModelDimensionAttributeTable Current
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ModelDimensionAttributeTable)((DictionaryEntry)obj).Value;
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
