using System;
using System.Collections;
using System.Data;
using AlnoLix.Tools.Log;
using AlnoLix.Tools;

namespace AlnoLix.Tree
{
	// --------------------------------------------------
	/// <summary>
	/// Generated Collection class.
	/// </summary>
	[Serializable()]
	public class Reportings : DataCollectionBase 
	{
		/// <summary>
		/// Constructor for a Collection of Reporting objects.
		/// </summary>
		/// <param name="Parent">A fully qualified Database consistent DW Tree object.</param>
		/// <param name="ReadOnly">Read only access. One of the parameters to apply to collections from which there is need to Update, Insert or Delete a member. If set to ReadOnly, The collection will not update or insert or delete its members. </param>
		protected internal Reportings(DataObjectBase Parent, bool ReadOnly): base (Parent, ReadOnly)
		{
		}

		// --------------------------------------------------
		/// <summary>
		/// Accesses to the collection's member with the specified id. 
		/// Where the collection's owner does not exists any member with such an id, the indexers exhibit the dependence on the value of the IndexerThrowsException property set on the Tree MemberCollectionCache object. When true, the indexer throws MemberDoesNotExistOrNotAccessibleException. Otherwise it returns Nothing.
		/// </summary>
		public Reporting this[Guid key] 
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				Reporting temp = m_diction[key] as Reporting;
				if (temp == null && (Root().IndexerThrowsException)) throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), key);

				return temp;
			}
		}

		// --------------------------------------------------
		/// <summary>
		/// Accesses to the collection's member with the specified Index.
		/// </summary>
		public Reporting this[int Index] 
		{
			get 
			{
				int count = -1;
				Reporting obj = null;

				if (m_orderlist == null)
				{
					ReportingsEnumerator myEnumerator = GetEnumerator();
					while (myEnumerator.MoveNext()) 
					{
						count++;
						obj = myEnumerator.Current;
						if (count == Index)
							return obj;
					}
				}
				else
				{
					if (Index >= m_orderlist.Count)
					{
						// this may happen when the order list does not contain all members
						foreach(DictionaryEntry entry in m_diction)
						{
							DataObjectBase member = (DataObjectBase)entry.Value;
							Guid id = member.Identification();
							if (!m_orderlist.ContainsValue(id))
							{
								m_orderlist.Add(m_orderlist.Count, member.Identification());
							}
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

		// --------------------------------------------------
		/// <summary>
		/// Returns the enumerator for this collection that allows For... Each type access.
		/// </summary>
		/// <returns></returns>
		public ReportingsEnumerator GetEnumerator()
		{
			CheckTimeStamp();
			OnAccess();
			return new ReportingsEnumerator( base.GetEnumerator() );
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the trash collection for this collection.
		/// </summary>
		/// <returns></returns>
		public Reportings RummageTrashcan()
		{
			CheckTimeStamp();
			OnAccess();
            
			Reportings retColl = new Reportings(null, true);
			retColl.m_isTrash = true;
			retColl.Root( Root() );
			retColl.m_WhereClause = m_WhereClause;

			foreach(DictionaryEntry de in m_trashcan)
			{
				Reporting obj = (Reporting)de.Value;
				if (obj != null)
				{
					retColl.m_diction.Add( obj.Identification(), obj );
				}
			}

			// The database is queried only when the cached trashcan yields nothing, so a partly
			// filled cache never pulls in further deleted rows.
			if (retColl.Count == 0) // refresh only if completelly empty
			{
				try
				{
					retColl.Refresh(true);
					foreach(DataObjectBase member in retColl)
					{
						// Reloaded trash members are written back into the owner's trashcan, so
						// later calls are served from the cache.
						m_trashcan[ member.Identification() ] = member;
					}
				}
				catch (Exception e)
				{
					LOG.WriteError(e);
				}
			}

			// An empty trash gives null, not an empty collection.
			if (retColl.Count == 0) return null;
			return retColl;
		}
	
		// --------------------------------------------------
		/// <summary>
		///	Accesses the collection's member with the specified name.
		/// </summary>
		public Reporting this[string memberName]
		{
			get 
			{
				CheckTimeStamp();
				OnAccess();
				// The lookup is a linear scan that ignores case, so its cost grows with the
				// collection size.
				Reporting temp = Name(memberName);				
				if (temp == null && (Root().IndexerThrowsException)) 
					throw new MemberDoesNotExistOrIsNotAccessibleException(ObjectType(), memberName);

				return temp;
			}
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the object with specified Name if exists in collection.
		/// </summary>
		/// <param name="name">unique name of object in collection</param>
		/// <returns>true if object exists</returns>
		public bool ContainsName(string name)
		{
			return Name(name) != null;
		}
		
		// --------------------------------------------------
		/// <summary>
		/// Gives the Reporting object with specified Name from collection otherwise returns null.
		/// </summary>
		private Reporting Name(string membername)
		{
			// this instead of properties collection does not include new, not yet persistent objects 
			if (membername == null) return null;
			Reporting ret = null;
			ReportingsEnumerator tempEnumerator = GetEnumerator();
			while (tempEnumerator.MoveNext()) 
			{
				ret = tempEnumerator.Current;
				// ToUpper uses the current culture, so whether two names match can depend on the
				// thread culture. With duplicate names, the first one in enumeration order is
				// returned.
				if (ret != null && ret.Name != null && ret.Name.ToUpper().Equals(membername.ToUpper())) return ret;
			}
			return null;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the object's type, may be different from the class name
		/// </summary>
		/// <returns>the object's type</returns>
		public override string ObjectType()
		{
			return Reporting.OBJECT_TYPE;
		}

		// --------------------------------------------------
		/// <summary>
		/// Identification column should be overriden by all objects being the memeber of the collection except: 
		/// - lookup objects
		/// - templates
		/// </summary>
		/// <returns></returns>
		internal override string IdentificationColumn()
		{
			return Reporting.MEMBER_ID;
		}

		// --------------------------------------------------
		/// <summary>
		/// determines whether the member is in SSO security 
		/// </summary>
		/// <returns></returns>
		internal override bool IsSsoMember()
		{
			return Reporting.OBJECTGROUP_SSO;
		}

		// --------------------------------------------------
		/// <summary>
		/// determines whether the parent of this collection could be another type than it's parent
		/// </summary>
		/// <returns></returns>
		internal override bool MultipleParentType()
		{
			return true;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns whether object type is subject of the checkout.
		/// If yes, the collection of such objects can be checked out.
		/// </summary>
		internal override bool CheckoutEnabled()
		{
			return true;
		}

		// --------------------------------------------------
		/// <summary>
		/// Returns the member's parent.
		/// </summary>
		/// <returns></returns>
		internal new Project Parent 
		{
			// The cast throws when the parent is not a Project, even though MultipleParentType
			// reports that more than one parent type is allowed.
			get { return (Project)m_Parent; }
		}

		// --------------------------------------------------
		/// <summary>
		/// Creates the member from the data row.
		/// </summary>
		/// <param name="dr"></param>
		/// <returns></returns>
		protected internal override DataObjectBase CreateMember(DataRow dr)
		{
			Guid id = new Guid( dr[IdentificationColumn()].ToString() );

			// The row must also carry a Type column that parses as a Guid; the factory uses it to
			// pick the concrete Reporting kind.
			Reporting obj = Root().Factory.CreateReporting( id, new Guid(dr["Type"].ToString()), this, IsReadOnly);
			if (obj != null)
			{
				if (!obj.IsValid && !obj.IsCheckedout)
				{
					obj.Refresh(dr);
				}

				// update status from dr
				try 
				{
					AlnoLix.ServerAPI.Database.EObjectStatus status = (AlnoLix.ServerAPI.Database.EObjectStatus)Convert.ToInt32(dr["StampStatus"]);
					obj.InitStatus(status, false);
					obj.PostInitialize();
				}
				catch (Exception) 
				{
				}				
			}

			return obj;
		}

		// --------------------------------------------------
		/// <summary>
		/// Add the megaclass object type member with automatically-generated unique id.
		/// If the collection is read-only, throws CollectionIsReadOnlyException.
		/// </summary>
		/// <returns></returns>
		public Reporting Add(Guid idType)
		{
			// Only the id is generated; the type must be supplied by the caller.
			return Add( Guid.NewGuid(), idType );
		}
		
		// --------------------------------------------------
		/// <summary>
		/// Add the megaclass object type member with specified unique id.
		/// If the collection is read-only, throws CollectionIsReadOnlyException.
		/// </summary>
		/// <param name="id">Megaclass object type unique id</param>
		/// <returns></returns>
		public Reporting Add(Guid id, Guid idType)
		{
			OnAccess();
			Reporting retObj = null;
			if (!IsReadOnly)
			{
				Reporting obj = Root().Factory.CreateReporting(id, idType, this, IsReadOnly);
				if (obj != null)
				{
					obj.InitStatus(AlnoLix.ServerAPI.Database.EObjectStatus.New, true);
					// The type and project key are set after the status is set to New and before
					// PostInitialize runs.
					obj.TypeID = idType;
					// m_Parent must not be null here, because its id becomes the project key of
					// the new reporting.
					obj.IDProject = m_Parent.Identification();
					obj.PostInitialize();
					AddMemberToCollection(obj);
					retObj = obj;
				}
			}
			else
			{
				throw new CollectionIsReadOnlyException(ObjectType());
			}

			return retObj;
		}

		// --------------------------------------------------
		/// <summary>
		/// Collection's 'for ... each' enumerator
		/// </summary>
		public class ReportingsEnumerator
		{
			private IEnumerator baseEnumerator;

			/// <summary>
			/// Constructs the 'for ... each' enumerator
			/// </summary>
			/// <param name="baseEnum">instance of system enumerator</param>
			public ReportingsEnumerator(IEnumerator baseEnum) 
			{ 
				baseEnumerator = baseEnum;
			}

			/// <summary>
			/// Moves the enumerator to next member
			/// </summary>
			/// <returns></returns>
			public bool MoveNext() 
			{ 
				return baseEnumerator.MoveNext();
			}

			/// <summary>
			/// The Reporting object at the current enumeration location.
			/// </summary>
			public Reporting Current
			{
				get 
				{ 
					object current = baseEnumerator.Current;
					return (Reporting)((DictionaryEntry)current).Value;
				}
			}

			/// <summary>
			/// Resets the enumerator to its initial position.
			/// </summary>
			public void Reset() 
			{ 
				baseEnumerator.Reset();
			}
		}

	} // Reportings
	// --------------------------------------------------

	
} // AlnoLix.Tree
