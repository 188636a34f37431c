using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerLibrary;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// A aggregation class of ReportingBookReport.
	///</summary>
	public class ReportingBookReports : DataCollectionBase
	{
		/// <summary>
		/// A null parent is accepted; RummageTrashcan builds its collection that way and sets the
		/// root separately.
		/// </summary>
		protected internal ReportingBookReports(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		
		#region Indexer (Retrieve DataObject by index)
		
		///<summary>
		///Returns the ReportingBookReport with the key Key.
		///</summary>
		///<param name="key">Guid</param>
		public ReportingBookReport this[System.Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
                // A missing key yields null unless the root is set to throw, in which case the
                // exception names this collection's object type.
                object o = m_diction[key];
                if (o == null && Root().IndexerThrowsException)
                {
                    throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
                }
                return (ReportingBookReport)o;
			}
		}
		
		///<summary>
		///Returns the ReportingBookReport with the index Index. This Property is slow in creating the collection and in browsing through the collection! It must have an OrderClause or will be ordered by Status automatically. If an OrderClause is given, you need another OrderClause for the management data.
		///</summary>
		///<param name="Index"></param>
		public ReportingBookReport this[int Index]
		{
			get
			{
				int i = -1;
				ReportingBookReport el = null;

				// Without an order list, items come back in dictionary enumeration order, so an
				// index is only stable while the collection is unchanged.
				if (this.m_orderlist == null)
				{
					foreach (ReportingBookReport innerEl in this)
					{
						i++;
						el = innerEl;
						if (Index == i) return el;
					}
				}
				else
				{
					// Members that are not yet in the order list are appended at the end, in
					// dictionary order. This lets an index past the ordered part still reach them.
					if (Index >= m_orderlist.Count)
					{
						foreach (DictionaryEntry pair in m_diction)
						    {
						        DataObjectBase member = (DataObjectBase)pair.Value;
						        Guid memberId = member.Identification();
						        if (m_orderlist.ContainsValue(memberId) == false)
						        {
						            m_orderlist.Add(m_orderlist.Count, member.Identification());
						        }
						    }
					}
					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}
				// An index that is negative or past the last member returns null rather than
				// throwing.
				return null;
			}
		}
		
		#endregion
		
		#region public Functions

		///<summary>
		///Returns an enumerator that can iterate through the collection.
		///</summary>
		public ReportingBookReportsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingBookReportsEnumerator(base.GetEnumerator());
		}
		
		///<summary>
		///Fills a new created collection of all deleted ReportingBookReports.
		///</summary>
		public ReportingBookReports RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The result is a separate read-only collection flagged as trash and sharing this
			// where clause, so Refresh loads the deleted rows for the same filter.
			ReportingBookReports ret = new ReportingBookReports(null, true);
			ret.m_isTrash = true;
			ret.Root(Root());
			ret.m_WhereClause = m_WhereClause;
			
			foreach (DictionaryEntry entry in m_trashcan)
			{
				ReportingBookReport child = (ReportingBookReport)entry.Value;
				if (child != null)
				{
					ret.m_diction.Add(child.Identification(), child);
				}
			}
			// Cached trash entries are used when present; only an empty cache triggers a load,
			// whose results are then cached back into this collection.
			if (ret.Count == 0)
			{
				// no refresh on trashcan is pending, so we have to refresh now:
				try
				{
					ret.Refresh(true);
				    foreach (DataObjectBase member in ret)
				    {
				        this.m_trashcan[member.Identification()] = member;
				    }
				}
				catch (Exception ex)
				{
				    // Load failures are logged and swallowed, so the caller sees only a null
				    // result.
				    LOG.WriteError(ex);
				}
			}
			// null rather than an empty collection means no deleted members.
			return ret.Count == 0 ? null : ret;
		}

		#endregion
		
		#region Interface implementation
		
		public override string ObjectType()
		{
			return "ReportingBookReport";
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

		internal DataObjectBase Parent
		{
			get { return m_Parent; }
		}
		
		/// <summary>
		/// Create a new <see cref="DataObjectBase"/> instance to fill the enumeration with the values of the <see cref="DataRow"/>.
		/// </summary>
		/// <param name="dr"><see cref="DataRow"/></param>
		/// <remarks>Called by <see cref="DataCollectionBase.Refresh()"/>.</remarks> 
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			
			Guid _ID = new Guid(dr[IdentificationColumn()].ToString()); 
            
			
			// The report type column is read along with the ID because the factory needs both to
			// build the object.
			ReportingBookReport obj = Root().Factory.CreateReportingBookReport(_ID, new Guid(dr["IDReportingBookReportType"].ToString()), this, this.IsReadOnly);

			if (obj != null)
			{
				// A valid or checked-out instance keeps its in-memory state and is not overwritten
				// from the row.
				if (!obj.IsValid && !obj.IsCheckedout) obj.Refresh(dr);
			}
			try
			{
				// A missing or unconvertible StampStatus is ignored, which leaves the status and
				// PostInitialize unapplied for that member.
				EObjectStatus stat = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				obj.InitStatus(stat, false);
				obj.PostInitialize();
			}
			catch(Exception)
			{
			    // ignore 
			}
			return obj;
		}
		#endregion
		
		#region Add

		///<summary>
		///Creates a new ReportingBookReport object, initializes it and returns it. No further properties can be changed or initialized. You need Edit-Rights. = true;
		///</summary>
		public ReportingBookReport Add(Guid idIDReportingBookReportType) 
		{
			return  Add(System.Guid.NewGuid(), idIDReportingBookReportType);
		}

		///<summary>
		///Creates a new ReportingBookReport object, initializes it and returns it. No further properties can be changed or initialized. You need Edit-Rights. = true;
		///</summary>
		public ReportingBookReport Add(Guid id, Guid idIDReportingBookReportType)
		{
			OnAccess();
			ReportingBookReport newItem = null;
			if (IsReadOnly == false)
			{
				ReportingBookReport innerObj = Root().Factory.CreateReportingBookReport(id, idIDReportingBookReportType, this, IsReadOnly);
				if (innerObj != null)
				{
					// Status is set to new before the type and parent links are assigned, and
					// PostInitialize runs last, after all of them are set.
					innerObj.InitStatus(EObjectStatus.New, true);
					innerObj.ReportingBookReportTypeID = idIDReportingBookReportType;
					// The parent can be either a ReportingBook or a ReportingReport, and only the
					// matching link is filled.
					if (m_Parent is ReportingBook)
					{
						innerObj.ReportingBook = (ReportingBook)m_Parent;
					}
					if (m_Parent is ReportingReport)
					{
						innerObj.ReportingReport = (ReportingReport)m_Parent;
					}
					innerObj.PostInitialize();
					this.AddMemberToCollection(innerObj);
					newItem = innerObj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return newItem;

		}
		#endregion

		/// <summary>
		/// The foreach enumerator unwraps the DictionaryEntry items of the base enumerator into
		/// typed reports.
		/// </summary>
		public class ReportingBookReportsEnumerator
		{
			private IEnumerator baseEnumerator;
			
			public ReportingBookReportsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			
			public ReportingBookReport Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					return (ReportingBookReport)((DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
		
	}
}
