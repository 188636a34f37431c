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
	/// Implements a member collection to store ProjectOrModelRoleCollection.
	/// </summary>
	public class AleaRoles : DataCollectionBase
	{
		/// <summary>
		/// Constructor to setup the collection
		/// </summary>
		/// <param name="Parent">Parent object, i.e. Root</param>
		/// <param name="ReadOnly">Initialize as read-only collection? (Members are instantiated as read only)</param>
		protected internal AleaRoles(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#region Public Properties and Methods

		/// <summary>
		/// Indexer for members to support indexed access to members via key with exception
		/// </summary>
		public new AleaRole this[Guid key]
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
				return (AleaRole)obj;
			}
		}

		/// <summary>
		/// To support access by index.
		/// </summary>
		/// <param name="Index">The index to access</param>
		/// <returns>AleaRole</returns>
		public new AleaRole this[int Index]
		{
			get
			{
				int count = - 1;
				AleaRole member = null;

				if (m_orderlist == null)
				{
					AleaRolesEnumerator iter = this.GetEnumerator();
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
    
    /// <summary>
    /// Gets the enumerator.
    /// </summary>
    /// <returns></returns>
		public AleaRolesEnumerator GetEnumerator()
		{
			this.CheckTimeStamp();
			OnAccess();
			return new AleaRolesEnumerator(base.GetEnumerator());
		}

    /// <summary>
    /// Rummages the trashcan.
    /// </summary>
    /// <returns></returns>
		public AleaRoles RummageTrashcan()
		{			
			CheckTimeStamp();

			OnAccess();

			AleaRoles trashcan = new AleaRoles(null, true);
			trashcan.m_isTrash = true;
			trashcan.Root(this.Root());
			trashcan.m_WhereClause = this.m_WhereClause;

			foreach (object obj in m_trashcan)
			{
				AleaRole member = (AleaRole) ((System.Collections.DictionaryEntry) obj).Value;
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
		/// <returns>AleaRole </returns>
		/// <remarks>Slower than access via key</remarks>
		public new AleaRole this[string memberName]
		{
			get
			{
				CheckTimeStamp();
				OnAccess();
				AleaRole member = this.Name(memberName);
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
		private AleaRole Name(string membername)
		{
			if (membername == null)
				return null;

			AleaRole member = null;
			AleaRolesEnumerator iter = this.GetEnumerator();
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
				if (member != null)
				{
					if (member.Name != null)
					{
						if (member.Name.ToUpper().Equals(membername.Replace(" " , string.Empty).ToUpper()))
							return member;
					}
				}
			}
			return null;
		}
		#endregion
		#region Required public overrides

    /// <summary>
    /// Gets the type of the object.
    /// </summary>
    /// <returns></returns>
		public override string ObjectType()
		{
			return "ProjectOrModelRole";
		}

    /// <summary>
    /// Gets the identification column.
    /// </summary>
    /// <returns></returns>
		internal override string IdentificationColumn()
		{
			return "ID";
		}

    /// <summary>
    /// Determines whether this instance is SSO member.
    /// </summary>
    /// <returns></returns>
		internal override bool IsSsoMember()
		{
			return false;
		}

    /// <summary>
    /// Determines whether [has multiple parent type].
    /// </summary>
    /// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}

    /// <summary>
    /// Checkout enabled
    /// </summary>
    /// <returns></returns>
    internal override bool CheckoutEnabled()
    {
      return true;
    }
		#endregion



		#region Private Instantiate a new member

    /// <summary>
    /// Instantiate a generic memeber of the collection from the database
    /// </summary>
    /// <param name="dr">DataRow from Refresh</param>
    /// <returns></returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid Id = new Guid(Convert.ToString(dr[this.IdentificationColumn()]));
			AleaRole newTreeObj = this.Root().Factory.CreateAleaRole(Id, this, this.IsReadOnly);
      
			if (newTreeObj != null)
			{
				if (!newTreeObj.IsValid && !newTreeObj.IsCheckedout)
				{
					newTreeObj.Refresh(dr);
				}

			  try
				{
          // Load the status of the object into memeory only
					EObjectStatus stampStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
          newTreeObj.InitStatus(stampStatus, false); // Load status from database
          newTreeObj.PostInitialize();
				}
				catch (Exception)
				{}
			}
			return newTreeObj;
		}
		#endregion

		#region Support to Add new data to a Collection

		public AleaRole Add()
		{
			return Add(Guid.NewGuid());
		}
		
    /// <summary>
    /// Adds the specified id.
    /// </summary>
    /// <param name="id">The id.</param>
    /// <returns></returns>
		public AleaRole Add(Guid id)
		{
			OnAccess();
			AleaRole newtreeobj = null;
			if (!this.IsReadOnly)
			{
				newtreeobj = this.Root().Factory.CreateAleaRole(id, this, this.IsReadOnly);
				if (newtreeobj != null)
				{					
					newtreeobj.InitStatus(EObjectStatus.New, true); // New unconnected
          if (m_Parent is Alea)
            newtreeobj.Alea = (Alea)m_Parent;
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
		public class AleaRolesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;

      /// <summary>
      /// Setup the base enumerator to navigate the standard collections
      /// </summary>
      /// <param name="baseEnum">The base enum.</param>
			public AleaRolesEnumerator(System.Collections.IEnumerator baseEnum)
			{
				baseEnumerator = baseEnum;
			}

      /// <summary>
      /// Moves to next element in collection
      /// </summary>
      /// <returns></returns>
			public bool MoveNext()
			{
				return baseEnumerator.MoveNext();
			}
      /// <summary>
      /// Access the current element in the collection
      /// </summary>
			public AleaRole Current 
			{
				get
				{
					object obj = baseEnumerator.Current;
					return (AleaRole) ((System.Collections.DictionaryEntry) obj).Value;
				}
			}
      /// <summary>
      /// Reset to when the collection started
      /// </summary>
			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}
		#endregion


	}
}
