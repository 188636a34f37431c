using System;
using System.Collections;
using System.Data;

using AlnoLix.Tools;
using AlnoLix.ServerAPI.Database;

namespace AlnoLix.Tree
{
	/// <summary>
	/// The object collection class provides iteration, indexing and searching for  
	/// ProjectCubeAttributes. To get a collection of ProjectCubeAttributes, 
	/// parse a SQL-style search clause to one of free static methods GetProjectCubeAttributes() or 
    /// use the free methods for getting specific ProjectCubeAttributes. 
	/// The object collection is not a dynamic list of ProjectCubeAttributes due to the fact that all objects are
	/// cached in memory. Creating an object in the database will not automatically add this object
	/// to any collections !
	/// </summary>
	public class ProjectCubeAttributes : DataCollectionBase
	{

		#region MEMBER FUNCTIONS - CONSTRUCTOR, INITIALIZATION, SQL, CONNECTIONS
		protected internal ProjectCubeAttributes(DataObjectBase Parent, bool ReadOnly) : base(Parent, ReadOnly)
		{
		}
		#region Indexer (works like an array, even for key)

		/// <summary>
		/// Iterator for this object collection. Only use enumators carefully, modification of the collection
		/// while iterating it wwill result in that not all items are present in the enumator.
		/// </summary>
		public ProjectCubeAttributesEnumerator GetEnumerator()
		{
			// The timestamp check and OnAccess run before enumeration so that the items listed are
			// current.
			CheckTimeStamp();
			OnAccess();
            return new ProjectCubeAttributesEnumerator(base.GetEnumerator());
		}

		public class ProjectCubeAttributesEnumerator
		{
			System.Collections.IEnumerator baseEnumerator;
			public ProjectCubeAttributesEnumerator(IEnumerator baseEnum)
			{
				this.baseEnumerator = baseEnum;
			}

			public bool MoveNext()
			{
				return this.baseEnumerator.MoveNext();
			}

			/// <summary>
			/// The object at the current position of the enumerator. 
			/// </summary>
			public ProjectCubeAttribute Current
			{
				get
				{
					object current = this.baseEnumerator.Current;
					DictionaryEntry de = (DictionaryEntry)current;
					return (ProjectCubeAttribute)de.Value;
				}
			}

			public void Reset()
			{
				baseEnumerator.Reset();
			}
		}

		/// <summary>
		/// Returns the specified object.
		/// </summary>
		/// <param name="key">The object's ID</param>
		public ProjectCubeAttribute this[Guid key]
		{
			get 
			{ 
				CheckTimeStamp();
				OnAccess();
                object o = m_diction[key];
				// A missing key gives null unless the root is set to throw for unknown members.
				if (o == null && Root().IndexerThrowsException)
				{
                    throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);
				}
                return (ProjectCubeAttribute)o;
			}

		}

		/// <summary>
		/// Returns the object with the specified index.
		/// </summary>
		/// <param name="Index">The zero-based index (Meaning:
		/// if there are three objects in the collection, it is not the objectIDs
		/// that are 0, 1, and 2, it's the first, second, and third objects in the 
		/// collection that are 0, 1 and 2. And the first object in the collection is not
		/// necessarily the object with the lowest ID or contrarily with the biggest ID.
		/// It depends on the sort expression that is set for the collection (if any)) or
        /// the internal order (if the collection did not have an sorting expression set
        /// or if it has never been enumerated).</param>
		public ProjectCubeAttribute this[int Index] 
		{
			get 
			{
				int i = -1;
                ProjectCubeAttribute member = null;

                // Without an order list, the index counts along dictionary enumeration.
                if (m_orderlist == null)
                {
                    ProjectCubeAttributesEnumerator e = GetEnumerator();
                    while (e.MoveNext())
                    {
                        i++;
                        member = e.Current;
                        if (i == Index)
                            return member;
                    }
                }
                else  // Get it from cache's orderlist
                {
                   // checking the existence of all items in the cache's orderlist
                    if ( Index >= m_orderlist.Count )
                    {
                        foreach ( DictionaryEntry de in m_diction)
                        {
                            DataObjectBase dob = (DataObjectBase)de.Value;
                            Guid id = dob.Identification();
                            if ( ! m_orderlist.ContainsValue(id) )  // this member is not in the cache's orderlist
                            {
                                m_orderlist.Add(m_orderlist.Count,dob.Identification()); 
                            }
                        }
                    }
                    // After filling, an index at or past the count still gives null.
                    if ( Index < m_orderlist.Count )
                    {
                        Guid memberID = m_orderlist[Index];
                        return this[memberID];
                    }					
                }
				return null;
			}
		}
		#endregion Indexer (works like an array, even for key)

        /// <summary>
		/// Returns the available objects in the recycle bin.
		/// (You do not have to use versioning to use the recyle bin feature)
		/// </summary>
		public ProjectCubeAttributes RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
			// The trash view is read-only and takes the root and where clause of this collection
			// so that Refresh reads the same scope.
			ProjectCubeAttributes objs = new ProjectCubeAttributes(null, true);
			objs.m_isTrash = true;
			objs.Root(this.Root());
			objs.m_WhereClause = m_WhereClause;

			foreach(DictionaryEntry de in m_trashcan)
			{
                ProjectCubeAttribute o = (ProjectCubeAttribute)de.Value;
				if (o != null)
					objs.m_diction.Add(o.Identification(), o);
			}
			// The database is only asked when the cached trash is empty; anything it returns is
			// cached for later calls.
			if (objs.Count == 0)
			{
				try
				{
					objs.Refresh(true);
                    foreach (DataObjectBase member in objs)
					{
						m_trashcan[member.Identification()] = member;
					}
				}
				catch(Exception Exc)
				{
					// A failed trash load is logged and not thrown, and ends up as a null result.
					AlnoLix.Tools.Log.LOG.WriteError(Exc);
				}
			}

			// An empty recycle bin gives null rather than an empty collection.
			if (objs.Count == 0) return null;
			return objs;
		}


		#endregion MEMBER FUNCTIONS - CONSTRUCTOR, INITIALIZATION, SQL, CONNECTIONS

		#region PROPERTIES FROM IEnumerable
		public override string ObjectType()
		{
			return "ProjectCubeAttribute";
		}
		#endregion
			#region PROPERTIES FROM DataCollectionBase
		
		
		internal override string IdentificationColumn()
		{
			return "ID";
		}

		/// <summary>
		/// Returns true if these objects have are single sign on objects.
		/// </summary>
		internal override bool IsSsoMember()
		{
			return false;
		}

		/// <summary>
		/// Returns true if the object can be a child of another object of different type.
		/// </summary>
		internal override bool MultipleParentType()
		{
			return true;
		}	
	
		/// <summary>
		/// It returns true if the ProjectCubeAttribute class supports transactional model; otherwise, it returns false.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}
		#endregion

		#region MEMBER FUNCTIONS - PUBLIC ACCESS


		// ------------ Parent ------------

		/// <summary>
		/// Returns the parent of a collection.
		/// </summary>
		/// <value>ProjectAlias</value>
		internal ProjectAlias Parent
		{
			get 
			{ 
				return (ProjectAlias)this.m_Parent;
			}
		}	
		
		
		#endregion MEMBER FUNCTIONS - PUBLIC ACCESS

		#region MEMBER FUNCTIONS - PROTECTED ACCESS
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			// The ID column must hold Guid text, otherwise the Guid constructor throws before any
			// member is made.
			Guid id = new Guid(dr[IdentificationColumn()].ToString());
			ProjectCubeAttribute member = this.Root().Factory.CreateProjectCubeAttribute(id, this, IsReadOnly);

			// Members that are already valid or checked out are not refreshed from the row, so
			// local state is not overwritten.
			if (member != null && (!member.IsValid ) && (!member.IsCheckedout))
			{
				member.Refresh(dr);
			}
			try
			{
				// A missing or bad StampStatus column, or a null member, is ignored here, and the
				// member is returned without status setup.
				EObjectStatus objStatus = (EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
				member.InitStatus(objStatus, false);
				member.PostInitialize();
			}
			catch(Exception)
			{

			}
            return member;
		}
		#endregion MEMBER FUNCTIONS - PROTECTED ACCESS

		#region MEMBERS CONNECTION TO COLLECTION (Private)
        public ProjectCubeAttribute Add()
		{
            return Add(Guid.NewGuid()); 
		}

        public ProjectCubeAttribute Add(Guid id)
		{
			this.OnAccess();
            ProjectCubeAttribute newMember = null;
			if (!IsReadOnly)
			{
                    ProjectCubeAttribute member = Root().Factory.CreateProjectCubeAttribute(id, this, IsReadOnly);
				if (member != null)
				{
					// Status is set before IDProjectAlias so the new member is marked New before
					// its first property change.
					member.InitStatus(EObjectStatus.New, true);
					member.IDProjectAlias = this.m_Parent.Identification();
					member.PostInitialize();
					AddMemberToCollection(member); 
					newMember = member;
				}
			}
			else
				throw new CollectionIsReadOnlyException(ObjectType());
			return newMember;
		}
		#endregion MEMBERS CONNECTION TO COLLECTION (Private)

	}
}
