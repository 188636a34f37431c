/*
 * Typed collection of ReportingBookReportAction members built on DataCollectionBase. Members live
 * in m_diction, keyed by their Guid. Lookups by key go through the Guid indexer. Lookups by
 * position either walk the enumerator or use m_orderlist, which maps positions to ids. Members
 * come from data rows through CreateMember or are made new by Add, which also links them to a book
 * or report parent. RummageTrashcan returns deleted members as a separate read-only collection and
 * caches them in m_trashcan.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using AlnoLix.Tools;
using System.Data;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	public class ReportingBookReportActions: DataCollectionBase
	{
		protected internal ReportingBookReportActions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly) 
		{
		}

		/// <summary>
		/// Every lookup first runs CheckTimeStamp and OnAccess. A null result is returned as null
		/// unless the root is set to throw.
		/// </summary>
		public ReportingBookReportAction this[Guid key] 
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				object item = m_diction[key];
				if (item == null && Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				else 
					return (ReportingBookReportAction)item;
			}	
		} 
		
		/// <summary>
		/// Without an order list, members are counted from -1 as they are enumerated, so Index 2
		/// returns the third member. A negative or too-large Index gives null.
		/// </summary>
		public ReportingBookReportAction this[int Index] 
		{
			get 
			{
				int root = -1;
				if (m_orderlist == null) 
				{
					ReportingBookReportAction ReportingBookReportAction = null;
					ReportingBookReportActionsEnumerator enumerator = GetEnumerator();
					while(enumerator.MoveNext()) 
					{
						root++;
						ReportingBookReportAction = enumerator.Current;
						if (root == Index)
							return ReportingBookReportAction;
					}
				}
				else 
				{
					//the order list is completed with the ids of members not yet listed in it
					if (Index >= m_orderlist.Count)
					{
						// Example: the order list holds 0→A and 1→B, and m_diction holds A, B and
						// C. For Index 2, C is appended at position 2 and is then returned.
						foreach (DictionaryEntry entry in m_diction)
						{
							DataObjectBase dataObjectBase = (DataObjectBase)entry.Value;
							Guid objID = dataObjectBase.Identification();

							if (m_orderlist.ContainsValue(objID) == false)
								m_orderlist.Add(m_orderlist.Count, dataObjectBase.Identification());
						}

					}
					
					if (Index < m_orderlist.Count)
					{
						Guid guid = m_orderlist[Index];
						// Going through the Guid indexer applies its timestamp check and its
						// null-or-throw rule.
						return this[guid];
					}
				}
                
				return null;
			}
		}	

		
		public ReportingBookReportActionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingBookReportActionsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Builds a read-only trash collection with no parent that shares this root and where
		/// clause. It copies the cached deleted members. If there are none, it loads them with
		/// Refresh(true) and stores them in m_trashcan so later calls reuse them. Load errors are
		/// logged and swallowed, and an empty result is returned as null.
		/// </summary>
		public ReportingBookReportActions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			ReportingBookReportActions collection = new ReportingBookReportActions(null, true);
			collection.m_isTrash = true;
            
			collection.Root(Root());
			collection.m_WhereClause = m_WhereClause;
			
			foreach (object entry in m_trashcan)
			{
				ReportingBookReportAction Member = (ReportingBookReportAction)((System.Collections.DictionaryEntry)entry).Value;
				if (Member != null) 
					collection.m_diction.Add(Member.Identification(), Member);
			}
			if (collection.Count == 0) {
				try 
				{
					collection.Refresh (true);
					foreach (DataObjectBase member in collection) m_trashcan[member.Identification()] = member;
				}
				catch (Exception Ex)
				{
					Log.LOG.WriteError(Ex);
				}
			} 
			
			if (collection.Count == 0) return null;
			return collection;
		}


		public override string ObjectType()
		{
			return "ReportingBookReportAction";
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

		internal DataObjectBase Parent { get {return m_Parent;} }

		/// <summary>
		/// The member is refreshed from the row only when it is not valid and not checked out, so a
		/// checked-out member keeps its local state. The status comes from the "StampStatus"
		/// column. Any exception in the status block is swallowed, and the member is returned as it
		/// is.
		/// </summary>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid objid = new Guid(dr[IdentificationColumn()].ToString());
			ReportingBookReportAction Member = Root().Factory.CreateReportingBookReportAction(objid, this, IsReadOnly);            
			if (Member != null && !Member.IsValid && !Member.IsCheckedout) 
			{
				Member.Refresh(dr);
			}
			try
			{
				//Convert.ToInt32 for new records created outside the API
				EObjectStatus objStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				Member.InitStatus(objStatus, false);
				Member.PostInitialize();
			}
			catch (Exception)
			{
			}
			return Member;
		}

		
		public ReportingBookReportAction Add()
		{
			return Add(Guid.NewGuid());
		}

		/// <summary>
		/// Throws CollectionIsReadOnlyException on a read-only collection, and returns null when
		/// the factory gives no member. The parent link is set before PostInitialize runs and
		/// before the member joins the collection.
		/// </summary>
		public ReportingBookReportAction Add(Guid id)
		{
			OnAccess();
			ReportingBookReportAction retvalue = null;
			if (!this.IsReadOnly)
			{
				ReportingBookReportAction Member = Root().Factory.CreateReportingBookReportAction(id, this, IsReadOnly);
				if (Member != null) 
				{
					Member.InitStatus(EObjectStatus.New, true);
					if (m_Parent is ReportingBook)
					{
						Member.ReportingBook = (ReportingBook)m_Parent;
					}
					
					if (m_Parent is ReportingReport)
					{
						Member.ReportingReport = (ReportingReport)m_Parent;
					}

					Member.PostInitialize();
					AddMemberToCollection(Member);
					retvalue = Member;
				}
			}
			else
				throw new CollectionIsReadOnlyException(this.ObjectType());
			return retvalue;
		}

		/// <summary>
		/// Expects the base enumerator to yield DictionaryEntry items whose Value is the member.
		/// </summary>
		public class ReportingBookReportActionsEnumerator
		{			
			private System.Collections.IEnumerator baseEnumerator;
			
			public ReportingBookReportActionsEnumerator(System.Collections.IEnumerator baseEnum) 
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext() 
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingBookReportAction Current 
			{
				get 
				{
					object current = baseEnumerator.Current;
					return (ReportingBookReportAction)((System.Collections.DictionaryEntry)current).Value;
				}
			}

			public void Reset() 
			{
				baseEnumerator.Reset();
			}
		} 
	}
}
