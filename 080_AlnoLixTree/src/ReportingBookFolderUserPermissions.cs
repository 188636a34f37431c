using System;
using System.Collections;
using System.Data;
using AlnoLix.ServerAPI.Database;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;

namespace AlnoLix.Tree
{
	/// <summary>
	/// A aggregation class of ReportingBookFolderUserPermission.
	///</summary>
	public class ReportingBookFolderUserPermissions : DataCollectionBase
	{
		/// <summary>
		/// A null parent is accepted; RummageTrashcan builds its collection that way and sets the
		/// root separately.
		/// </summary>
		protected internal ReportingBookFolderUserPermissions(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		
		#region Indexer (Retrieve DataObject by index)
		
		///<summary>
		///Returns the ReportingBookFolderUserPermission with the key Key.
		///</summary>
		///<param name="key">Guid</param>
		public ReportingBookFolderUserPermission this[System.Guid key]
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
                return (ReportingBookFolderUserPermission)o;
			}
		}
		
		///<summary>
		///Returns the ReportingBookFolderUserPermission with the index Index. This Property is slow in creating the collection and in browsing through the collection! It must have an OrderClause or will be ordered by Status automatically. If an OrderClause is given, you need another OrderClause for the management data.
		///</summary>
		///<param name="Index"></param>
		public ReportingBookFolderUserPermission this[int Index]
		{
			get
			{
				int i = -1;
				ReportingBookFolderUserPermission el = null;

				// Without an order list, items come back in dictionary enumeration order, so an
				// index is only stable while the collection is unchanged.
				if (this.m_orderlist == null)
				{
					foreach (ReportingBookFolderUserPermission innerEl in this)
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
		public ReportingBookFolderUserPermissionsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingBookFolderUserPermissionsEnumerator(base.GetEnumerator());
		}
		
		///<summary>
		///Fills a new created collection of all deleted ReportingBookFolderUserPermissions.
		///</summary>
		public ReportingBookFolderUserPermissions RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The result is a separate read-only collection flagged as trash and sharing this
			// where clause, so Refresh loads the deleted rows for the same filter.
			ReportingBookFolderUserPermissions ret = new ReportingBookFolderUserPermissions(null, true);
			ret.m_isTrash = true;
			ret.Root(Root());
			ret.m_WhereClause = m_WhereClause;
			
			foreach (DictionaryEntry entry in m_trashcan)
			{
				ReportingBookFolderUserPermission child = (ReportingBookFolderUserPermission)entry.Value;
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
			// The object type string differs from the class name, and it is what the not-found and
			// read-only exceptions report.
			return "ReportingObjectUserPermission";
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
		
		/// <summary>
		/// Create a new <see cref="DataObjectBase"/> instance to fill the enumeration with the values of the <see cref="DataRow"/>.
		/// </summary>
		/// <param name="dr"><see cref="DataRow"/></param>
		/// <remarks>Called by <see cref="DataCollectionBase.Refresh()"/>.</remarks> 
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			
			Guid _ID = new Guid(dr[IdentificationColumn()].ToString()); 
            
			
			ReportingBookFolderUserPermission obj = Root().Factory.CreateReportingBookFolderUserPermission(_ID, this, this.IsReadOnly);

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
		///Creates a new ReportingBookFolderUserPermission object, initializes it and returns it. No further properties can be changed or initialized. You need Edit-Rights. = true;
		///</summary>
		public ReportingBookFolderUserPermission Add() 
		{
			return  Add(System.Guid.NewGuid());
		}

		///<summary>
		///Creates a new ReportingBookFolderUserPermission object, initializes it and returns it. No further properties can be changed or initialized. You need Edit-Rights. = true;
		///</summary>
		public ReportingBookFolderUserPermission Add(Guid id)
		{
			OnAccess();
			ReportingBookFolderUserPermission newItem = null;
			if (IsReadOnly == false)
			{
				ReportingBookFolderUserPermission innerObj = Root().Factory.CreateReportingBookFolderUserPermission(id, this, IsReadOnly);
				if (innerObj != null)
				{
					innerObj.InitStatus(EObjectStatus.New, true);
					// The folder link is set only when the parent is a ReportingBookFolder. For
					// any other parent the new permission has no folder assigned.
					if (m_Parent is ReportingBookFolder)
					{
						innerObj.ReportingBookFolder = (ReportingBookFolder)m_Parent;
					}
					// PostInitialize runs after the status and the parent link are set, and the
					// item joins the collection last.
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
		/// typed permissions.
		/// </summary>
		public class ReportingBookFolderUserPermissionsEnumerator
		{
			private IEnumerator baseEnumerator;
			
			public ReportingBookFolderUserPermissionsEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}
			
			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}
			
			public ReportingBookFolderUserPermission Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					return (ReportingBookFolderUserPermission)((DictionaryEntry)current).Value;
				}
			}

			public void Reset()
			{
				this.baseEnumerator.Reset();
			}
		}
		
	}
}
