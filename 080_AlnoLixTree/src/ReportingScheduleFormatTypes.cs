/*
 * Holds the schedule format type members below a parent, keyed by their Guid identification, on
 * top of the dictionary, order list and trashcan of DataCollectionBase. The Guid, name and enum
 * lookups and the enumerator run CheckTimeStamp and OnAccess first. The name, enum and
 * ordered-position lookups all end in the Guid indexer or the typed enumerator. Members come from
 * the root's factory, either built from a data row by CreateMember or created fresh by Add.
 * RummageTrashcan gathers deleted members into a separate read-only view.
 */
using System;
using System.Collections;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.Dto;

namespace AlnoLix.Tree 
{
	/// <summary>
	/// Collection class for business logic object ReportingScheduleFormatType.
	/// This is a generated class and it's NOT recommended changing the content of this file.
	/// </summary>
	public  class ReportingScheduleFormatTypes : DataCollectionBase
	{

		#region Constructing methods

		protected internal ReportingScheduleFormatTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#endregion

		#region Properties and indexers

		/// <summary>
		/// Indexer method with ID as argument.
		/// </summary>
		public ReportingScheduleFormatType this[Guid key]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				object retval = m_diction[key];
				// When the lookup gives null, the root's IndexerThrowsException setting decides
				// between throwing and returning null. The enum indexer and the order-list path
				// share this rule.
				if (retval == null && this.Root().IndexerThrowsException)
				{
					throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), key);
				}
				return (ReportingScheduleFormatType)retval;
			}
			
		}

	
		/// <summary>
		/// Indexer method with index in a collection as argument. Index is started from zero.
		/// </summary>		
		public ReportingScheduleFormatType this[int Index]
		{
			get 
			{
				int i = -1;
				ReportingScheduleFormatType retVal = null;
				// Without an order list, position follows dictionary enumeration order.
				if (this.m_orderlist==null)
				{
					ReportingScheduleFormatTypes.ReportingScheduleFormatTypesEnumerator enu = GetEnumerator();
					while(enu.MoveNext())
					{
						i++;
						retVal = enu.Current;
						if (Index == i)
						{
							return retVal;
						}
					}
				}
				else
				{
					// When the index reaches past the order list, the IDs of members not yet
					// listed are appended, each under a key equal to the current count. For
					// example, a list of 3 beside 5 members gets keys 3 and 4, so this[4] then
					// resolves.
					if (Index >= this.m_orderlist.Count)
					{
						foreach(System.Collections.DictionaryEntry de in m_diction)
						{
							DataObjectBase tmp = (DataObjectBase)de.Value;
                            System.Guid KeyForAdd = tmp.Identification();
							if (!m_orderlist.ContainsValue(KeyForAdd))
                            {
                                m_orderlist.Add(m_orderlist.Count, tmp.Identification());
                            }
						}
					}
					if (Index < m_orderlist.Count)
					{
						// The position maps to a Guid, so the result goes through the Guid indexer
						// and its null-or-throw rule.
						Guid orderKey = this.m_orderlist[Index];
						return this[orderKey];
					}
				}
				return null;
			}
		}
	
		public ReportingScheduleFormatTypes.ReportingScheduleFormatTypesEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			OnAccess();
			return new ReportingScheduleFormatTypes.ReportingScheduleFormatTypesEnumerator(base.GetEnumerator());
		}

		/// <summary>
		/// Get the object that are marked as deleted.
		/// </summary>
		/// <returns>ReportingScheduleFormatTypes</returns>
        public ReportingScheduleFormatTypes RummageTrashcan()
		{
			this.CheckTimeStamp();
			OnAccess();
            // The trash view is a separate read-only collection without a parent. It shares this
            // collection's root and where clause and is flagged as trash.
            ReportingScheduleFormatTypes trashBucket = new ReportingScheduleFormatTypes(null, true);
			trashBucket.m_isTrash = true;
			trashBucket.Root(this.Root());
			trashBucket.m_WhereClause = this.m_WhereClause;
			foreach(System.Collections.DictionaryEntry de in m_trashcan)
			{
				ReportingScheduleFormatType tmp = (ReportingScheduleFormatType)de.Value;
				if (tmp!=null)
				{
					trashBucket.m_diction.Add(tmp.Identification(), tmp);
				}
			}
			// Only an empty view calls Refresh(true). Whatever that loads is copied back into the
			// trashcan, so the next call can use it without refreshing.
			if (trashBucket.Count == 0)
			{
				try
				{
					trashBucket.Refresh(true);
					foreach(DataObjectBase dob in trashBucket)
					{
						m_trashcan[dob.Identification()] = dob;
					}
				}
				catch (System.Exception ex)
				{
					// A failure is logged rather than rethrown.
					AlnoLix.Tools.Log.LOG.WriteError(ex);
				}
			}
			// Callers get null, not an empty collection, when no deleted members were found.
			if (trashBucket.Count == 0) return null;
			return trashBucket;
		}

		/// <summary>
		/// Indexer for ReportingScheduleFormatTypes with name as argument
		/// </summary>
		public ReportingScheduleFormatType this[string memberName]
		{
			get
				{
					this.CheckTimeStamp();
					OnAccess();
					ReportingScheduleFormatType name = Name(memberName);
					if(name == null && this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(this.ObjectType(), memberName);
					}
					return name;
				}
		}
		

		/// <summary>
		/// Check if the collection contains a member with specific name.
		/// </summary>
		/// <param name="name">The name to check.</param>
		/// <returns>bool</returns>
        public bool ContainsName(string name)
        {
			// Uses Name directly, so it never throws, even when the indexer would.
			return Name(name) != null;
        }

		private ReportingScheduleFormatType Name(string membername)
		{
			if(membername == null) 
			{
				return null;
			}
			ReportingScheduleFormatType retVal = null;
			ReportingScheduleFormatTypes.ReportingScheduleFormatTypesEnumerator enu = GetEnumerator();
			while(enu.MoveNext())
			{
				retVal = enu.Current;
				if (retVal!=null && retVal.Name != null)
				{
					// Matches case-insensitively by upper-casing both sides under the current
					// culture. The first match in enumeration order wins, and members without a
					// name are skipped.
					if(retVal.Name.ToUpper().Equals(membername.ToUpper()))
					{
						return retVal;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Indexer method with the EReportingScheduleFormatType enum as argument.
		/// </summary>
		public ReportingScheduleFormatType this[EReportingScheduleFormatType enumKey]
		{
			get
			{
				System.Guid ID = ReportingScheduleFormatType.GetEnumID(enumKey);
				return this[ID];
			}
		}

		public override string ObjectType()
		{
			return "ReportingScheduleFormatType";
		}

		internal override string IdentificationColumn()
		{
			// Names the row column that CreateMember parses as each member's Guid.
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
			return false;
		}

		#endregion
		#region Private and protected methods

		protected internal override DataObjectBase CreateMember(System.Data.DataRow dr)
		{
			// The ID column text must be a valid Guid; otherwise the Guid constructor throws
			// before any member is created.
			System.Guid ID = new System.Guid(dr[ IdentificationColumn() ].ToString());
			ReportingScheduleFormatType member = this.Root().Factory.CreateReportingScheduleFormatType(ID, this, this.IsReadOnly);
			// Only a member that is not yet valid and not checked out is filled from the row, so
			// one that is already valid or checked out keeps its current data.
			if(member != null && !member.IsValid && !member.IsCheckedout)
			{
				member.Refresh(dr);
			}
			
			try
			{
				// Status setup passes false here, where Add passes true. Any exception from it is
				// discarded, so a null member from the factory comes back as null.
				AlnoLix.ServerAPI.Database.EObjectStatus status = AlnoLix.ServerAPI.Database.EObjectStatus.New; 
				member.InitStatus(status, false);
				member.PostInitialize();
			}
			catch (Exception)
			{
			}
			return member;
		}
		#endregion
		#region Public methods
		/// <summary>
		/// Add a new ReportingScheduleFormatType to the collection.
		/// </summary>
		/// <returns>ReportingScheduleFormatType</returns>
		public ReportingScheduleFormatType Add()
		{
			return Add(System.Guid.NewGuid());
		}

		/// <summary>
		/// Add a new ReportingScheduleFormatType with ID to the collection.
		/// </summary>
		/// <returns>ReportingScheduleFormatType</returns>
		public ReportingScheduleFormatType Add(System.Guid id)
		{
			this.OnAccess();
			ReportingScheduleFormatType retVal = null;
			// A read-only collection throws instead of adding. A null from the factory returns
			// null and adds nothing.
			if(!this.IsReadOnly)
			{
				ReportingScheduleFormatType member = this.Root().Factory.CreateReportingScheduleFormatType(id, this, this.IsReadOnly);
				if(member != null)
				{
					AlnoLix.ServerAPI.Database.EObjectStatus status = AlnoLix.ServerAPI.Database.EObjectStatus.New;
					member.InitStatus(status, true);
					member.PostInitialize();
					AddMemberToCollection(member);
					retVal = member;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return retVal;
		}

		#endregion
		#region Nested ReportingScheduleFormatTypesEnumerator class

		public class ReportingScheduleFormatTypesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			public ReportingScheduleFormatTypesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}

			public ReportingScheduleFormatType Current
			{
				get { 
					object current = baseEnumerator.Current;
					return (ReportingScheduleFormatType)((DictionaryEntry)current).Value; 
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
