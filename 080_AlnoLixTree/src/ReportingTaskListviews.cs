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
	public class ReportingTaskListviews : DataCollectionBase
	{

		protected internal ReportingTaskListviews(DataObjectBase Parent, bool ReadOnly) : base( Parent, ReadOnly ){}


		public ReportingTaskListview this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				
				object item = m_diction[key];
				if(item == null && Root().IndexerThrowsException)
				{	// Throw exception if requested member does not exist
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				else
					return (ReportingTaskListview)item;
			}
		}
		
		public ReportingTaskListview this[int Index]
		{
			get
			{	
				int i = -1;
				ReportingTaskListview Obj = null;
				if (m_orderlist == null)
				{
					ReportingTaskListviewsEnumerator enu = GetEnumerator();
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
						return this[key];
					}
				}
				return null;
			}
		}

		public ReportingTaskListviewsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingTaskListviewsEnumerator( base.GetEnumerator() );
		}

		/// <summary>
		///	Custom enumerator class for ReportingTaskListviews.
		/// </summary>
		public class ReportingTaskListviewsEnumerator
		{
			private IEnumerator baseEnumerator;
			public ReportingTaskListviewsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingTaskListview Current
			{
				get
				{
					object current = baseEnumerator.Current;
					
					DictionaryEntry entry = (DictionaryEntry)current;
					return (ReportingTaskListview)entry.Value;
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
		public ReportingTaskListviews RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();

			// A read-only copy without parent flagged as trash; it takes over the where clause to
			// select deleted rows on refresh.
			ReportingTaskListviews col = new ReportingTaskListviews(null, true);
			col.m_isTrash = true;
			col.Root(Root());
			col.m_WhereClause = m_WhereClause;

			foreach( DictionaryEntry entry in m_trashcan )
			{
				ReportingTaskListview Obj = (ReportingTaskListview)(entry.Value); 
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
					LOG.WriteError(e);
				}
			}
			if(col.Count == 0)
				return null;
			else
				return col;
		}

		public override string ObjectType(){ return "ReportingTaskListview"; }
		internal override string IdentificationColumn(){ return "ID"; }
		internal override bool IsSsoMember(){ return false; }
		internal override bool MultipleParentType(){ return true; }
		internal override bool CheckoutEnabled(){ return true; }

		internal ReportingTaskReport Parent
		{
			get
			{	return (ReportingTaskReport)m_Parent; }
		}	
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id;
			id = new Guid(dr[this.IdentificationColumn()].ToString());
			ReportingTaskListview newMem = Root().Factory.CreateReportingTaskListview(id, this, IsReadOnly);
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
		public ReportingTaskListview Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Create new object with the given Guid.
		/// </summary>
		/// <returns>The object</returns>
		/// <remarks>The object is this moment just in memory
		/// This is applicable only for decendents of DataCollectionBase </remarks> 
		public ReportingTaskListview Add(Guid id)
		{
			OnAccess();
			ReportingTaskListview value = null;
			if (!IsReadOnly)
			{
				ReportingTaskListview newMem = Root().Factory.CreateReportingTaskListview(id, this, IsReadOnly);
				if (newMem != null)
				{
					newMem.InitStatus( EObjectStatus.New, true );
					// The new list view is tied to the owning report's id before it enters the
					// collection.
					newMem.IDReportingTaskReport = m_Parent.Identification();
					newMem.PostInitialize();
					this.AddMemberToCollection(newMem);
					value = newMem;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return value;

		}

	}	//	End of class ReportingTaskListviews

}	//	End of namespace
