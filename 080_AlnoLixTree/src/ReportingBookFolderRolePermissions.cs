/*
 * Keeps the role permission objects of one parent in a keyed collection built on
 * DataCollectionBase, reachable by Guid, by position or by enumeration. Guid lookups and
 * enumeration call CheckTimeStamp and OnAccess first. Rows become members through CreateMember,
 * while Add creates members with status New and links them to a ReportingBookFolder parent.
 * RummageTrashcan returns deleted members as a separate read-only collection and caches what it
 * loads in m_trashcan.
 */
using System; 
using System.Collections; 
using System.Data; 


using AlnoLix.Tools.String;
using AlnoLix.Tools.TimeZone;

namespace AlnoLix.Tree
{
	/// <summary>
	/// Collection of ReportingBookFolderRolePermission objects
	/// </summary>
	public class ReportingBookFolderRolePermissions : DataCollectionBase
	{
		protected internal ReportingBookFolderRolePermissions(DataObjectBase Parent, bool ReadOnly): base(Parent, ReadOnly) {}

        /// <summary>
        /// An unknown key returns null, unless the root's IndexerThrowsException is set, in which
        /// case MemberDoesNotExistOrIsNotAccessibleException is thrown.
        /// </summary>
        public ReportingBookFolderRolePermission this[Guid key]
		{
			get
			{
                CheckTimeStamp();
				OnAccess();
				object member = m_diction[key];
				if(member==null && this.Root().IndexerThrowsException)
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
                return (ReportingBookFolderRolePermission)member;
			}
		}

        /// <summary>
        /// Without an order list, the enumerator is walked and the member whose zero-based count
        /// equals Index is returned, so the cost grows with Index and an Index past the end gives
        /// null.
        /// </summary>
        public ReportingBookFolderRolePermission this[Int32 Index]
		{
			get
			{
				int count = -1;
				ReportingBookFolderRolePermission member = null;

				if (m_orderlist==null)
				{
                    ReportingBookFolderRolePermissionsEnumerator Enumerator = GetEnumerator();
					while (Enumerator.MoveNext())
					{
						count++;
						member = Enumerator.Current;

						if (count == Index) return member;
					}
				}
				else
				{
					// When Index reaches past the order list, each dictionary member not yet
					// listed is appended at the next position. Example: with two ids listed and
					// three members, Index 2 appends the third id under key 2 and returns that
					// member.
					if (Index >= m_orderlist.Count)
					{
						// m_orderlist is not working properly!!
						// rebuild probably needed
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase child = (DataObjectBase)entry.Value;
							Guid childId = child.Identification();
							if (!m_orderlist.ContainsValue(childId))
							{
								m_orderlist.Add(m_orderlist.Count, child.Identification());
							}
						}
					}

					if (Index < m_orderlist.Count)
					{
						// The lookup goes through the Guid indexer, so a stale id follows its
						// rules and gives null or an exception.
						Guid id = m_orderlist[Index];

                        // m_diction.Contains(id) could be removed m_diction needs to be rebuild to reset the collection.
                        // Partial work is done by CheckTimestamp
                        // exception is done by member will be null
						
						return this[id];
					}
				}

				return null;
			}
		}

        /// <summary>
        /// Wraps the base enumerator so that Current yields typed members taken from
        /// DictionaryEntry values.
        /// </summary>
        public ReportingBookFolderRolePermissions.ReportingBookFolderRolePermissionsEnumerator GetEnumerator()
		{
            CheckTimeStamp();
			OnAccess();
            return new ReportingBookFolderRolePermissions.ReportingBookFolderRolePermissionsEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Retrieve items from recycle bin
		/// </summary>
        public ReportingBookFolderRolePermissions RummageTrashcan()
		{
            CheckTimeStamp();
			OnAccess();
			
            // The trash collection is read-only, has no parent, and shares this collection's root
            // and where clause for its Refresh.
            ReportingBookFolderRolePermissions coll = new ReportingBookFolderRolePermissions(null, true);
            coll.m_isTrash = true;

			coll.Root(this.Root());
			coll.m_WhereClause = m_WhereClause;
			foreach(DictionaryEntry item in m_trashcan)
			{
				ReportingBookFolderRolePermission member = (ReportingBookFolderRolePermission)item.Value;
				if(member!=null)
					coll.m_diction.Add(member.Identification(),member);
			}

			// Only when the cache holds nothing is the trash loaded through Refresh(true); the
			// loaded members are copied into m_trashcan so later calls are served from it. A
			// failed load is logged and treated as empty.
			if(coll.Count == 0)
			{
				try
				{
					coll.Refresh(true);
					// now store these in the local trashcan for future iterations. Shared* are duplicated there, for now.
					// it would be better to use copy constructor to copy trashcanned members, rather than
					// each collection hosting a member 
					foreach(DataObjectBase trashMember in coll)
					{
						m_trashcan[trashMember.Identification()]=trashMember;
					}
				}
				catch(Exception ex)
				{
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}

			// An empty result is returned as null, never as an empty collection, so callers must
			// check for null.
			if (coll.Count == 0)
				return null;
			else 
				return coll;
		}

		public override string ObjectType()
		{
			return "ReportingObjectRolePermission";
		}
        /// <summary>
        /// CreateMember reads this column to build each member's Guid.
        /// </summary>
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

		#region handling reorder

		/// <summary>
		/// creates new instances of ReportingBookFolderRolePermission for the collection
		/// </summary>
		/// <param name="dr">a datarow with valid data to fill the member with</param>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// A value in the ID column that is not a Guid string makes this throw.
			Guid id = new Guid(dr[this.IdentificationColumn()].ToString());
			ReportingBookFolderRolePermission member = this.Root().Factory.CreateReportingBookFolderRolePermission(id, this, this.IsReadOnly); 

			// A valid or checked-out member is not refreshed from the row, so a checked-out member
			// keeps its current field values.
			if (null != member && !member.IsValid && !member.IsCheckedout)
			{
				member.Refresh(dr);
			}
			
			// Any failure here, such as a missing or non-numeric StampStatus, is caught and the
			// member is returned without its status or PostInitialize. A null member from the
			// factory also fails here, and null is returned.
			try
			{
				AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(status, false);

				member.PostInitialize();
			}
			catch(Exception)
			{
			}
			return member;
		}
		#endregion

        public ReportingBookFolderRolePermission Add()
		{
			return Add(System.Guid.NewGuid());
		}
	
		/// <summary>
		/// Adds a new object to the collection
		/// </summary>
        public ReportingBookFolderRolePermission Add(System.Guid id)
		{						
			OnAccess();

			ReportingBookFolderRolePermission obj=  null;

			// A read-only collection throws CollectionIsReadOnlyException; a null factory result
			// returns null and adds nothing.
			if(!IsReadOnly)
			{
                ReportingBookFolderRolePermission reportingbookfolderrolepermission = this.Root().Factory.CreateReportingBookFolderRolePermission(id, this, this.IsReadOnly); 

                if (null != reportingbookfolderrolepermission)
				{
                    reportingbookfolderrolepermission.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true); 
                    // The back reference is set only when the parent is a ReportingBookFolder;
                    // under any other parent the member stays unlinked.
                    if (m_Parent is ReportingBookFolder)
                        reportingbookfolderrolepermission.ReportingBookFolder = (ReportingBookFolder)m_Parent;
                    // PostInitialize runs after the status and parent are set and before the
                    // member enters the collection.
                    reportingbookfolderrolepermission.PostInitialize();
                    AddMemberToCollection(reportingbookfolderrolepermission);
                    obj = reportingbookfolderrolepermission;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}
			return obj;
		}
		
		#region Define reporting book folder role permission Enumerator
		/// <summary>
		/// Define Enumerator 
		/// </summary>
        public class ReportingBookFolderRolePermissionsEnumerator
		{
			IEnumerator baseEnumerator;
            public ReportingBookFolderRolePermissionsEnumerator(IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Expects the base enumerator to yield DictionaryEntry items that hold members as
			/// values; anything else fails the cast.
			/// </summary>
			public ReportingBookFolderRolePermission Current
			{
				get
				{
					object current =baseEnumerator.Current;
					return (ReportingBookFolderRolePermission)((DictionaryEntry)current).Value;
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
