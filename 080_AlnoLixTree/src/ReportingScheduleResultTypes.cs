namespace AlnoLix.Tree
{
	using System;
	using System.Data;

	using AlnoLix.Tools;
	using AlnoLix.Tools.Configuration;
	using AlnoLix.Tools.Log;
	using AlnoLix.ServerAPI;
	using AlnoLix.ServerAPI.Transaction;
	using AlnoLix.ServerAPI.Database;
	using AlnoLix.ServerLibrary;

	/// <summary>
	/// Implements a member collection to store ReportingScheduleResultTypeCollection.
	/// </summary>
	public class ReportingScheduleResultTypes : DataCollectionBase
	{
		/// <summary>
		/// Constructor to setup the collection
		/// </summary>
		/// <param name="Parent">Parent object, i.e. Root</param>
		/// <param name="ReadOnly">Initialize as read-only collection? (Members are instantiated as read only)</param>
		protected internal ReportingScheduleResultTypes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#region Public Properties and Methods

		/// <summary>
		/// Indexer for members to support indexed access to members via key with exception
		/// </summary>
		public new ReportingScheduleResultType this[Guid key]
		{
			get
			{
				CheckTimeStamp();

				OnAccess();
				object obj = m_diction[key];

				if (obj == null)
				{
					if (this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
					}
				}
				return (ReportingScheduleResultType)obj;
			}
		}

		/// <summary>
		/// To support access by index.
		/// </summary>
		/// <param name="Index">The index to access</param>
		/// <returns>ReportingScheduleResultType</returns>
		public new ReportingScheduleResultType this[int Index]
		{
			get
			{
				int count = - 1;
				ReportingScheduleResultType member = null;

				if (m_orderlist == null)
				{
					ReportingScheduleResultTypesEnumerator iter = this.GetEnumerator();
					while(iter.MoveNext())
					{
						count++;
						member = iter.Current;

						if (count == Index)
							return member;
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						//// Make sure any added objects are in the m_orderlist
						foreach (System.Collections.DictionaryEntry entry in m_diction)
						{
							DataObjectBase dataObject = (DataObjectBase)entry.Value;
							Guid id = dataObject.Identification();

							// add new item
							if (!m_orderlist.ContainsValue(id))
								m_orderlist.Add(m_orderlist.Count , dataObject.Identification());
						}// end for each
					}// end if

					if (Index < m_orderlist.Count)
					{
						Guid id = m_orderlist[Index];
						return this[id];
					}
				}

				// if no data found return null
				return null;
			}
		}

		public ReportingScheduleResultTypesEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingScheduleResultTypesEnumerator(base.GetEnumerator());
		}

		public ReportingScheduleResultTypes RummageTrashcan()
		{			
			CheckTimeStamp();

			OnAccess();

			ReportingScheduleResultTypes trashcan = new ReportingScheduleResultTypes(null, true);
			trashcan.m_isTrash = true;
			trashcan.Root(this.Root());
			trashcan.m_WhereClause = this.m_WhereClause;

			foreach (object obj in m_trashcan)
			{
				ReportingScheduleResultType member = (ReportingScheduleResultType) ((System.Collections.DictionaryEntry) obj).Value;
				if (member != null)
				{
					trashcan.m_diction.Add(member.Identification(), member);
				}
			}
			if (trashcan.Count == 0)
			{
				try
				{
					trashcan.Refresh(true);					
					foreach (DataObjectBase member in trashcan)
					{
						this.m_trashcan[member.Identification()] = member;
					}
				}
				catch (Exception ex)
				{
					LOG.WriteError(ex);
				}
			}
			if (trashcan.Count == 0)
			{
				return null;
			}
			else
			{
				return trashcan;
			}
		}
		#endregion




		#region Public Properties by Name

		/// <summary>
		/// Searches for an item by name and throws an exception to indicate if there is no <em>memberName</em>
		/// </summary>
		/// <param name="memberName">Search Name</param>
		/// <returns>ReportingScheduleResultType </returns>
		/// <remarks>Slower than access via key</remarks>
		public new ReportingScheduleResultType this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				ReportingScheduleResultType member = this.Name(memberName);
				if (member == null)
				{
					if (this.Root().IndexerThrowsException)
					{
						throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);
					}
				}
				return member;
			}
		}
		/// <summary>
		/// Search for an item specified by name.
		/// </summary>
		/// <param name="name">Name to search for</param>
		/// <returns>True if found</returns>
		public bool ContainsName(string name)
		{
			return !(this.Name(name) == null);
		}

		/// <summary>
		/// Name Search operation.
		/// </summary>
		/// <remarks>Slow which is why it is private</remarks>
		private ReportingScheduleResultType Name(string membername)
		{
			if (membername == null)
				return null;

			ReportingScheduleResultType member = null;
			ReportingScheduleResultTypesEnumerator iter = this.GetEnumerator();
			while(iter.MoveNext())
			{
				member = iter.Current;
				if (member != null)
				{
					if (member.Name != null)
					{
						if (member.Name.ToUpper().Equals(membername.ToUpper()))
							return member;
					}
				}
			}
			return null;
		}
		#endregion

		public ReportingScheduleResultType  this[EReportingScheduleResultType enumKey]
		{
			get
			{
				Guid id = ReportingScheduleResultType.GetEnumID(enumKey);
				return this[id];
			}
		}
	
	

		#region Required public overrides

		public override string ObjectType()
		{
			return "ReportingScheduleResultType";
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
			return false;
		}
		#endregion



		#region Private Instantiate a new member

		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid Id = new Guid(Convert.ToString(dr[this.IdentificationColumn()]));
			ReportingScheduleResultType newTreeObj = this.Root().Factory.CreateReportingScheduleResultType(Id, this, this.IsReadOnly);
      
			if (newTreeObj != null)
			{
				if (!newTreeObj.IsValid && !newTreeObj.IsCheckedout)
				{
					newTreeObj.Refresh(dr);
				}

				try
				{
					EObjectStatus stampStatus = EObjectStatus.New;
					newTreeObj.InitStatus(stampStatus, false);
					newTreeObj.PostInitialize();
				}
				catch (Exception)
				{}
			}
			return newTreeObj;
		}
		#endregion

		#region Support to Add new data to a Collection

		public ReportingScheduleResultType Add()
		{
			return Add(Guid.NewGuid());
		}
		
		public ReportingScheduleResultType Add(Guid id)
		{
			OnAccess();
			ReportingScheduleResultType newtreeobj = null;
			if (!this.IsReadOnly)
			{
				newtreeobj = this.Root().Factory.CreateReportingScheduleResultType(id, this, this.IsReadOnly);
				if (newtreeobj != null)
				{					
					newtreeobj.InitStatus(EObjectStatus.New, true); // New unconnected
						newtreeobj.PostInitialize();
					this.AddMemberToCollection(newtreeobj);
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(this.ObjectType());
			}
			return newtreeobj;
		}
		#endregion


		#region Enumeration Class
		/// <summary>
		/// Access to the members in the collection
		/// </summary>
		public class ReportingScheduleResultTypesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

			/// <summary>
			/// Appropriately instantiate the base enumerator to navigate the standard collections
			/// </summary>
			public ReportingScheduleResultTypesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
			/// <summary>
			/// Access the current element in the collection
			/// </summary>
			public ReportingScheduleResultType Current 
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (ReportingScheduleResultType) ((System.Collections.DictionaryEntry) obj).Value;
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
