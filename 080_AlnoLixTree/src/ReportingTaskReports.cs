/*
 * A typed collection of ReportingTaskReport objects built on DataCollectionBase. Members sit in
 * the inherited dictionary keyed by Guid and can be looked up by key, by position or through a
 * wrapper enumerator that casts each dictionary entry. CreateMember turns database rows into
 * members, and Add makes new members with fresh status. RummageTrashcan gathers trashcan members
 * into a separate read-only collection, loading them from the server when none are held in memory.
 */
using System;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Replication.MergeManager;

namespace AlnoLix.Tree
{
	public class ReportingTaskReports : DataCollectionBase
	{

		protected internal ReportingTaskReports(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}

		public ReportingTaskReport this[System.Guid key]
		{
			get {
				CheckTimeStamp();			
				OnAccess();
				object val = m_diction[key];
				// A missing key yields null, unless the root is configured to make indexers throw.
				if (val == null && Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
				return (ReportingTaskReport) val;
			}
		}

		
		/// <summary>
		/// Counting starts at -1 so that Index 0 is the first member. Without an order list, Index
		/// 2 returns the third member the enumerator yields. An Index past the end returns null.
		/// </summary>
		public ReportingTaskReport this[int Index]
			{
			get {
				int i=-1;
				ReportingTaskReport o;
				if (m_orderlist == null)
				{
					ReportingTaskReportsEnumerator enu = GetEnumerator();
					while (enu.MoveNext())
					{
						i++;
						o=enu.Current;
						if (i==Index) return o;
					}
				}
				else
				{
					// Members added after the order list was built are appended at the next free
					// positions. The list only grows this way when a caller asks for a position
					// beyond it.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry entry in m_diction) 
						{
							DataObjectBase dob = (DataObjectBase) entry.Value;
							System.Guid id = dob.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, dob.Identification());
							}
						}
					}

					if (Index<m_orderlist.Count) 
					{	
						// Position lookup resolves to a Guid and then goes through the keyed
						// indexer, so the timestamp check and the throw-on-missing rule apply here
						// too.
						System.Guid key=m_orderlist[Index];
						return this[key];
					}
				}
				return null;
			}
		}


		/// <summary>
		/// Each enumeration first checks the timestamp and triggers access, so the members can be
		/// refreshed before iteration.
		/// </summary>
		public ReportingTaskReportsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();	
			return new ReportingTaskReportsEnumerator(base.GetEnumerator());
		}

		//creates a dw collection of items in the trashcan
		public ReportingTaskReports RummageTrashcan()
		{
			// The result is a new parentless, read-only collection marked as trash. It shares this
			// collection's root and where clause, so a refresh queries the same filter.
			CheckTimeStamp();
			OnAccess();
			ReportingTaskReports trash = new ReportingTaskReports(null, true);
			trash.m_isTrash = true;
			trash.Root(Root());
			trash.m_WhereClause = m_WhereClause;
			foreach (object objLoopVariable in m_trashcan) 
			{
				ReportingTaskReport member =  (ReportingTaskReport)((DictionaryEntry)objLoopVariable).Value;
				if (member != null)
				{
					trash.m_diction.Add(member.Identification(), member);
				}
			}
			//load member but apply local trashcan behavior...
			if (trash.Count == 0)
			{
				// The server is queried only when the in-memory trashcan held no members. Loaded
				// members are cached back into m_trashcan, so a later call finds them without a
				// query. Any error is logged and treated as an empty result.
				try
				{
					trash.Refresh(true);
					foreach (DataObjectBase dob in trash)
					{
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch (Exception ex){
          LOG.WriteError(ex);
          // ignore any error
				}
			}
			// An empty trashcan gives null, not an empty collection.
			if (trash.Count == 0)
			{
				return null;
			}
			else
			{
				return trash;
			}
		}

		public override string ObjectType()
		{
			return "ReportingTaskReport";
		}

		internal override string  IdentificationColumn()
		{
			return ReportingTaskReport.MEMBER_ID;
		}

		internal override bool  IsSsoMember()
		{
			return (false);
		}

		internal override bool  MultipleParentType()
		{
			return (true);
		}

		internal override bool  CheckoutEnabled()
		{
			return true;
		}
		
		
		/// <summary>
		/// The key comes from the identification column. The row refreshes the object only when it
		/// is neither valid nor checked out, so loaded or locally edited state is not overwritten.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
	 		System.Guid key=new System.Guid(dr[IdentificationColumn()].ToString());
			ReportingTaskReport dob = this.Root().Factory.CreateReportingTaskReport(key, this, IsReadOnly);
			if (dob != null)
			{
				if (!dob.IsValid && !dob.IsCheckedout)
				{
					dob.Refresh(dr);
				}
				try
				{
					// Status and post-initialisation sit inside a swallowing try. A row without a
					// usable StampStatus still returns the object, just without that setup.
					EObjectStatus status = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					dob.InitStatus(status, false);
					dob.PostInitialize();
				}
				catch (Exception)
				{
				}
			}
			return dob;
		}

		public ReportingTaskReport Add()
		{
			System.Guid id=System.Guid.NewGuid();
			return Add(id);
		}

		/// <summary>
		/// This overload throws on a read-only collection. It returns null only when the factory
		/// yields none. When the parent is a ProjectTask, the new report is linked to it before
		/// post-initialisation.
		/// </summary>
		public ReportingTaskReport Add(System.Guid id)
		{
			OnAccess();
			ReportingTaskReport dob_Return = null;
			if (!IsReadOnly)
			{
				ReportingTaskReport dob =  this.Root().Factory.CreateReportingTaskReport(id, this, IsReadOnly);
				if (dob != null)
				{
					dob.InitStatus(EObjectStatus.New, true);
					if (m_Parent is ProjectTask)
					{
						dob.ProjectTask = (ProjectTask)m_Parent;
					}
					dob.PostInitialize();
					AddMemberToCollection(dob);
					dob_Return = dob;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}

			return dob_Return;

		}

		//custom enumerator class
		public class ReportingTaskReportsEnumerator
		{
			/// <summary>
			/// The wrapped enumerator comes from the dictionary, so each item is a DictionaryEntry.
			/// </summary>
			private IEnumerator baseEnumerator;

			public ReportingTaskReportsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator=baseEnum;
			}
			
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingTaskReport Current
			{
				get{
					object current=baseEnumerator.Current;
					// Only the entry's value is returned; the Guid key is dropped.
					return (ReportingTaskReport)((DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}

		}


	}

} // namespace AlnoLix.Tree
